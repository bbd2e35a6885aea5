Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports Xunit
Imports welreLix

''' <summary>
''' Generar as frmWIntegracion runs it: the pending sales orders read through 027, the selected
''' rows handed to WIntegracionCore.GenerarDocumentos, signed in through the Flex32 stand-in
''' (FLEX32_INI) as company 01 of db/data.sql.
''' </summary>
Public Class GenerarDocumentosTests
    Implements IDisposable
    ''' <summary>
    ''' Type of document read as pending and used as the origin of generation; the default for both
    ''' Pendientes and Generar.
    ''' </summary>
    Private Const Origen As String = "NOTA VENTA"
    ''' <summary>
    ''' Type of document generated by default; the grouping test also checks it against
    ''' TipoDoctoDestino in every reply row.
    ''' </summary>
    Private Const Destino As String = "GUIA DESPACHO"
    ''' <summary>
    ''' A VB date literal is always month/day/year, whatever the culture, so this is 14 December
    ''' 2026 even after the constructor switches to es-CL.
    ''' </summary>
    Private Const Fecha As Date = #12/14/2026#
    Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

    ' Each case runs in the users' locale: the dates that 027 writes into its SQL are read day first.
    Public Sub New()
        ' CurrentCulture belongs to the thread, so the day-first reading only holds for code that
        ' runs on this same thread.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-CL")
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for each Fact and calls Dispose after it, so every test starts
    ''' and ends with the culture restored.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = oCultura
    End Sub

    ''' <summary>
    ''' Two pending orders of customer C002, each with one line, ready for the grid.
    ''' </summary>
    Private Shared Sub Preparar(ByVal cn As SqlConnection, ByVal c1 As Integer, ByVal c2 As Integer)
        Ejecutar("DELETE FROM documento WHERE Empresa = '01' AND TipoDocto = 'GUIA DESPACHO' AND Correlativo IN (SELECT Correlativo FROM documentod WHERE Empresa = '01' AND TipoDocto = 'GUIA DESPACHO' AND CorrelativoOrigen IN (@p0, @p1))", c1, c2)
        Ejecutar("DELETE FROM documentod WHERE Empresa = '01' AND ((TipoDocto = 'GUIA DESPACHO' AND CorrelativoOrigen IN (@p0, @p1)) OR (TipoDocto = 'NOTA VENTA' AND Correlativo IN (@p0, @p1)))", c1, c2)
        ' With all three deletes done, a rerun can insert the same correlativos again without
        ' colliding with earlier runs.
        Ejecutar("DELETE FROM documento WHERE Empresa = '01' AND TipoDocto = 'NOTA VENTA' AND Correlativo IN (@p0, @p1)", c1, c2)
        ' Each order uses its correlativo as its Numero too, so order 9531 has Numero "9531".
        For Each c As Integer In {c1, c2}
            ' The header is dated 2 December 2026, inside period 202612, with a total of 3000 that
            ' matches its single line.
            Ejecutar("INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, IdCtaCte, Cliente, TipoCtaCte, Moneda, Paridad, Neto, SubTotal, Total, Vigencia, Aprobacion, PeriodoLibro, FactorMonto) " &
                         "VALUES ('01', 'NOTA VENTA', 'C002', CAST(@p0 AS varchar(10)), @p0, '2026-12-02', 'C002', 'C002', 'CLIENTE', 'PESO', 1, 3000, 3000, 3000, 'S', 'S', '202612', 0)", c)
            ' One line of 3 units of P001 at 1000 gives 3000, with CantidadAsignada and
            ' MontoAsignado still 0.
            Ejecutar("INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, UnidadIngreso, Cantidad, CantidadIngreso, Precio, SubTotal, Neto, Total, CantidadAsignada, MontoAsignado, Vigente, Fecha) " &
                         "VALUES ('01', 'NOTA VENTA', @p0, 1, 1, 'P001', 'UN', 3, 3, 1000, 3000, 3000, 3000, 0, 0, 'S', '2026-12-02')", c)
        Next
    End Sub

    ''' <summary>
    ''' The pending orders between the two numbers, as Leer fills the documents grid.
    ''' </summary>
    Private Shared Function Pendientes(ByVal cn As SqlConnection, ByVal c1 As Integer, ByVal c2 As Integer, Optional ByVal dDesde As Date = #12/1/2026#, Optional ByVal sOrigen As String = Origen) As DataTable
        Dim oDoctos As New elvavelComercial
        oDoctos.ConexionGL = cn
        oDoctos.Empresa = "01"
        oDoctos.DSimple = False
        ' A new table each call, so rows from an earlier read never carry over into the count the
        ' tests assert.
        oDoctos.DtGrDoctos = New DataTable
        ' The correlativo range goes in as text, and the date window runs from dDesde to 31
        ' December 2026, so the November order in the closed-period test shows only when dDesde is
        ' moved back.
        oDoctos.LeerDocumentosPendientes("ADMIN", oDoctos, sOrigen, dDesde, #12/31/2026#, "", CStr(c1), CStr(c2))
        Return oDoctos.DtGrDoctos
    End Function

    ''' <summary>
    ''' The 13 columns that btnGenerar_Click builds from the selected grid rows.
    ''' </summary>
    Private Shared Function Seleccion(ByVal dtGrid As DataTable) As DataTable
        Dim Tabla As New DataTable
        For Each sCol As String In {"TipoDocto", "Correlativo", "Numero", "IDCtaCte", "Agrupar", "DoctoCreado", "TipoDoctoDestino", "NumeroDestino", "FechaDestino", "CorrelativoDestino", "RefTipoDocto", "RefCorrelativo", "RefNumero"}
            Tabla.Columns.Add(sCol)
        Next
        For Each dr As DataRow In dtGrid.Rows
            ' The grid's names differ from these: Tipo becomes TipoDocto, IdCuentaCte becomes
            ' IDCtaCte and AgruparDoctoSig becomes Agrupar. The five destination columns start
            ' empty.
            Tabla.Rows.Add(dr("Tipo").ToString, dr("Correlativo").ToString, dr("Numero").ToString, dr("IdCuentaCte").ToString, dr("AgruparDoctoSig").ToString, "", "", "", "", "", dr("RefTipoDocto").ToString, dr("RefCorrelativo").ToString, dr("RefNumero").ToString)
        Next
        Return Tabla
    End Function

    ''' <summary>
    ''' Sets up a WIntegracionCore for company 01 and user ADMIN, runs GenerarDocumentos while
    ''' signed in, and returns its reply table, whose DoctoCreado column the tests check.
    ''' </summary>
    Private Shared Function Generar(ByVal cn As SqlConnection, ByVal Tabla As DataTable, ByVal sAgrupacion As String, Optional ByVal bFechaDocto As Boolean = False,
                                    Optional ByVal sOrigen As String = Origen, Optional ByVal sDestino As String = Destino, Optional ByVal bProvLp As Boolean = False) As DataTable
        Dim oCore As New WIntegracionCore.WIntegracionCore
        oCore.EmpresaGL = "01"
        oCore.Usuario = "ADMIN"
        oCore.ConexionGL = cn
        ' The tests pass "Agrupar", "SinAgrupar" or an empty string here.
        oCore.ParamAgrupacion = sAgrupacion
        oCore.ParamNoVentRespuesta = True
        ' True only in the best-price supplier test.
        oCore.ProvLp = bProvLp
        ' By date: the chosen date lies in the open period 202612 of db/data.sql.
        FirmarCon("01", "ADMIN", New SqlConnectionStringBuilder(TestDb.ConnectionString).DataSource,
                  Sub() oCore.GenerarDocumentos(Tabla, sOrigen, sDestino, "(TODOS)", Fecha, bFechaDocto))
        ' The reply is read only after FirmarCon has returned, which also deletes its settings
        ' file.
        Return oCore.DTRespuesta
    End Function

    <Fact>
    Public Sub Agrupar_genera_un_documento_siguiente_con_las_lineas_de_ambos_origenes()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            ' The correlativos 9531 to 9536 and 9541 are kept apart per test, so no two tests
            ' clean up or count each other's rows.
            Preparar(cn, 9531, 9532)
            Dim dtGrid As DataTable = Pendientes(cn, 9531, 9532)
            Assert.Equal(2, dtGrid.Rows.Count)
            ' This is read before generating so the test can check that the counter advances.
            Dim nActual As Integer = CInt(Ejecutar("SELECT CorrelativoActual FROM tipodocumento WHERE Empresa = '01' AND TipoDocto = 'GUIA DESPACHO'"))

            Dim dtResp As DataTable = Generar(cn, Seleccion(dtGrid), "Agrupar")

            ' One reply row for each selected origin, even though both go into one document.
            Assert.Equal(2, dtResp.Rows.Count)
            For Each dr As DataRow In dtResp.Rows
                Assert.Equal("Creado Correctamente", dr("DoctoCreado"))
                Assert.Equal(Destino, dr("TipoDoctoDestino"))
            Next
            ' Two guide lines, one taken from each order.
            Assert.Equal(2, CInt(Ejecutar("SELECT COUNT(*) FROM documentod WHERE Empresa = '01' AND TipoDocto = 'GUIA DESPACHO' AND TipoDoctoOrigen = 'NOTA VENTA' AND CorrelativoOrigen IN (@p0, @p1)", 9531, 9532)))
            ' Both lines belong to a single guide header for C002, which shows that the grouping
            ' merged them.
            Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(DISTINCT d.Correlativo) FROM documento d INNER JOIN documentod l ON l.Empresa = d.Empresa AND l.TipoDocto = d.TipoDocto AND l.Correlativo = d.Correlativo " &
                                              "WHERE d.Empresa = '01' AND d.TipoDocto = 'GUIA DESPACHO' AND d.IdCtaCte = 'C002' AND l.CorrelativoOrigen IN (@p0, @p1)", 9531, 9532)))
            ' The follow-up document takes the next correlativo of its type, and that number.
            Dim sDestino As String = "FROM documento d INNER JOIN documentod l ON l.Empresa = d.Empresa AND l.TipoDocto = d.TipoDocto AND l.Correlativo = d.Correlativo " &
                                     "WHERE d.Empresa = '01' AND d.TipoDocto = 'GUIA DESPACHO' AND l.CorrelativoOrigen IN (@p0, @p1)"
            ' There is only one guide, so MAX just picks out its correlativo.
            Dim nCorrelativo As Integer = CInt(Ejecutar("SELECT MAX(d.Correlativo) " & sDestino, 9531, 9532))
            Assert.True(nCorrelativo > nActual)
            Assert.Equal(nCorrelativo, CInt(Ejecutar("SELECT CorrelativoActual FROM tipodocumento WHERE Empresa = '01' AND TipoDocto = 'GUIA DESPACHO'")))
            ' Both sides go through CStr, so a text Numero and a numeric correlativo are compared
            ' as strings.
            Assert.Equal(CStr(nCorrelativo), CStr(Ejecutar("SELECT MAX(d.Numero) " & sDestino, 9531, 9532)))
            ' The grouped document and its lines take the chosen date, not today's.
            For Each sFecha As String In {"MIN(d.Fecha)", "MAX(d.Fecha)", "MIN(l.Fecha)", "MAX(l.Fecha)"}
                ' Date drops any time part, so a stored time of day doesn't break the match.
                Assert.Equal(Fecha, CDate(Ejecutar("SELECT " & sFecha & " " & sDestino, 9531, 9532)).Date)
            Next
            ' Once generated, neither order is pending any more.
            Assert.Equal(0, Pendientes(cn, 9531, 9532).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Un_origen_en_periodo_cerrado_no_impide_generar_los_siguientes()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Preparar(cn, 9533, 9534)
            ' The first order lies in November 2026, a period that db/data.sql does not open.
            Ejecutar("UPDATE documento SET Fecha = '2026-11-16' WHERE Empresa = '01' AND TipoDocto = 'NOTA VENTA' AND Correlativo = @p0", 9533)
            Ejecutar("UPDATE documentod SET Fecha = '2026-11-16' WHERE Empresa = '01' AND TipoDocto = 'NOTA VENTA' AND Correlativo = @p0", 9533)
            ' The window starts on 1 November so the moved order is read too.
            Dim dtGrid As DataTable = Pendientes(cn, 9533, 9534, #11/1/2026#)
            Assert.Equal(2, dtGrid.Rows.Count)

            ' Each order its own batch, dated as its origin.
            Dim dtResp As DataTable = Generar(cn, Seleccion(dtGrid), "SinAgrupar", True)

            Assert.Equal(2, dtResp.Rows.Count)
            ' The reply is searched by Correlativo as text, and only the start of the refusal
            ' message is checked.
            Assert.StartsWith("No Creado - Fecha", dtResp.Select("Correlativo = '9533'")(0)("DoctoCreado").ToString)
            Assert.Equal("Creado Correctamente", dtResp.Select("Correlativo = '9534'")(0)("DoctoCreado"))
            ' The refused order did not stop the next one from getting its guide line.
            Assert.Equal(1, CInt(Ejecutar("SELECT COUNT(*) FROM documentod WHERE Empresa = '01' AND TipoDocto = 'GUIA DESPACHO' AND CorrelativoOrigen = @p0", 9534)))
        End Using
    End Sub
    ''' <summary>
    ''' "Asignar Proveedor con mejor precio": a purchase request (a purchase type of no supplier)
    ''' with two lines becomes one order per supplier, each line going to the supplier whose price
    ''' list has its product cheapest, at that price.
    ''' </summary>
    <Fact>
    Public Sub Con_proveedor_de_mejor_precio_genera_una_orden_por_proveedor()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            ' Children go before parents, so lines and their sub-rows are gone before the headers
            ' and types they refer to.
            For Each sTabla As String In {"documentop", "documentod", "documento", "TipoDocumentoSeg", "TipoDocumentoProd", "tipodocumento"}
                Ejecutar("DELETE FROM " & sTabla & " WHERE Empresa = '01' AND TipoDocto IN ('SOLICITUD LP', 'OC LP')")
            Next
            Ejecutar("DELETE FROM TipoDocumentoRel WHERE Empresa = '01' AND TipoDoctoOrigen = 'SOLICITUD LP'")
            Ejecutar("DELETE FROM ctacte WHERE Empresa = '01' AND CtaCte IN ('PLP1', 'PLP2')")
            Ejecutar("DELETE FROM producto WHERE Empresa = '01' AND Producto = 'PLP3'")
            Ejecutar("DELETE FROM ListaPrecio WHERE Empresa = '01' AND Idlisprecio IN (9541, 9542)")
            Ejecutar("DELETE FROM ListaPrecioD WHERE Empresa = '01' AND Idlisprecio IN (9541, 9542)")
            For Each sTipo As String In {"SOLICITUD LP", "OC LP"}
                ' Only OC LP gets Proveedor 'S' and TipoCtaCte 'PROVEEDOR'; SOLICITUD LP gets 'N'
                ' and an empty account type.
                Ejecutar("INSERT INTO tipodocumento (Empresa, TipoDocto, Descripcion, Sistema, Clase, Cliente, Proveedor, TipoCtaCte, CorrelativoActual, AsignaNumero, DoctoPropio, FactorMonto, FactorMontoProyectado, " &
                         "FactorInventario, FactorInvProyectado, LargoNumero, LargoSerie, Aprobacion, vigente, DetalleSimple, CentroCosto, ProdCentroCosto, Vendedor, Comprador, Local, Zona) " &
                         "VALUES ('01', @p0, @p0, 'COMPRAS', @p0, 'N', @p1, @p2, 0, 'S', 'N', 0, 0, 0, 0, 0, 0, 'S', 'S', 'N', 'N', 'N', 'N', 'N', 'N', 'N')", sTipo, If(sTipo = "OC LP", "S", "N"), If(sTipo = "OC LP", "PROVEEDOR", ""))
                ' '*' with 'rw' grants both types to every user, ADMIN included.
                Ejecutar("INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES ('01', @p0, '*', 'rw')", sTipo)
                Ejecutar("INSERT INTO TipoDocumentoProd (Empresa, TipoDocto, TipoProducto) VALUES ('01', @p0, 'PRODUCTO')", sTipo)
            Next
            ' This relation is what lets SOLICITUD LP be generated into OC LP.
            Ejecutar("INSERT INTO TipoDocumentoRel (Empresa, TipoDoctoOrigen, TipoDoctoDestino) VALUES ('01', 'SOLICITUD LP', 'OC LP')")
            Ejecutar("INSERT INTO producto (Empresa, Producto, Glosa, TipoProducto, Vigente, Unidad, Decimales) VALUES ('01', 'PLP3', 'Producto de lista', 'PRODUCTO', 'S', 'UN', 0)")
            ' Supplier PLP1's list sells P001 at 900 and PLP3 at 300; PLP2's sells P001 at 850.
            For Each sProv As String In {"PLP1", "PLP2"}
                Dim nLista As Integer = If(sProv = "PLP1", 9541, 9542)
                Ejecutar("INSERT INTO ctacte (Empresa, TipoCtaCte, CtaCte, IdCtaCte, RazonSocial, Vigencia, ListaPrecio, CondPago, Ejecutivo) VALUES ('01', 'PROVEEDOR', @p0, @p1, @p0, 'S', @p2, 'CONTADO', 'CP01')", sProv, nLista, "LP" & nLista)
                Ejecutar("INSERT INTO ListaPrecio (Empresa, Idlisprecio, Lisprecio) VALUES ('01', @p0, @p1)", nLista, "LP" & nLista)
                Ejecutar("INSERT INTO ListaPrecioD (Empresa, Idlisprecio, Producto, Fechavigencia, Valor, Moneda) VALUES ('01', @p0, 'P001', '2026-01-01', @p1, 'PESO')", nLista, If(sProv = "PLP1", 900, 850))
            Next
            ' PLP3 is priced only in PLP1's list, so that supplier is its only choice.
            Ejecutar("INSERT INTO ListaPrecioD (Empresa, Idlisprecio, Producto, Fechavigencia, Valor, Moneda) VALUES ('01', 9541, 'PLP3', '2026-01-01', 300, 'PESO')")
            ' The request has no account and zero totals; the prices come only from the lists.
            Ejecutar("INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, IdCtaCte, TipoCtaCte, Bodega, Moneda, Paridad, Neto, SubTotal, Total, Vigencia, Aprobacion, PeriodoLibro, FactorMonto) " &
                     "VALUES ('01', 'SOLICITUD LP', '', '9541', 9541, '2026-12-02', '', '', 'B01', 'PESO', 1, 0, 0, 0, 'S', 'S', '202612', 0)")
            For Each nLinea As Integer In {1, 2}
                Ejecutar("INSERT INTO documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, UnidadIngreso, Cantidad, CantidadIngreso, Precio, SubTotal, Neto, Total, CantidadAsignada, MontoAsignado, Vigente, Fecha, Bodega) " &
                         "VALUES ('01', 'SOLICITUD LP', 9541, @p0, @p0, @p1, 'UN', @p2, @p2, 0, 0, 0, 0, 0, 0, 'S', '2026-12-02', 'B01')", nLinea, If(nLinea = 1, "P001", "PLP3"), 6 - nLinea)
            Next
            ' The start date is left out, so the window still begins on 1 December.
            Dim dtGrid As DataTable = Pendientes(cn, 9541, 9541, , "SOLICITUD LP")
            Assert.Equal(1, dtGrid.Rows.Count)

            ' Empty grouping and ProvLp True; the origin and destination are the two purchase
            ' types set up above.
            Dim dtResp As DataTable = Generar(cn, Seleccion(dtGrid), "", False, "SOLICITUD LP", "OC LP", True)

            ' Two replies, one for each supplier's order.
            Assert.Equal({"Creado Correctamente", "Creado Correctamente"}, dtResp.Rows.Cast(Of DataRow).Select(Function(dr) dr("DoctoCreado").ToString).ToArray())
            ' Each line in the order of the supplier that sells it cheapest, at that price.
            Dim sLinea As String = "SELECT MAX(@c) FROM documento d INNER JOIN documentod l ON l.Empresa = d.Empresa AND l.TipoDocto = d.TipoDocto AND l.Correlativo = d.Correlativo " &
                                   "WHERE d.Empresa = '01' AND d.TipoDocto = 'OC LP' AND l.CorrelativoOrigen = 9541 AND l.Producto = @p0"
            ' 850 beats 900, so P001 goes to PLP2.
            Assert.Equal("PLP2", Ejecutar(sLinea.Replace("@c", "d.IdCtaCte"), "P001"))
            Assert.Equal(850.0, CDbl(Ejecutar(sLinea.Replace("@c", "l.Precio"), "P001")))
            ' 5 units at 850 make 4250, and the order's total equals that line alone, so P001 is
            ' the only line in PLP2's order.
            Assert.Equal(4250.0, CDbl(Ejecutar(sLinea.Replace("@c", "d.Total"), "P001")))
            Assert.Equal("PLP1", Ejecutar(sLinea.Replace("@c", "d.IdCtaCte"), "PLP3"))
            Assert.Equal(300.0, CDbl(Ejecutar(sLinea.Replace("@c", "l.Precio"), "PLP3")))
            ' Both lines were taken, so the request is no longer pending.
            Assert.Equal(0, Pendientes(cn, 9541, 9541, , "SOLICITUD LP").Rows.Count)
        End Using
    End Sub
    ''' <summary>
    ''' An order whose header can't be read (here the server lacks the price-list table that the
    ''' read joins) gives 033's error reply "2": nothing is saved and the order stays pending. The
    ''' message box it shows is closed once on screen.
    ''' </summary>
    <Fact>
    Public Sub Un_origen_que_no_se_puede_leer_no_genera_documento()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Preparar(cn, 9535, 9536)
            ' Both orders are prepared, but only 9535 is read and selected.
            Dim dtGrid As DataTable = Pendientes(cn, 9535, 9535)
            Assert.Equal(1, dtGrid.Rows.Count)
            Dim titulos As List(Of String)
            Ejecutar("ALTER TABLE ListaPrecio RENAME TO ListaPrecio_T53")
            ' The table is renamed back even if Generar throws, so later tests that read
            ' ListaPrecio still find it.
            Try
                titulos = CerrandoMensajes(Sub() Generar(cn, Seleccion(dtGrid), "SinAgrupar"))
            Finally
                Ejecutar("ALTER TABLE ListaPrecio_T53 RENAME TO ListaPrecio")
            End Try
            ' Exactly one message box was shown, titled "Personal".
            Assert.Equal({"Personal"}, titulos)
            Assert.Equal(0, CInt(Ejecutar("SELECT COUNT(*) FROM documentod WHERE Empresa = '01' AND TipoDocto = 'GUIA DESPACHO' AND CorrelativoOrigen = @p0", 9535)))
            ' Since nothing was generated, the order can still be read as pending.
            Assert.Equal(1, Pendientes(cn, 9535, 9535).Rows.Count)
        End Using
    End Sub
End Class
