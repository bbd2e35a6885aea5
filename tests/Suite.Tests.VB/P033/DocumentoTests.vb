Imports System.Data.SqlClient
Imports Xunit
Imports welreLix
Imports welreLix.elvavelBLPOSCore

''' <summary>
''' A sales document read through the business object as the integration prepares it, changed
''' and saved back.
''' </summary>
Public Class DocumentoTests
    ''' <summary>
    ''' Differs from the "T33" of the type tests, so the two fixtures do not delete each other's
    ''' rows.
    ''' </summary>
    Private Const Emp As String = "T33D"

    Private Shared Sub Preparar(cn As SqlConnection)
        For Each t In {"DocumentoV", "DocumentoP", "DocumentoD", "Documento", "TipoDocumentoFormula", "TipoDocumentoRel", "TipoDocumentoProd", "TipoDocumentoSeg", "TipoDocumento", "Producto", "CtaCte", "gen_tabcod"}
            Ejecutar("DELETE FROM " & t & " WHERE Empresa = @p0", Emp)
        Next
        For Each t In {"con_secaux", "con_enccom"}
            Ejecutar("DELETE FROM " & t & " WHERE Empresa = @p0", Emp)
        Next
        ' Base currency and bimoneda are both PESO, so no amount is converted.
        Ejecutar("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES (@p0, 'CONFIG.EMPRESA', 'MONEDA', 'Moneda base', 'PESO'), (@p0, 'CONFIG.CONTAB', 'BIMONEDA', 'Bimoneda', 'PESO'), " &
                     "(@p0, 'CONFIG.COMERCIAL', 'CTACTE.CLIENTE', 'Clientes', 'CLIENTE'), (@p0, 'CONFIG.EMPRESA', 'RAZON', 'Razon social', 'Empresa T33')", Emp)
        Ejecutar("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1) VALUES (@p0, 'CONFIG.COMERCIAL', 'DECIMALES.CANTIDAD', 'Decimales de cantidad', 0)", Emp)
        ' One 'N' row per analysis field: 60 for AnalisisE and 30 for Analisis.
        For i As Integer = 1 To 60
            Ejecutar("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Texto1) VALUES (@p0, 'CONFIG.TABDOC', 'AnalisisE" & i & "', 'N')", Emp)
            If i <= 30 Then Ejecutar("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Texto1) VALUES (@p0, 'CONFIG.TABDOC', 'Analisis" & i & "', 'N')", Emp)
        Next
        Ejecutar("INSERT INTO con_enccom (Empresa, Proceso, Fecha) VALUES (@p0, 'APERTURA', '2024-01-01')", Emp)
        Ejecutar("INSERT INTO con_secaux (Empresa, Tipo, Secuencia, Ind_Codigo_Valor, Titulo, Codigo_Valor) VALUES (@p0, 'CLIENTE', 1, 'C', 'Cliente', 'CLIENTE')", Emp)
        Ejecutar("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1, Valor2, Valor3) VALUES (@p0, 'GEN_MONEDA', 'PESO', 'Peso', 1, 0, 0)", Emp)
        ' NV carries FactorMonto 0 and FV 1; the relation row below makes FV a type that may
        ' follow NV.
        Ejecutar("INSERT INTO TipoDocumento (Empresa, TipoDocto, Sistema, Clase, AsignaNumero, Vigente, TipoCtaCte, Cliente, FactorMonto, FactorInventario, FactorInvProyectado, FactorMontoProyectado, Aprobacion, Emision) VALUES " &
                     "(@p0, 'FV', 'VENTAS', 'Factura', 'S', 'S', 'CLIENTE', 'S', 1, 0, 0, 0, 'N', 'N'), (@p0, 'NV', 'VENTAS', 'Nota de Venta', 'S', 'S', 'CLIENTE', 'S', 0, 0, 0, 0, 'N', 'N')", Emp)
        Ejecutar("INSERT INTO TipoDocumentoRel (Empresa, TipoDoctoOrigen, TipoDoctoDestino) VALUES (@p0, 'NV', 'FV')", Emp)
        Ejecutar("INSERT INTO TipoDocumentoProd (Empresa, TipoDocto, TipoProducto) VALUES (@p0, 'FV', 'PRODUCTO')", Emp)
        Ejecutar("INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES (@p0, 'FV', '*', 'RWXD')", Emp)
        ' The single FV formula charges 19% of the base across the whole validity range.
        Ejecutar("INSERT INTO TipoDocumentoFormula (Empresa, TipoDocto, Nombre, Orden, Visible, Porcentaje, Expresion, Titulo, FechaInicio, FechaFin, Cuenta, Factor, Validacion, ValidacionMsg, Prorrateo, Tipo, DistDescGlobal) " &
                     "VALUES (@p0, 'FV', 'IVA', 1, 1, 19, 'Base * 0.19', 'IVA', '2000-01-01', '2099-12-31', '', 1, '', '', 0, 'M', 0)", Emp)
        Ejecutar("INSERT INTO CtaCte (Empresa, CtaCte, IdCtaCte, TipoCtaCte, CodLegal, RazonSocial, Vigencia) VALUES (@p0, 'C1', 1, 'CLIENTE', '11111111-1', 'Cliente Uno', 'S')", Emp)
        Ejecutar("INSERT INTO Producto (Empresa, Producto, Glosa, TipoProducto, Unidad, Decimales, Factor1) VALUES (@p0, 'P1', 'Tornillo', 'PRODUCTO', 'UN', 0, 1)", Emp)
        ' FV 7 is stored as 1000 plus 190 IVA = 1190, and NV 1 as 2500 with no tax.
        Ejecutar("INSERT INTO Documento (Empresa, TipoDocto, Correlativo, Numero, CtaCte, IdCtaCte, Fecha, FechaVcto, Moneda, Paridad, Neto, SubTotal, Total, Aprobacion, Vigencia, Emitido) VALUES " &
                     "(@p0, 'FV', 7, '1007', 'C1', 'C1', '2024-03-05', '2024-04-04', 'PESO', 1, 1000, 1000, 1190, 'S', 'S', 'N'), (@p0, 'NV', 1, '501', 'C1', 'C1', '2024-03-01', '2024-03-01', 'PESO', 1, 2500, 2500, 2500, 'S', 'S', 'N')", Emp)
        ' The NV line has 5 units with 2 already assigned, leaving 3 to come into a following
        ' document.
        Ejecutar("INSERT INTO DocumentoD (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, UnidadIngreso, Cantidad, CantidadIngreso, CantidadAsignada, Precio, PrecioIngreso, SubTotal, SubTotalIngreso, Neto, NetoIngreso, Total, TotalIngreso, Vigente) VALUES " &
                     "(@p0, 'FV', 7, 1, 1, 'P1', 'UN', 2, 2, 0, 500, 500, 1000, 1000, 1000, 1000, 1000, 1000, 'S'), (@p0, 'NV', 1, 1, 1, 'P1', 'UN', 5, 5, 2, 500, 500, 2500, 2500, 2500, 2500, 2500, 2500, 'S')", Emp)
        ' The stored IVA value of FV 7, 190, matches its header total.
        Ejecutar("INSERT INTO DocumentoV (Empresa, TipoDocto, Correlativo, Nombre, Orden, Factor, Monto, MontoIngreso) VALUES (@p0, 'FV', 7, 'IVA', 1, 1, 190, 190)", Emp)
    End Sub

    ' The next document of order NV 1, read with the lines still pending in it.
    Private Shared Function Posterior(cn As SqlConnection) As elvavelDocumento
        ' Every helper reloads the data, so each test starts from the same rows.
        Preparar(cn)
        Dim d = Documento(cn)
        Assert.True(d.DBRead(True))
        d.FechaSel = #3/10/2024#
        Dim sel As New DataTable
        ' Source documents are chosen by type, correlativo and account; '1' reports that their
        ' pending lines were read.
        sel.Columns.Add("TipoDocto") : sel.Columns.Add("Correlativo") : sel.Columns.Add("IdCtaCte")
        sel.Rows.Add("NV", "1", "C1")
        Assert.Equal("1"c, d.LeerDocumentosSelecPosteriores(d, sel, False, True, False))
        Return d
    End Function

    ' Invoice FV 1007 of C1, read back.
    Private Shared Function Leido(cn As SqlConnection) As elvavelDocumento
        Preparar(cn)
        Dim d = Documento(cn)
        ' Account and number pick the invoice; its correlativo 7 comes back from the stored row.
        d.ctacte = "C1" : d.IdCtacte = "C1" : d.Numero = "1007"
        Assert.True(d.DBRead(False))
        Return d
    End Function

    ' The sequence of the integration: external classes, company parameters, data, type.
    Private Shared Function Documento(cn As SqlConnection) As elvavelDocumento
        Dim d As New elvavelDocumento
        d.Empresa = Emp : d.Usuario = "ana" : d.ConexionGL = cn : d.NombreAPP = "Prueba"
        Dim pg As New ElvavelParamGenerales
        ' The parameters load through the same connection, so the gen_tabcod rows above must
        ' already be there.
        pg.Empresa = Emp : pg.ConexionGL = cn
        d.InicializaClasesExternas()
        d.FCtacte = New ElvavelCtaCte
        d.FCtacte.Empresa = Emp : d.FCtacte.ConexionGL = cn
        pg.usuario = "ana"
        pg.InicializacionParametrosComercial()
        d.ParamG = pg
        d.IniciaLizacionDatos()
        d.ParamComercial.Tabcod = pg.Tabcod
        d.calc = New DBCAlc
        d.TipoDocto = "FV"
        Return d
    End Function

    <Fact>
    Public Sub Un_documento_leido_cambiado_y_grabado_queda_con_sus_nuevos_valores()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Dim d = Leido(cn)
            Assert.Equal(7L, d.Correlativo)
            Assert.Equal(1, d.Productos.Count)
            ' The total comes from the stored 1190.
            Assert.Equal(1190.0, d.calc.total)

            Dim l As elvavelDocumentoD = d.Productos(1)
            ' 3 × 500 = 1500, plus 19% IVA of 285, gives the 1785 checked after saving.
            l.CantidadIngreso = 3
            d.Glosa = "Tres unidades"
            Assert.True(d.SaveDocumento(d))
            Assert.Equal(3.0, CDbl(Ejecutar("SELECT Cantidad FROM DocumentoD WHERE Empresa = @p0 and Correlativo = 7", Emp)))
            Assert.Equal("Tres unidades", Ejecutar("SELECT Glosa FROM Documento WHERE Empresa = @p0 and Correlativo = 7", Emp))
            Assert.Equal(1785.0, CDbl(Ejecutar("SELECT Total FROM Documento WHERE Empresa = @p0 and Correlativo = 7", Emp)))
        End Using
    End Sub
    ' The next document of an order: the lines still pending come in, and saving assigns them in
    ' the order, which is then closed.
    <Fact>
    Public Sub Un_documento_posterior_toma_lo_pendiente_del_origen_y_lo_asigna_al_grabar()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Dim d = Posterior(cn)
            Assert.Equal(1, d.Productos.Count)
            ' Only the 3 pending units of the 5 on the order come in.
            Assert.Equal(3.0, CType(d.Productos(1), elvavelDocumentoD).Cantidad)
            ' Correlativo 20 is free, unlike 7, which the conflict test reuses.
            d.Numero = "2001" : d.Correlativo = 20
            Assert.True(d.SaveDocumento(d))
            ' Saving adds the 3 units to the 2 already assigned, making 5 of 5, and the order's
            ' Vigencia turns to N.
            Assert.Equal(5.0, CDbl(Ejecutar("SELECT CantidadAsignada FROM DocumentoD WHERE Empresa = @p0 and TipoDocto = 'NV' and Correlativo = 1", Emp)))
            Assert.Equal("N", Ejecutar("SELECT Vigencia FROM Documento WHERE Empresa = @p0 and TipoDocto = 'NV' and Correlativo = 1", Emp))
            Assert.Equal(3.0, CDbl(Ejecutar("SELECT Cantidad FROM DocumentoD WHERE Empresa = @p0 and TipoDocto = 'FV' and Correlativo = 20", Emp)))
        End Using
    End Sub
    ' A line of a product with a serial mask opened into one row a unit: the serials follow the
    ' source's in hexadecimal, also past the 32-bit range.
    <Fact>
    Public Sub Una_serie_con_mascara_se_abre_en_filas_con_las_series_hexadecimales_siguientes()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Dim d = Leido(cn)
            Dim l As elvavelDocumentoD = d.Productos(1)
            ' 7FFFFFFF is the largest signed 32-bit value, so 80000000 next shows the serial
            ' passing that range; 3 units open into 3 lines.
            l.DefProd.Prod_MascaraSerie = "HHHHHHHH"
            l.Serie = "7FFFFFFF" : l.CantidadIngreso = 3
            d.AbrirLoteSerie("Serie", 0, d, d.ParamG, d.calc, "", "", 0, 0, 0)
            Assert.Equal({"7FFFFFFF", "80000000", "80000001"}, d.Productos.Cast(Of elvavelDocumentoD).Select(Function(p) p.Serie).ToArray())
        End Using
    End Sub
    ' Grouped sources whose lines cannot be read (the server refuses the connection) give an
    ' error, not a document without lines. The message box it shows is closed once on screen.
    <Fact>
    Public Sub Una_seleccion_agrupada_cuyas_lineas_no_se_leen_da_error()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Preparar(cn)
            Dim d = Documento(cn)
            Assert.True(d.DBRead(True))
            Dim sel As New DataTable
            sel.Columns.Add("TipoDocto") : sel.Columns.Add("Correlativo") : sel.Columns.Add("IdCtaCte")
            ' Two sources are selected, and only NV 1 exists.
            sel.Rows.Add("NV", "1", "C1") : sel.Rows.Add("NV", "2", "C1")
            ' The bad password makes any new connection the document opens fail at login, while cn
            ' stays open for this code.
            d.ConexionGL = New SqlConnection(New SqlConnectionStringBuilder(TestDb.ConnectionString) With {.Password = "-"}.ConnectionString)
            ' '2' is the error result, unlike the '1' of a successful read; the helper collects
            ' the titles of the message boxes it closes.
            Dim titulos As List(Of String) = CerrandoMensajes(Sub() Assert.Equal("2"c, d.LeerDocumentosSelecPosteriores(New DataTable, d, sel, True, False)))
            ' Exactly one box was shown.
            Assert.Equal({"Personal"}, titulos)
        End Using
    End Sub
    ' The next document of an order under a correlativo already taken: its header is not written,
    ' and the save says so and leaves no transaction open on the connection for the next save.
    <Fact>
    Public Sub Una_cabecera_que_no_se_graba_deshace_la_transaccion()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Dim d = Posterior(cn)
            ' Correlativo 7 already belongs to invoice FV 1007, so the header insert conflicts.
            d.Numero = "2001" : d.Correlativo = 7
            Dim titulos As List(Of String) = CerrandoMensajes(Sub() Assert.False(d.SaveDocumento(d)))
            Assert.Equal({"Ingreso de movimientos de venta"}, titulos)
            ' SqlConnection.BeginTransaction throws while another transaction is open, so this
            ' passes only if the failed save rolled back.
            cn.BeginTransaction().Rollback()
        End Using
    End Sub
End Class
