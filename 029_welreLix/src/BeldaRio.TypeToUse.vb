Partial Public Class BeldaRio
    ''' <summary>
    ''' The type codes that Vb2Sql, Sql2Vb and Text2Vb read.
    ''' </summary>
    Public Enum TypeToUse
        schar = VariantType.String
        Sdecimal = VariantType.Double
        Sinteger = VariantType.Integer
        sDate = VariantType.Date
        sboolean = VariantType.Boolean
    End Enum
    ''' <summary>
    ''' Date format for dates written into SQL text.
    ''' </summary>
    Public FormatoFecha As String = "yyyyMMdd"
End Class
