' Stand-in for CrystalDecisions.Shared (Crystal Reports cannot be had here): the logon and kind
' types that the callers name.
Namespace CrystalDecisions.Shared

    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
    End Class

    Public Class TableLogOnInfo
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Enum ReportObjectKind
        FieldObject
        SubreportObject
    End Enum

    Public Enum FieldValueType
        StringField
        NumberField
        CurrencyField
    End Enum

    ''' <summary>
    ''' The callers set it to 11 less the number of decimals; the stand-in keeps it and formats by
    ''' DecimalPlaces alone.
    ''' </summary>
    Public Enum RoundingFormat
        NoRounding = 0
    End Enum

End Namespace
