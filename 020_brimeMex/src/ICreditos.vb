' Declares one ICreditos row: Cuenta, TipoDocto and Numero are Strings, Saldo and Pasig are
' Doubles, Origen is an Integer, and fechaVcto and Fecha are separate Dates.
Option Strict Off
Option Explicit On
Partial Public Class brimeMex
    Public Interface ICreditos
        Property Origen As Integer
        Property Cuenta As String
        Property TipoDocto As String
        Property Numero As String
        Property fechaVcto As Date
        Property Fecha As Date
        Property Saldo As Double
        Property Pasig As Double
        Property Codlegal As String
        Property Empresa As String
    End Interface
End Class
