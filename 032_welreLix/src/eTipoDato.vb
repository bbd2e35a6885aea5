''' <summary>
''' Type codes that FunGeneral.Vb2Sql and Sql2Vb read (VariantType values).
''' </summary>
Friend Enum eTipoDato
    [String] = VariantType.String
    decimales = VariantType.Double
    Entero = VariantType.Integer
    Fecha = VariantType.Date
    [Boolean] = VariantType.Boolean
    Correlativo = VariantType.Long
End Enum
