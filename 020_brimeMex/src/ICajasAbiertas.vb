' Declares one ICajasAbiertas record keyed by the Long IDApertura, with FechaApertura as a Date
' but HoraApertura as a separate String.
Option Strict Off
Option Explicit On
Partial Public Class brimeMex
    Public Interface ICajasAbiertas
        Property FechaApertura As Date
        Property HoraApertura As String
        Property Caja As String
        Property SubContratoGalnodorLocal As String
        Property IDApertura As Long
        Property ImpresoraFiscal As String
        Property SerialImpFiscal As String
    End Interface
End Class
