' Holds general settings: both SQL date entries are Strings, not Dates, and each decimals count is
' an Integer.
Option Strict Off
Option Explicit On
Partial Public Class brimeMex
    Public Interface IParamGenerales
        Property FechaSql As String
        Property FormatoFechaModifSql As String
        Property DecimalesPrecioMoneda As Integer
        Property DecimalesMoneda As Integer
        Property DecimalesMonedaBase As Integer
    End Interface
End Class
