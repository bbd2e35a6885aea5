' Three Strings; IDocumentoP describes CodigoPago and Tipopago as taken from Codigo and
' Nemotecnico.
Option Strict Off
Option Explicit On
Partial Public Class brimeMex
    Public Interface IParametros
        Property Codigo As String
        Property Descripcion As String
        Property Nemotecnico As String
    End Interface
End Class
