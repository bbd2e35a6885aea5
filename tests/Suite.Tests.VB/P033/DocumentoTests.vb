Imports System.Data.SqlClient
Imports Xunit
Imports welreLix
Imports welreLix.elvavelBLPOSCore

''' <summary>
''' A sales document read through the business object as the integration prepares it, changed
''' and saved back.
''' </summary>
Public Class DocumentoTests
    Private Const Emp As String = "T33D"

    Private Shared Sub Ejecutar(cn As SqlConnection, sql As String)
        Using cmd As New SqlCommand(sql, cn)
            cmd.Parameters.AddWithValue("@e", Emp)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Function Leer(cn As SqlConnection, sql As String) As Object
        Using cmd As New SqlCommand(sql, cn)
            cmd.Parameters.AddWithValue("@e", Emp)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Sub Preparar(cn As SqlConnection)
        For Each t In {"DocumentoV", "DocumentoP", "DocumentoD", "Documento", "TipoDocumentoFormula", "TipoDocumentoRel", "TipoDocumentoProd", "TipoDocumentoSeg", "TipoDocumento", "Producto", "CtaCte", "gen_tabcod"}
            Ejecutar(cn, "DELETE FROM " & t & " WHERE Empresa = @e")
        Next
        For Each t In {"con_secaux", "con_enccom"}
            Ejecutar(cn, "DELETE FROM " & t & " WHERE Empresa = @e")
        Next
        Ejecutar(cn, "INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Texto) VALUES (@e, 'CONFIG.EMPRESA', 'MONEDA', 'Moneda base', 'PESO'), (@e, 'CONFIG.CONTAB', 'BIMONEDA', 'Bimoneda', 'PESO'), " &
                     "(@e, 'CONFIG.COMERCIAL', 'CTACTE.CLIENTE', 'Clientes', 'CLIENTE'), (@e, 'CONFIG.EMPRESA', 'RAZON', 'Razon social', 'Empresa T33')")
        Ejecutar(cn, "INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1) VALUES (@e, 'CONFIG.COMERCIAL', 'DECIMALES.CANTIDAD', 'Decimales de cantidad', 0)")
        For i As Integer = 1 To 60
            Ejecutar(cn, "INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Texto1) VALUES (@e, 'CONFIG.TABDOC', 'AnalisisE" & i & "', 'N')")
            If i <= 30 Then Ejecutar(cn, "INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Texto1) VALUES (@e, 'CONFIG.TABDOC', 'Analisis" & i & "', 'N')")
        Next
        Ejecutar(cn, "INSERT INTO con_enccom (Empresa, Proceso, Fecha) VALUES (@e, 'APERTURA', '2024-01-01')")
        Ejecutar(cn, "INSERT INTO con_secaux (Empresa, Tipo, Secuencia, Ind_Codigo_Valor, Titulo, Codigo_Valor) VALUES (@e, 'CLIENTE', 1, 'C', 'Cliente', 'CLIENTE')")
        Ejecutar(cn, "INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1, Valor2, Valor3) VALUES (@e, 'GEN_MONEDA', 'PESO', 'Peso', 1, 0, 0)")
        Ejecutar(cn, "INSERT INTO TipoDocumento (Empresa, TipoDocto, Sistema, Clase, AsignaNumero, Vigente, TipoCtaCte, Cliente, FactorMonto, FactorInventario, FactorInvProyectado, FactorMontoProyectado, Aprobacion, Emision) VALUES " &
                     "(@e, 'FV', 'VENTAS', 'Factura', 'S', 'S', 'CLIENTE', 'S', 1, 0, 0, 0, 'N', 'N'), (@e, 'NV', 'VENTAS', 'Nota de Venta', 'S', 'S', 'CLIENTE', 'S', 0, 0, 0, 0, 'N', 'N')")
        Ejecutar(cn, "INSERT INTO TipoDocumentoRel (Empresa, TipoDoctoOrigen, TipoDoctoDestino) VALUES (@e, 'NV', 'FV')")
        Ejecutar(cn, "INSERT INTO TipoDocumentoProd (Empresa, TipoDocto, TipoProducto) VALUES (@e, 'FV', 'PRODUCTO')")
        Ejecutar(cn, "INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) VALUES (@e, 'FV', '*', 'RWXD')")
        Ejecutar(cn, "INSERT INTO TipoDocumentoFormula (Empresa, TipoDocto, Nombre, Orden, Visible, Porcentaje, Expresion, Titulo, FechaInicio, FechaFin, Cuenta, Factor, Validacion, ValidacionMsg, Prorrateo, Tipo, DistDescGlobal) " &
                     "VALUES (@e, 'FV', 'IVA', 1, 1, 19, 'Base * 0.19', 'IVA', '2000-01-01', '2099-12-31', '', 1, '', '', 0, 'M', 0)")
        Ejecutar(cn, "INSERT INTO CtaCte (Empresa, CtaCte, IdCtaCte, TipoCtaCte, CodLegal, RazonSocial, Vigencia) VALUES (@e, 'C1', 1, 'CLIENTE', '11111111-1', 'Cliente Uno', 'S')")
        Ejecutar(cn, "INSERT INTO Producto (Empresa, Producto, Glosa, TipoProducto, Unidad, Decimales, Factor1) VALUES (@e, 'P1', 'Tornillo', 'PRODUCTO', 'UN', 0, 1)")
        Ejecutar(cn, "INSERT INTO Documento (Empresa, TipoDocto, Correlativo, Numero, CtaCte, IdCtaCte, Fecha, FechaVcto, Moneda, Paridad, Neto, SubTotal, Total, Aprobacion, Vigencia, Emitido) VALUES " &
                     "(@e, 'FV', 7, '1007', 'C1', 'C1', '2024-03-05', '2024-04-04', 'PESO', 1, 1000, 1000, 1190, 'S', 'S', 'N'), (@e, 'NV', 1, '501', 'C1', 'C1', '2024-03-01', '2024-03-01', 'PESO', 1, 2500, 2500, 2500, 'S', 'S', 'N')")
        Ejecutar(cn, "INSERT INTO DocumentoD (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, UnidadIngreso, Cantidad, CantidadIngreso, CantidadAsignada, Precio, PrecioIngreso, SubTotal, SubTotalIngreso, Neto, NetoIngreso, Total, TotalIngreso, Vigente) VALUES " &
                     "(@e, 'FV', 7, 1, 1, 'P1', 'UN', 2, 2, 0, 500, 500, 1000, 1000, 1000, 1000, 1000, 1000, 'S'), (@e, 'NV', 1, 1, 1, 'P1', 'UN', 5, 5, 2, 500, 500, 2500, 2500, 2500, 2500, 2500, 2500, 'S')")
        Ejecutar(cn, "INSERT INTO DocumentoV (Empresa, TipoDocto, Correlativo, Nombre, Orden, Factor, Monto, MontoIngreso) VALUES (@e, 'FV', 7, 'IVA', 1, 1, 190, 190)")
    End Sub

    ' The sequence of the integration: external classes, company parameters, data, type.
    Private Shared Function Documento(cn As SqlConnection) As elvavelDocumento
        Dim d As New elvavelDocumento
        d.Empresa = Emp : d.Usuario = "ana" : d.ConexionGL = cn : d.NombreAPP = "Prueba"
        Dim pg As New ElvavelParamGenerales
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
            Preparar(cn)
            Dim d = Documento(cn)
            d.ctacte = "C1" : d.IdCtacte = "C1" : d.Numero = "1007"
            Assert.True(d.DBRead(False))
            Assert.Equal(7L, d.Correlativo)
            Assert.Equal(1, d.Productos.Count)
            Assert.Equal(1190.0, d.calc.total)

            Dim l As elvavelDocumentoD = d.Productos(1)
            l.CantidadIngreso = 3
            d.Glosa = "Tres unidades"
            Assert.True(d.SaveDocumento(d))
            Assert.Equal(3.0, CDbl(Leer(cn, "SELECT Cantidad FROM DocumentoD WHERE Empresa = @e and Correlativo = 7")))
            Assert.Equal("Tres unidades", Leer(cn, "SELECT Glosa FROM Documento WHERE Empresa = @e and Correlativo = 7"))
            Assert.Equal(1785.0, CDbl(Leer(cn, "SELECT Total FROM Documento WHERE Empresa = @e and Correlativo = 7")))
        End Using
    End Sub
    ' The next document of an order: the lines still pending come in, and saving assigns them in
    ' the order, which is then closed.
    <Fact>
    Public Sub Un_documento_posterior_toma_lo_pendiente_del_origen_y_lo_asigna_al_grabar()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Preparar(cn)
            Dim d = Documento(cn)
            Assert.True(d.DBRead(True))
            d.FechaSel = #3/10/2024#
            Dim sel As New DataTable
            sel.Columns.Add("TipoDocto") : sel.Columns.Add("Correlativo") : sel.Columns.Add("IdCtaCte")
            sel.Rows.Add("NV", "1", "C1")
            Assert.Equal("1"c, d.LeerDocumentosSelecPosteriores(d, sel, False, True, False))
            Assert.Equal(1, d.Productos.Count)
            Assert.Equal(3.0, CType(d.Productos(1), elvavelDocumentoD).Cantidad)
            d.Numero = "2001" : d.Correlativo = 20
            Assert.True(d.SaveDocumento(d))
            Assert.Equal(5.0, CDbl(Leer(cn, "SELECT CantidadAsignada FROM DocumentoD WHERE Empresa = @e and TipoDocto = 'NV' and Correlativo = 1")))
            Assert.Equal("N", Leer(cn, "SELECT Vigencia FROM Documento WHERE Empresa = @e and TipoDocto = 'NV' and Correlativo = 1"))
            Assert.Equal(3.0, CDbl(Leer(cn, "SELECT Cantidad FROM DocumentoD WHERE Empresa = @e and TipoDocto = 'FV' and Correlativo = 20")))
        End Using
    End Sub
End Class
