' Holds one parameter or column definition as a class, so every holder of an instance shares and
' sees the same edits.
Namespace Comunes
    Public Class cColParamDefStruct
        Public Name As String
        Public pType As Type
        Public value As Object
        Public sourceColumn As String
        Public length As Short
        Public size As Short
        Public Visible As Boolean
    End Class
End Namespace
