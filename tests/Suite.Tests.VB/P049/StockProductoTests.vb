Option Strict Off

Imports System.Data
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports CrystalDecisions.Windows.Forms
Imports Xunit

''' <summary>
''' 049 (Stock Producto) shares the namespace DocumentoDetalle and the names DBTable and Module1 with
''' 007, which this project references too: its types are reached by name in its own assembly.
''' </summary>
Public Class StockProductoTests

    Private Shared ReadOnly Programa As Assembly = Assembly.Load("049_DocumentoDetalle")
    Private Shared ReadOnly Modulo As Type = Programa.GetType("DocumentoDetalle.Module1")

    ''' <summary>
    ''' Signs in and opens the connection as System_Initialize does, and points the report folder
    ''' that DBTable builds from StartupPath at the reports copied beside the tests.
    ''' </summary>
    Private Shared Function Iniciar() As Object
        Dim con As Object = Nothing
        Assert.Equal(0, Modulo.GetField("MyAudit").GetValue(Nothing).Logon(con, "COMERCIAL", "StockProductoNET", "7.12.0.2"))
        Modulo.GetField("conODBC").SetValue(Nothing, con)
        Dim desde As New Uri(Application.StartupPath & "/reportes/")
        Dim hasta As New Uri(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "reportes", "StockProductoNET"))
        Modulo.GetField("StrAplicacionExe").SetValue(Nothing, Uri.UnescapeDataString(desde.MakeRelativeUri(hasta).ToString()))
        Dim cn As Object = Modulo.GetField("oConexion").GetValue(Nothing)
        If cn.State <> ConnectionState.Open Then
            cn.ConnectionString = Modulo.GetMethod("ConstruyeConexNet").Invoke(Nothing, New Object() {con.Connect})
            cn.Open()
        End If
        Dim t As Object = Activator.CreateInstance(Programa.GetType("DocumentoDetalle.DBTable"))
        t.FechaIni = New Date(2026, 1, 1)
        t.FechaFin = New Date(2026, 12, 31)
        t.OrdenProducto = True
        t.IncFiltros = True
        Return t
    End Function

    ''' <summary>
    ''' Runs the report as Exec_Report_Preview does and returns the rows the viewer shows.
    ''' </summary>
    Private Shared Function Informe(ByVal t As Object, ByVal nombre As String) As DataTable
        t.Leer_Rpt(nombre)
        t.reportName = nombre
        ' Without rows the program answers with a message box, which would wait for a click.
        Dim proceso As Task(Of Long) = Task.Run(Function() CLng(t.CR_ProcessReport()))
        Assert.True(proceso.Wait(TimeSpan.FromMinutes(2)), "CR_ProcessReport no terminó: espera en un mensaje")
        Assert.Equal(0L, proceso.Result)
        Dim visor As New CrystalReportViewer With {.ReportSource = t.Report}
        Return CType(visor.Controls.OfType(Of DataGridView)().First().DataSource, DataTable)
    End Function

    <Fact>
    Public Sub El_stock_por_producto_toma_el_rango_de_bodegas_y_los_productos_con_stock()
        Dim t As Object = Iniciar()
        ' FrmMain hands the warehouse boxes to the default property as columns 9 and 10.
        t(9) = " B02 "
        t(10) = "B02"
        t.ProdStock = True
        Dim filas As DataTable = Informe(t, "Stock x Producto")
        Assert.Equal(1, filas.Rows.Count)
        Assert.Equal("P002", filas.Rows(0)("producto").ToString())
        Assert.Equal(5.0, CDbl(filas.Rows(0)("stock")))
    End Sub

    <Fact>
    Public Sub Sin_ventas_deja_solo_los_productos_que_no_se_vendieron_entre_las_fechas()
        Dim t As Object = Iniciar()
        t.ProdSinMovto = True
        Dim filas As DataTable = Informe(t, "Stock x Producto Sin Ventas")
        Assert.Equal({"P002"}, filas.Rows.Cast(Of DataRow)().Select(Function(r) r("producto").ToString()).ToArray())
        Assert.Equal(0.0, CDbl(filas.Rows(0)("movimiento")))
    End Sub

    <Fact>
    Public Sub Bajo_stock_minimo_compara_con_el_minimo_de_la_bodega()
        Dim t As Object = Iniciar()
        Dim filas As DataTable = Informe(t, "Productos bajo Stock Minimo")
        Dim p001 As DataRow = filas.Rows.Cast(Of DataRow)().Single(Function(r) r("producto").ToString() = "P001")
        Assert.Equal("B01", p001("bodega").ToString())
        Assert.True(CDbl(p001("stock")) < CDbl(p001("stockminimo")))
        Assert.DoesNotContain(filas.Rows.Cast(Of DataRow)(), Function(r) r("producto").ToString() = "P002")
    End Sub

    <Fact>
    Public Sub El_periodo_final_que_el_informe_pone_en_la_casilla_vacia_es_el_del_informe()
        Iniciar()
        ' A report whose filter turns the period on with a preset value.
        Dim rpt As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "reportes", "StockProductoNET", "Stock x Periodo.rpt")
        IO.File.WriteAllText(rpt, "Comentario=EtiPeriodo=202603" & vbLf)
        Dim f As Object = Activator.CreateInstance(Programa.GetType("DocumentoDetalle.FrmMain"))
        Dim control = Function(nombre As String) CType(f.GetType().GetProperty(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Control)
        Try
            ' The user has emptied the end-period box (its LostFocus empties Periodof), then picks the report.
            control("txtPeriodoF").Text = ""
            f.DBTable.Periodof = ""
            Dim formato As ComboBox = control("DD_Format")
            formato.Items.Add("Stock x Periodo")
            formato.SelectedIndex = 0
            Assert.Equal("202603", control("txtPeriodoF").Text)
            Assert.Equal("202603", f.DBTable.Periodof)
        Finally
            f.Dispose()
            IO.File.Delete(rpt)
        End Try
    End Sub

End Class
