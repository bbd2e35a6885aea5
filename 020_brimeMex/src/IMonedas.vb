' Declares a currency's Paridad with ParidadMin and ParidadMax beside it; as an interface, it
' enforces no range between them.
Option Strict Off
Option Explicit On
Partial Public Class brimeMex
    Public Interface IMonedas
        Property Moneda As String
        Property Paridad As Double
        Property Decim As Integer
        Property DecimPrecio As Integer
        Property UnidadDonacion As Double
        Property ParidadMin As Double
        Property ParidadMax As Double
    End Interface
End Class
