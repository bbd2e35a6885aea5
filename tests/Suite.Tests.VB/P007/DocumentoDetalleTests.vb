Imports System.Data
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports CrystalDecisions.Windows.Forms
Imports DocumentoDetalle
Imports Xunit

Public Class DocumentoDetalleTests

    ''' <summary>
    ''' Points the report folder that DBTable builds from StartupPath at the reports copied beside the
    ''' tests (StartupPath names the test host's folder).
    ''' </summary>
    Private Shared Sub UsarReportes()
        Dim desde As New Uri(Application.StartupPath & "/reportes/")
        Dim hasta As New Uri(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "reportes", "DocumentoDetalleNET"))
        StrAplicacionExe = Uri.UnescapeDataString(desde.MakeRelativeUri(hasta).ToString())
    End Sub

    ''' <summary>
    ''' Signs in as System_Initialize does (the Flex32 stand-in beside the program) and opens the
    ''' connection that DBTable reads through.
    ''' </summary>
    Private Shared Function Iniciar() As DBTable
        Assert.Equal(0, MyAudit.Logon(conODBC, "COMERCIAL", "DOCUMENTODETALLENET", "7.12.0.2"))
        UsarReportes()
        If oConexion.State <> ConnectionState.Open Then
            oConexion.ConnectionString = ConstruyeConexNet(conODBC.Connect)
            oConexion.Open()
        End If
        Dim t As New DBTable
        t.Producto = "Todos"
        t.IncFiltros = True
        Return t
    End Function

    ''' <summary>
    ''' Runs the report as Vista previa does and returns the rows its viewer shows. Without rows the
    ''' program answers with a message box, which would wait for a click.
    ''' </summary>
    Private Shared Function FilasDelInforme(t As DBTable) As DataTable
        Dim proceso As Task(Of Long) = Task.Run(Function() t.CR_ProcessReport())
        Assert.True(proceso.Wait(TimeSpan.FromMinutes(2)), "CR_ProcessReport no terminó: espera en un mensaje")
        Assert.Equal(0L, proceso.Result)
        Dim visor As New CrystalReportViewer With {.ReportSource = t.Report}
        Return CType(visor.Controls.OfType(Of DataGridView)().First().DataSource, DataTable)
    End Function

    <Fact>
    Public Sub El_informe_de_foliacion_trae_los_documentos_de_compra_de_la_clase_y_las_fechas()
        Dim t As DBTable = Iniciar()
        t.reportName = "Documentos por ClaseFoliacion"
        t.Leer_Rpt(t.reportName)
        Assert.True(t.EtiTipoDocto)
        Assert.False(t.EtiPeriodo)
        t.FechaIni = New Date(2026, 1, 1)
        t.FechaFin = New Date(2026, 12, 31)
        t.ClaseFol = "FOLIO COMPRAS"
        t.Vigencia = ""

        Dim filas As DataTable = FilasDelInforme(t)
        ' db/data.sql holds purchase documents of other parts too: all are of the class, one is 007's.
        Assert.NotEmpty(filas.Rows)
        Assert.All(filas.Rows.Cast(Of DataRow)(), Sub(r) Assert.Equal("FOLIO COMPRAS", r("folioclase").ToString()))
        Assert.Contains(filas.Rows.Cast(Of DataRow)(), Function(r) r("periodolibro").ToString() = "202603")
    End Sub

    <Fact>
    Public Sub El_listado_por_tipo_trae_las_lineas_del_periodo_con_su_mes_y_su_documento_de_origen()
        Dim t As DBTable = Iniciar()
        t.reportName = "Listado Tipo Documento"
        t.Leer_Rpt(t.reportName)
        t.Periodo = "202601"
        t.Periodof = "202612"
        t.Vigencia = ""

        Dim filas As DataTable = FilasDelInforme(t)
        ' The inventory count of db/data.sql, dated 30-04-2026: its month through { fn MONTH(...) }, and
        ' no origin document for the subquery that compares with max() over the group.
        Dim toma As DataRow = filas.Rows.Cast(Of DataRow)().Single(Function(r) r("TipoDocto").ToString() = "TOMA INVENTARIO")
        Assert.Equal("4", toma("mesFecha").ToString())
        Assert.Equal("", toma("tipodoctoorigen").ToString())
        Assert.True(IsDBNull(toma("numeroorigen")))

        ' The supplier range holds the account code, as the lookup fills it and as the documents keep it.
        t.ProvIni = "P001"
        t.ProvFin = "P001"
        Dim compra As DataRow = FilasDelInforme(t).Rows.Cast(Of DataRow)().Single()
        Assert.Equal("1001", compra("Numero").ToString())

        ' A bound typed with an apostrophe is a value like any other: P001 comes after O'HIGGINS.
        t.ProdIni = "O'HIGGINS"
        Assert.Equal("1001", FilasDelInforme(t).Rows.Cast(Of DataRow)().Single()("Numero").ToString())
    End Sub

    <Fact>
    Public Sub El_analisis_de_margen_quita_el_impuesto_incluido_y_no_cuenta_dos_veces_lo_devuelto()
        ' A tax-included invoice (IGV 18 % on slot 1), a credit note, and the sales return that moves
        ' the credit note's goods (its associated type).
        Ejecutar("INSERT INTO producto (Empresa, Producto, Glosa, TipoProducto, Vigente, Unidad, Decimales, Factor1) VALUES ('01', 'PMARGEN', 'Margen', 'PRODUCTO', 'S', 'UN', 0, 1)")
        Ejecutar("INSERT INTO tipodocumento (Empresa, TipoDocto, Sistema, Clase, FactorMonto, FactorInventario, ImptoIncluido, DoctoFiscal, TipoDoctoAsociado) VALUES " &
                 "('01', 'FACTURA MARGEN', 'VENTAS', 'Factura (v)', 1, -1, 'S', 'S', ''), ('01', 'NCR MARGEN', 'VENTAS', 'NCR (v)', -1, 1, 'N', 'S', ''), " &
                 "('01', 'DEVOL MARGEN', 'VENTAS', 'Devolucion (v)', 0, 1, 'N', 'N', 'NCR MARGEN')")
        Ejecutar("INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) SELECT Empresa, TipoDocto, '*', 'r' FROM tipodocumento WHERE TipoDocto LIKE '% MARGEN'")
        For Each doc As Object() In {New Object() {"FACTURA MARGEN", 10, 1180, 1000, 950}, New Object() {"NCR MARGEN", 2, 200, 200, 200}, New Object() {"DEVOL MARGEN", 2, 200, 200, 200}}
            Ejecutar("INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, TipoCtaCte, Moneda, Vigencia) VALUES ('01', @p0, '1', 1, '2025-07-15', 'C001', 'CLIENTE', 'PESO', 'S')", doc(0))
            Ejecutar("INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, PrecioAjustado, SubTotal, Neto, Total, Costo, Cup, Fecha) " &
                     "VALUES ('01', @p0, 1, 1, 1, 'PMARGEN', @p1, 100, 100, @p2, @p3, @p4, 60, 60, '2025-07-15')", doc)
        Next

        Dim t As DBTable = Iniciar()
        Assert.True(t.DBInitialize())
        t.reportName = "Analisis Margen"
        t.Leer_Rpt(t.reportName)
        t.FechaIni = New Date(2025, 7, 1)
        t.FechaFin = New Date(2025, 7, 31)
        t.ProdIni = "PMARGEN"
        t.ProdFin = "PMARGEN"
        t.Vigencia = ""
        Dim filas As DataRow() = FilasDelInforme(t).Rows.Cast(Of DataRow)().ToArray()
        ' The invoice's global discount is its total less its subtotal without the 18 %: 950 - 1000.
        Assert.Equal(-50D, filas.Sum(Function(r) CDec(r("descuentoGlobal"))))
        ' Ten sold, two back through the return only: the credit note adds no quantity or cost.
        Assert.Equal(8D, filas.Sum(Function(r) CDec(r("cantidad"))))
        Assert.Equal(480D, filas.Sum(Function(r) CDec(r("costo_margen"))))
        ' The invoice's margin divides decimals: (1000 - 600) / 950 is 42.11 %, not 0.
        Assert.Equal(42.11D, filas.Max(Function(r) Math.Round(CDec(r("porc_Margen")), 2)))
    End Sub

    <Fact>
    Public Sub El_analisis_de_margen_trae_la_venta_sin_cliente_y_resta_el_ajuste_de_la_nota_de_credito()
        ' An invoice on an account with no customer row, and a credit note whose adjusted price (90)
        ' is below its list price (100).
        Ejecutar("INSERT INTO producto (Empresa, Producto, Glosa, TipoProducto, Vigente, Unidad, Decimales, Factor1) VALUES ('01', 'PAJUSTE', 'Ajuste', 'PRODUCTO', 'S', 'UN', 0, 1)")
        Ejecutar("INSERT INTO tipodocumento (Empresa, TipoDocto, Sistema, Clase, FactorMonto, FactorInventario, ImptoIncluido, DoctoFiscal, TipoDoctoAsociado) VALUES " &
                 "('01', 'FACTURA AJUSTE', 'VENTAS', 'Factura (v)', 1, -1, 'N', 'S', ''), ('01', 'NCR AJUSTE', 'VENTAS', 'NCR (v)', -1, 1, 'N', 'S', '')")
        Ejecutar("INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) SELECT Empresa, TipoDocto, '*', 'r' FROM tipodocumento WHERE TipoDocto LIKE '% AJUSTE'")
        For Each doc As Object() In {New Object() {"FACTURA AJUSTE", "SINCLI", 100}, New Object() {"NCR AJUSTE", "C001", 90}}
            Ejecutar("INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, TipoCtaCte, Moneda, Vigencia) VALUES ('01', @p0, '1', 1, '2025-06-15', @p1, 'CLIENTE', 'PESO', 'S')", doc(0), doc(1))
            Ejecutar("INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, PrecioAjustado, SubTotal, Neto, Total, Costo, Cup, Fecha) " &
                     "VALUES ('01', @p0, 1, 1, 1, 'PAJUSTE', 1, 100, @p1, @p1, @p1, @p1, 60, 60, '2025-06-15')", doc(0), doc(2))
        Next

        Dim t As DBTable = Iniciar()
        Assert.True(t.DBInitialize())
        t.reportName = "Analisis Margen"
        t.Leer_Rpt(t.reportName)
        t.FechaIni = New Date(2025, 6, 1)
        t.FechaFin = New Date(2025, 6, 30)
        t.ProdIni = "PAJUSTE"
        t.ProdFin = "PAJUSTE"
        t.Vigencia = ""
        Dim filas As DataRow() = FilasDelInforme(t).Rows.Cast(Of DataRow)().ToArray()
        Assert.Contains(filas, Function(r) r("idctacte").ToString() = "SINCLI")
        ' The credit note takes back what it was sold for: 90, not 100 plus the 10 off.
        Assert.Equal(-90D, filas.Where(Function(r) r("idctacte").ToString() = "C001").Sum(Function(r) CDec(r("Margen"))))
    End Sub

    <Fact>
    Public Sub Las_compras_por_articulo_filtran_por_la_fecha_de_entrega_de_cada_linea()
        ' A purchase order with one delivery inside the range and one after it.
        Ejecutar("INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, TipoCtaCte, FactorMonto, Vigencia) VALUES ('01', 'OC', '7001', 7001, '2025-08-20', 2, 'PROVEEDOR', 1, 'S')")
        For Each linea As Object() In {New Object() {1, "2025-09-05"}, New Object() {2, "2025-10-20"}}
            Ejecutar("INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Fecha, FechaEntrega) VALUES ('01', 'OC', 7001, @p0, @p0, 'P001', 5, '2025-08-20', @p1)", linea)
        Next

        Dim t As DBTable = Iniciar()
        t.reportName = "Compras por Articulo"
        t.Leer_Rpt(t.reportName)
        Assert.True(t.EtiFechaEntrega)
        t.FechaIni = New Date(2025, 8, 1)
        t.FechaFin = New Date(2025, 8, 31)
        t.FechaEntregaIni = "01/09/2025"
        t.FechaEntregaFin = "15/09/2025"
        t.Vigencia = ""
        ' The delivery date is compared as a date through its COALESCE, not as text.
        Assert.Equal({"1"}, FilasDelInforme(t).Rows.Cast(Of DataRow)().Select(Function(r) r("Linea").ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub Las_compras_por_articulo_suman_al_stock_la_apertura_igual_al_movimiento()
        ' An opening of 5 units and a purchase of 5 more in the month: the two parts of the stock
        ' table give the same row, and both count.
        Ejecutar("INSERT INTO producto (Empresa, Producto, Glosa, TipoProducto, Vigente, Unidad, Decimales, Costeable, KitVirtual) VALUES ('01', 'PSTOCK', 'Stock', 'EXISTENCIA', 'S', 'UN', 0, 'S', 'N')")
        For Each doc As Object() In {New Object() {"APERTURA", 7101, "2025-05-01"}, New Object() {"FACTURA COMPRA", 7102, "2025-05-10"}}
            Ejecutar("INSERT INTO documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, TipoCtaCte, FactorMonto, Vigencia) VALUES ('01', @p0, @p1, @p1, @p2, 'P001', 'PROVEEDOR', 1, 'S')", doc)
            Ejecutar("INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, FactorInventario, Vigente, Fecha) VALUES ('01', @p0, @p1, 1, 1, 'PSTOCK', 5, 1, 'S', @p2)", doc)
        Next

        ' The opening window goes to the query as dates in text, as the program's culture writes them.
        Dim cultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-CL")
        Try
            Dim t As DBTable = Iniciar()
            t.reportName = "Compras por Articulo"
            t.Leer_Rpt(t.reportName)
            t.FechaIni = New Date(2025, 5, 1)
            t.FechaFin = New Date(2025, 5, 31)
            t.ProdIni = "PSTOCK"
            t.Vigencia = ""
            Dim compra As DataRow = FilasDelInforme(t).Rows.Cast(Of DataRow)().Single()
            Assert.Equal(10D, CDec(compra("Stock")))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
            ' The product would otherwise show in 049's stock reports.
            Ejecutar("DELETE FROM documentod WHERE Producto = 'PSTOCK'")
            Ejecutar("DELETE FROM documento WHERE Correlativo IN (7101, 7102)")
            Ejecutar("DELETE FROM producto WHERE Producto = 'PSTOCK'")
        End Try
    End Sub

    <Fact>
    Public Sub Las_etiquetas_del_comentario_se_leen_por_clave_tras_punto_y_coma()
        Dim t As New DBTable
        Assert.Equal("cli", t.GetTextElementIi("etiproducto=prod;eticliente=cli", "eticliente"))
        Assert.Equal("prod", t.GetTextElementIi("etiproducto=prod;eticliente=cli", "etiproducto"))
        ' An empty value still marks the label as present; a key that only starts another is absent.
        Assert.Equal("+", t.GetTextElementIi("etitipodocto=;etiperiodo=", "etitipodocto"))
        Assert.Equal("+", t.GetTextElementIi("etitipodocto=;etiperiodo=", "etiperiodo"))
        Assert.Equal("", t.GetTextElementIi("etilocalx=1", "etilocal"))
        Assert.Equal("", t.GetTextElementIi("etiproducto=a; eticliente=b", "eticliente"))
    End Sub

End Class
