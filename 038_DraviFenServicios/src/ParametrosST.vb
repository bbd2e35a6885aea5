''' <summary>
''' Parámetros del informe de recepción (ConsultaReporte.CRProcessReportRecepcion): cada uno es la
''' fila de gen_tabcod de tipo CONFIG.ST cuyo código es el nombre del parámetro (MARCA, MODELO,
''' ENTREGADOPOR, ANALISISE1 a ANALISISE3, TITULOSERIE, HORAINGRESO, ANALISISADICIONAL), leída con
''' DraviFen.Comunes.TGenTabCod; un código que no está queda como una fila vacía.
''' </summary>
Public Class ParametrosST
    Public Marca, Modelo, EntregadoPor, AnalisisE1, AnalisisE2, AnalisisE3, TituloSerie, HoraIngreso, AnalisisAdicional As Comunes.TGenTabCodD

    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal QueryTimeOut As Integer)
        Dim oTabla As New Comunes.TGenTabCod(Empresa, "CONFIG.ST", "%", StrConexion, QueryTimeOut)
        Dim Parametro = Function(sCodigo As String) If(oTabla.Contains(sCodigo), oTabla.Details(sCodigo), New Comunes.TGenTabCodD)

        oTabla.Read()
        Marca = Parametro("MARCA")
        Modelo = Parametro("MODELO")
        EntregadoPor = Parametro("ENTREGADOPOR")
        AnalisisE1 = Parametro("ANALISISE1")
        AnalisisE2 = Parametro("ANALISISE2")
        AnalisisE3 = Parametro("ANALISISE3")
        TituloSerie = Parametro("TITULOSERIE")
        HoraIngreso = Parametro("HORAINGRESO")
        AnalisisAdicional = Parametro("ANALISISADICIONAL")
    End Sub
End Class
