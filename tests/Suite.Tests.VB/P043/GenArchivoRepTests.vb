Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Xunit

' The "Generar archivo" jobs of GenArchivoRep (043), run through ArchivoRepNeg as frmMain calls it:
' company T043 has an opening stock of 10 units of PT1 (at 140), two purchases from PRV1 (30 at 150,
' 10 at 160), a purchase from PRV2 (3000) and a sale of 20. Dates go to the statements in the
' user's short-date form, so the tests run in the users' culture (es-PE, day first).
Public Class GenArchivoRepTests
    Implements IDisposable

    Private Const Empresa As String = "T043"
    Private ReadOnly culturaPrevia As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), "P043_" & Guid.NewGuid().ToString("N"))

    Private Shared Sub Borrar()
        For Each tabla As String In {"gen_tabcod", "tipodocumento", "TipoDocumentoFormula", "ctacte", "producto", "documento", "documentod", "documentov"}
            Ejecutar("delete from " & tabla & " where empresa = @p0", Empresa)
        Next
    End Sub

    Private Shared Sub Documento(sTipo As String, iCorr As Integer, dFecha As Date, sCtaCte As String, dCantidad As Double, dCosto As Double, iFactorInv As Integer, dMonto As Double)
        Ejecutar("insert into documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, IdCtaCte, Bodega, Aprobacion, Vigencia) values (@p0, @p1, @p2, @p3, @p4, @p5, 'B1', 'S', 'S')",
                 Empresa, sTipo, CStr(iCorr), iCorr, dFecha, sCtaCte)
        Ejecutar("insert into documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, Costo, Cup, Bodega, FactorInventario, Fecha, Vigente) values (@p0, @p1, @p2, 1, 1, 'PT1', @p3, @p4, @p4, @p5, 'B1', @p6, @p7, 'S')",
                 Empresa, sTipo, iCorr, dCantidad, dCosto, CStr(dCosto), iFactorInv, dFecha)
        Ejecutar("insert into documentov (Empresa, TipoDocto, Correlativo, Nombre, Monto) values (@p0, @p1, @p2, 'TOTAL', @p3)", Empresa, sTipo, iCorr, dMonto)
    End Sub

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-PE")
        Directory.CreateDirectory(carpeta)
        Borrar()
        Dim sTabCod As String = "insert into gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto, Texto2, Valor1) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6)"
        For Each fila As Object() In {
            New Object() {"CONFIG.EMPRESA", "MONEDA", "", "PEN", "", 0}, New Object() {"CONFIG.EMPRESA", "CODLEGAL", "", "20999999991", "", 0},
            New Object() {"GEN_MONEDA", "PEN", "Sol", "", "", 1}, New Object() {"CONFIG.PERIODO", "202601", "", "S", "", 0},
            New Object() {"CONFIG.CONTAB", "MESPERIODO", "", "", "", 1}, New Object() {"CONFIG.COMERCIAL", "COSTEOBODEGA", "", "N", "", 0},
            New Object() {"CONFIG.TABDOC", "BODEGA", "", "T043_BODEGAS", "", 0}, New Object() {"T043_BODEGAS", "B1", "Bodega", "", "", 0},
            New Object() {"CONFIG.TABDOC", "AnalisisCtaCte1", "", "GEN_TIPOIDENTIDAD", "", 0}, New Object() {"CONFIG.TABDOC", "AnalisisCtaCte3", "", "GEN_TIPOPERSONA", "", 0},
            New Object() {"GEN_TIPDOCFOR", "01", "FACCOMP", "", "DAOT_COSTOS", 0}}
            Ejecutar(sTabCod, Empresa, fila(0), fila(1), fila(2), fila(3), fila(4), fila(5))
        Next
        Dim sTipo As String = "insert into tipodocumento (Empresa, TipoDocto, Sistema, Clase, FactorMonto, FactorInventario) values (@p0, @p1, @p2, @p3, @p4, @p5)"
        Ejecutar(sTipo, Empresa, "APERTURA", "INVENTARIO", "Apertura (i)", 0, 1)
        Ejecutar(sTipo, Empresa, "FACCOMP", "COMPRAS", "Factura (c)", -1, 1)
        Ejecutar(sTipo, Empresa, "FACVTA", "VENTAS", "Factura", 1, -1)
        Ejecutar("insert into TipoDocumentoFormula (Empresa, TipoDocto, Nombre, Factor) values (@p0, 'FACCOMP', 'NETO', 1)", Empresa)
        Ejecutar("insert into TipoDocumentoFormula (Empresa, TipoDocto, Nombre, Factor) values (@p0, 'FACCOMP', 'TOTAL', 1)", Empresa)
        Dim sCtaCte As String = "insert into ctacte (Empresa, TipoCtaCte, CtaCte, RazonSocial, Codlegal, AnalisisCtaCte1, AnalisisCtaCte2, AnalisisCtaCte3) values (@p0, @p1, @p2, @p3, @p4, '6', '02', '02')"
        Ejecutar(sCtaCte, Empresa, "PROVEEDOR", "PRV1", "Proveedor Uno", "20100000001")
        Ejecutar(sCtaCte, Empresa, "PROVEEDOR", "PRV2", "Proveedor Dos", "20100000002")
        Ejecutar(sCtaCte, Empresa, "CLIENTE", "CLI1", "Cliente Uno", "20100000003")
        Ejecutar("insert into producto (Empresa, Producto, Glosa, Costeable, Unidad) values (@p0, 'PT1', 'Producto costeable', 'S', 'UN')", Empresa)
        Documento("APERTURA", 1, New Date(2026, 1, 1), "", 10, 140, 1, 0)
        Documento("FACCOMP", 2, New Date(2026, 2, 10), "PRV1", 30, 150, 1, 4500)
        Documento("FACCOMP", 3, New Date(2026, 3, 15), "PRV1", 10, 160, 1, 1600)
        Documento("FACCOMP", 4, New Date(2026, 3, 20), "PRV2", 0, 0, 0, 3000)
        Documento("FACVTA", 5, New Date(2026, 4, 5), "CLI1", 20, 150, -1, 8000)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Borrar()
        Directory.Delete(carpeta, True)
        Thread.CurrentThread.CurrentCulture = culturaPrevia
    End Sub

    ' As frmMain: InitializeObject, the format, the end date before the start date, then the folder.
    Private Function Preparar(sFormato As String, dDesde As Date, dHasta As Date) As ArchivoRepNeg.ArchivoRep.ArchivoRepNeg
        Dim oNeg As New ArchivoRepNeg.ArchivoRep.ArchivoRepNeg(Empresa, TestDb.ConnectionString, 0, "GenArchivoRep", "SQLSERVER")
        Assert.True(oNeg.Initialize_AuxArchivoDat())
        oNeg.ProgramName = "GenArchivoRep"
        oNeg.ColumnDefLoad()
        oNeg.Control_LostFocus("cboFormato", sFormato)
        oNeg.gFormato = sFormato
        oNeg.Control_LostFocus("dtpFechaFin", dHasta)
        oNeg.Control_LostFocus("dtpFechaIni", dDesde)
        oNeg.SetPath(carpeta)
        Return oNeg
    End Function

    <Fact>
    Public Sub LibroMayorAuxiliar_parte_del_saldo_inicial_y_lleva_los_saldos_corridos()
        Dim oNeg = Preparar("Libro Mayor Auxiliar", New Date(2026, 3, 1), New Date(2026, 12, 31))

        Assert.True(oNeg.GenerarArchivo("LibroMayorAux.csv", 0, 0))

        Dim lineas() As String = File.ReadAllLines(Path.Combine(carpeta, "LibroMayorAux.csv"))
        Assert.Equal(4, lineas.Length)
        ' Opening row, dated the day before the start: the opening 10 units and the 30 bought in February,
        ' valued 5,900 at an average cost of 147.5 (a division of decimals, 147 if it truncated), shown as 148;
        ' they enter the balances only, not the in and debit columns.
        Assert.Equal("PT1|Producto costeable|Saldo Inicial|28/02/2026|||0|0|40|0|148|0|0|5,900|", lineas(1))
        ' Column 4 is the date, as the opening row's; 7-9 are in, out and running quantity; 12-14 debit, credit and running value.
        Dim saldos = lineas.Skip(2).Select(Function(l) l.Split("|"c)).Select(Function(c) String.Join("|", c(3), c(6), c(7), c(8), c(11), c(12), c(13))).ToArray()
        Assert.Equal({"15/03/2026|10|0|50|1,600|0|7,500", "5/04/2026|0|20|30|0|3,000|4,500"}, saldos)
    End Sub

    <Fact>
    Public Sub LibroMayorAuxiliar_sale_con_el_tipo_de_existencia_configurado_y_sin_la_unidad()
        ' GEN_TIPOEXISTENCIA names the product column of PERU_TABLA3; GEN_UNIDADPERU stays unset.
        Ejecutar("insert into gen_tabcod (Empresa, Tipo, Codigo, Texto) values (@p0, 'CONFIG.TABDOC', 'Familia', 'GEN_TIPOEXISTENCIA')", Empresa)
        Dim oNeg = Preparar("Libro Mayor Auxiliar", New Date(2026, 3, 1), New Date(2026, 12, 31))
        oNeg.ListValue(22, "")

        ' A failed query is answered with a message box, which would wait for a click.
        Dim bOk As Boolean
        Dim hilo As New Thread(Sub() bOk = oNeg.GenerarArchivo("LibroMayorAux.csv", 0, 0)) With {.IsBackground = True, .CurrentCulture = Thread.CurrentThread.CurrentCulture}
        hilo.Start()
        Assert.True(hilo.Join(TimeSpan.FromMinutes(2)), "GenerarArchivo no terminó: espera en un mensaje")
        Assert.True(bOk)
        Assert.Equal(4, File.ReadAllLines(Path.Combine(carpeta, "LibroMayorAux.csv")).Length)
    End Sub

    <Fact>
    Public Sub InformeCostosDAOT_declara_solo_a_quien_llega_a_Cantidad_por_Monto_UIT()
        Ejecutar("insert into gen_tabcod (Empresa, Tipo, Codigo) values (@p0, 'DAOT_COSTOS', 'TOTAL')", Empresa)
        ' PRV1 is a natural person ('01'): declared by the name parts of its CON_PROVEE entry, joined with '+'.
        Ejecutar("update ctacte set AnalisisCtaCte3 = '01' where empresa = @p0 and ctacte = 'PRV1'", Empresa)
        Ejecutar("insert into gen_tabcod (Empresa, Tipo, Codigo, Texto2, Texto3, Texto4, Texto5) values (@p0, 'CON_PROVEE', 'PRV1', 'Perez', 'Soto', 'Juan', 'Jose')", Empresa)
        Dim oNeg = Preparar("Informe Costos (DAOT)", New Date(2026, 1, 1), New Date(2026, 12, 31))

        ' PRV1 sums 6,100 and reaches 2 x 3,000; PRV2 sums 3,000 and stays below.
        Assert.True(oNeg.GenerarArchivo("Costos.txt", 3000, 2))

        Dim lineas() As String = File.ReadAllLines(Path.Combine(carpeta, "Costos.txt"))
        Assert.Equal({"1|6|20999999991|2026|01|6|20100000001|6100|Perez|Soto|Juan|Jose|Perez Soto Juan Jose|"}, lineas)
    End Sub

    <Fact>
    Public Sub FormulasEnComercial_guarda_las_elegidas_y_las_marca_al_volver()
        Ejecutar("insert into gen_tabcod (Empresa, Tipo, Codigo) values (@p0, 'DAOT_COSTOS', 'TOTAL')", Empresa)
        Dim oNeg = Preparar("Informe Costos (DAOT)", New Date(2026, 1, 1), New Date(2026, 12, 31))
        oNeg.loadFormulas()
        Assert.Equal({"NETO (+)", "#TOTAL (+)"}, {oNeg.FormulaDef(0), oNeg.FormulaDef(1)})

        ' As the Formulas form saves: the checked names without their sign.
        oNeg.ColumnDefUpdate({"NETO", ""})
        oNeg.ColumnDefSave()

        oNeg.loadFormulas()
        Assert.Equal({"#NETO (+)", "TOTAL (+)"}, {oNeg.FormulaDef(0), oNeg.FormulaDef(1)})
    End Sub

End Class
