' Declares one IImpuestos entry in which Fijo and Tasa each have an Acum twin; Idocumento also
' carries a Double TasaAcum.
Option Strict Off
Option Explicit On
Partial Public Class brimeMex
    Public Interface IImpuestos
        Property idx As Integer
        Property idlp As Long
        Property Fijo As Double
        Property Tasa As Double
        Property FijoAcum As Double
        Property TasaAcum As Double
        Property FijoLP As Double
        Property MonedaLP As String
    End Interface

End Class
