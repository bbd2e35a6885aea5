''' <summary>
''' The type codes that FuncGeneral.Vb2Sql and Sql2Vb read (VariantType values), under the names
''' that the data-access files use for them.
''' </summary>
Friend Module elvavelPOSDA_Tipos
    ''' <summary>
    ''' Each constant and enum member equals a VariantType code (String 8, Double 5, Integer 3, Long
    ''' 20, Date 7, Boolean 11). Members of different enums with the same meaning therefore carry
    ''' the same number, so plain literals such as 8 and 5 name String and Double when passed as
    ''' type arguments.
    ''' </summary>
    Public Const Pon_String As Integer = VariantType.String
    Public Const TIPO_STRING As Integer = VariantType.String
    Public Const TIPO_NUMBER As Integer = VariantType.Double
    Public Const TDD_String As Integer = VariantType.String
    Public Const TDD_Long As Integer = VariantType.Long
    Public Const TDD_Double As Integer = VariantType.Double

    Public Enum VBTypeEnum
        [String] = VariantType.String
        [Double] = VariantType.Double
        [Integer] = VariantType.Integer
        eLong = VariantType.Long
        [Date] = VariantType.Date
        Logico = VariantType.Boolean
    End Enum

    Public Enum Tipo
        StringT = VariantType.String
        [Double] = VariantType.Double
        Int = VariantType.Integer
        [Long] = VariantType.Long
        Datetime = VariantType.Date
        Bit = VariantType.Boolean
    End Enum

    Public Enum TiposVB
        ValorVBString = VariantType.String
        ValorVBDouble = VariantType.Double
        ValorVBDecimal = VariantType.Double
        ValorVBLong = VariantType.Long
        ValorVBDate = VariantType.Date
    End Enum

    ''' <summary>
    ''' Lon reads amounts and rates (Paridad, Neto, PorcDr...), Lng whole numbers.
    ''' </summary>
    Public Enum ClaseDatos
        [String] = VariantType.String
        Lon = VariantType.Double
        Lng = VariantType.Long
        Fecha = VariantType.Date
        [Boolean] = VariantType.Boolean
    End Enum

    Public Enum FlexType
        Texto = VariantType.String
        Numerico = VariantType.Double
        Entero = VariantType.Integer
        Fecha = VariantType.Date
        YesNo = VariantType.Boolean
    End Enum

    Public Enum elvavelDatatype
        dt_char = VariantType.String
        dt_entero = VariantType.Integer
    End Enum

    Public Enum TypeName
        [String] = VariantType.String
        [Double] = VariantType.Double
        ''' <summary>
        ''' Decimal uses the Double code, so TypeName.Decimal, like ValorVBDecimal, is read exactly
        ''' as Double.
        ''' </summary>
        [Decimal] = VariantType.Double
        [Integer] = VariantType.Integer
        [Long] = VariantType.Long
        [Date] = VariantType.Date
    End Enum

    Public Class [Global]
        Public Enum TipoCampo
            ''' <summary>
            ''' Varchar5 and Varchar10 share the String code, so they compare equal and cannot be
            ''' told apart at run time.
            ''' </summary>
            Varchar5 = VariantType.String
            Varchar10 = VariantType.String
            Entero = VariantType.Integer
        End Enum
    End Class
End Module
