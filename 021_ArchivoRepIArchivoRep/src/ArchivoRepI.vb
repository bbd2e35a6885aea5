' Declares a contract made only of properties, with no logic: connection and session values,
' number formats and decimal counts, a path and format, paired Ini/Fin bounds for Producto, Fecha
' and Bodega, three Boolean switches and six table strings, all read and written on the
' implementing object.
Imports System.IO
Public Interface ArchivoRepI
    Property Empresa As String
    Property StrConexion As String
    Property TimeOut As Integer
    Property StrAplicacion As String
    Property SysDateSql() As String
    Property TipoBD() As String
    Property SysDate() As Date
    Property CosteoBodega() As String
    Property SysMoneda() As String
    Property SysDecimalesBP() As Integer
    Property SysDecimalesI() As Integer
    Property SysDecimalesIP() As Integer
    Property SysFormatNumI() As String
    Property SysFormatNumIP() As String
    Property SysFormatNumB() As String
    Property SysDecimalesB() As Integer
    Property SysDecimalesC() As Integer
    ''' <summary>
    ''' SysAjusteMax is the only Double; the other numeric settings are Integer counts.
    ''' </summary>
    Property SysAjusteMax() As Double
    Property SysFormatNumC() As String
    Property Path() As String
    Property Formato() As String
    Property ProductoIni() As String
    Property ProductoFin() As String
    ''' <summary>
    ''' Only this Ini/Fin pair is typed Date; the Producto and Bodega bounds are String.
    ''' </summary>
    Property FechaIni() As Date
    Property FechaFin() As Date
    Property BodegaIni() As String
    Property BodegaFin() As String
    Property ProdMovto() As Boolean
    Property ProdStock() As Boolean
    Property BodegaCons() As Boolean
    ''' <summary>
    ''' These six strings are separate properties, not an array, so adding one changes every
    ''' implementer.
    ''' </summary>
    Property Tabla1_Peru() As String
    Property Tabla2_Peru() As String
    Property Tabla3_Peru() As String
    Property Tabla4_Peru() As String
    Property Tabla5_Peru() As String
    Property Tabla6_Peru() As String
End Interface
