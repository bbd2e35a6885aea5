' Holds the value-type version of a parameter or column definition, with the same seven fields,
' which are copied whole on every assignment or return.
Namespace Comunes
    Public Structure ColParamDefStruct
        Public Name As String
        Public pType As Type
        Public value As Object
        Public sourceColumn As String
        Public length As Short
        Public size As Short
        Public Visible As Boolean
    End Structure
End Namespace
