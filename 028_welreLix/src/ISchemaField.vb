''' <summary>
''' Describes a named field of a table, with a string value, a length, a type from eTypes, left
''' justification and a virtual flag. SetValue assigns the value and can also set its type and
''' layout, and Clone copies the field.
''' </summary>
Public Interface ISchemaField
    ReadOnly Property Value As String
    Property Name As String
    ReadOnly Property TblName As String
    Property FieldLen As Int16
    Property FieldType As valsaVik.Enumeraciones.eTypes
    Property JustLeft As Boolean
    Property IsVirtual As Boolean

    Function SetValue(ByVal strValue As String, Optional ByVal iType As valsaVik.Enumeraciones.eTypes = valsaVik.Enumeraciones.eTypes.eUndef, Optional ByVal iLen As Int16 = 0, Optional ByVal JustLeft As Boolean = True, Optional ByVal iTypeForce As Int16 = -1) As Int16
    Function Clone() As ISchemaField

End Interface

Namespace valsaVik.Enumeraciones
    Public Enum eTypes
        eUndef = 0
        eNumeric = 1
        eString = 2
        eDate = 3
        eBoolean = 4
        eDouble = 5
    End Enum
End Namespace
