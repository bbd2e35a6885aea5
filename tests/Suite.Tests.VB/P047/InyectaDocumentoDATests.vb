Imports Xunit

Public Class InyectaDocumentoDATests

    <Fact>
    Public Sub Los_tipos_de_documento_se_validan_y_se_ofrecen_segun_los_permisos_del_usuario()
        ' Clears company T047 from both tables first, so the inserts below cannot collide with
        ' rows a failed run left.
        Ejecutar("delete from tipodocumento where empresa = @p0", "T047")
        Ejecutar("delete from TipoDocumentoSeg where empresa = @p0", "T047")
        Dim sTipo As String = "insert into tipodocumento (empresa, tipodocto, sistema) values (@p0, @p1, @p2)"
        Ejecutar(sTipo, "T047", "FACTURA", "VENTAS")
        Ejecutar(sTipo, "T047", "BOLETA", "VENTAS")
        Ejecutar(sTipo, "T047", "NOTA", "VENTAS")
        Ejecutar(sTipo, "T047", "OC", "COMPRAS")
        Dim sSeg As String = "insert into TipoDocumentoSeg (empresa, tipodocto, usr, permisos) values (@p0, @p1, @p2, @p3)"
        ' Permissions per type: FACTURA RWD for ANA, BOLETA RW for any user through *, NOTA only R
        ' for ANA, and OC RW for ANA in the COMPRAS system.
        Ejecutar(sSeg, "T047", "FACTURA", "ANA", "RWD")
        Ejecutar(sSeg, "T047", "BOLETA", "*", "RW")
        Ejecutar(sSeg, "T047", "NOTA", "ANA", "R")
        Ejecutar(sSeg, "T047", "OC", "ANA", "RW")
        ' The Finally block removes the T047 rows even when an assertion fails.
        Try
            Dim oDA As New welreLix.InyectaDocumento_DA("T047", TestDb.ConnectionString, 30, "ANA")
            Assert.True(oDA.ExisteTipoDocto("FACTURA"))
            Assert.False(oDA.ExisteTipoDocto("GUIA"))

            Dim oSistemas As DataTable = oDA.GetSistemas()
            ' Array equality checks order too, so the systems must come back as COMPRAS then
            ' VENTAS.
            Assert.Equal({"COMPRAS", "VENTAS"}, oSistemas.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
            Dim oTipos As DataTable = oDA.GetTiposDocumento("VENTAS")
            ' NOTA is a VENTAS type and has an ANA row, but that row holds R alone, and the
            ' expected list leaves it out. BOLETA is listed through its * row.
            Assert.Equal({"BOLETA", "FACTURA"}, oTipos.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
        Finally
            Ejecutar("delete from tipodocumento where empresa = @p0", "T047")
            Ejecutar("delete from TipoDocumentoSeg where empresa = @p0", "T047")
        End Try
    End Sub

    <Fact>
    Public Sub El_detalle_del_documento_trae_cada_analisis_con_su_nombre_y_su_valor()
        Ejecutar("delete from documentod where empresa = @p0", "T047")
        ' Fills analisis3, 24 and 25 with values that name their own column, so a value read from
        ' a neighbouring column would not match.
        Ejecutar("insert into documentod (empresa, tipodocto, correlativo, secuencia, linea, producto, analisis3, analisis24, analisis25) values (@p0, 'FACTURA', 1, 1, 1, 'P001', 'A3', 'A24', 'A25')", "T047")
        Try
            ' The correlativo is stored as the number 1 and passed here as the string "1".
            Dim oDetalle As DataTable = New welreLix.InyectaDocumento_DA("T047", TestDb.ConnectionString, 30, "ANA").getDetalleDocumento("FACTURA", "1")
            Assert.Equal("A3", CStr(oDetalle.Rows(0)("analisis3")))
            Assert.Equal("A25", CStr(oDetalle.Rows(0)("analisis25")))
        Finally
            Ejecutar("delete from documentod where empresa = @p0", "T047")
        End Try
    End Sub

    <Fact>
    Public Sub Un_producto_sin_marca_de_serie_ni_de_lote_no_los_exige()
        Ejecutar("delete from producto where empresa = @p0", "T047")
        ' Only empresa, producto and unidad are set; every other product column takes its table
        ' default.
        Ejecutar("insert into producto (empresa, producto, unidad) values (@p0, 'P047', 'UN')", "T047")
        Try
            Dim oDA As New welreLix.InyectaDocumento_DA("T047", TestDb.ConnectionString, 30, "ANA")
            Assert.False(oDA.ProdSerie("P047"))
            Assert.False(oDA.ProdLote("P047"))
        Finally
            Ejecutar("delete from producto where empresa = @p0", "T047")
        End Try
    End Sub

End Class
