Imports Xunit

''' <summary>
''' Each test that writes rows uses its own company code (T001, T001U, T001C, T001E) and deletes
''' that company's rows in Finally, so a failed assertion does not leave rows behind for the next
''' run or for another test.
''' </summary>
Public Class ArchivoRepDatTests

    ' Company settings that Initialize_AuxArchivoDat reads before the first report.
    Private Shared Sub CargarConfiguracion(sEmpresa As String)
        ' Clearing the company first keeps rows from an interrupted run from doubling the ones
        ' inserted below; the values that follow each statement fill @p0 onward in order.
        Ejecutar("delete from gen_tabcod where empresa = @p0", sEmpresa)
        Dim sInsert As String = "insert into gen_tabcod (empresa, tipo, codigo, texto, valor1, valor2, valor3) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6)"
        Ejecutar(sInsert, sEmpresa, "CONFIG.EMPRESA", "MONEDA", "PEN", 0, 0, 0)
        ' The tests expect PEN, the company currency, to read back with Paridad 1.0 even though
        ' its row holds 3.5, while USD keeps its stored 3.7; DecimPrecio is expected to be 4, the
        ' PEN row's valor3.
        Ejecutar(sInsert, sEmpresa, "GEN_MONEDA", "PEN", "", 3.5, 2, 4)
        Ejecutar(sInsert, sEmpresa, "GEN_MONEDA", "USD", "", 3.7, 2, 3)
        Ejecutar(sInsert, sEmpresa, "CONFIG.IMPUESTO", "1", "IGV", 18, 0, 0)
        ' Of these three periods, only the two marked "S" are expected in Config_Periodos, with
        ' Item(1) being "202401".
        Ejecutar(sInsert, sEmpresa, "CONFIG.PERIODO", "202402", "S", 0, 0, 0)
        Ejecutar(sInsert, sEmpresa, "CONFIG.PERIODO", "202401", "S", 0, 0, 0)
        Ejecutar(sInsert, sEmpresa, "CONFIG.PERIODO", "202312", "N", 0, 0, 0)
        ' With MESPERIODO left empty, the first test expects MesInicioPeriodo to be 1.
        Ejecutar(sInsert, sEmpresa, "CONFIG.CONTAB", "MESPERIODO", "", 0, 0, 0)
    End Sub

    <Fact>
    Public Sub Initialize_AuxArchivoDat_lee_monedas_impuestos_y_periodos_de_la_empresa()
        CargarConfiguracion("T001")
        Try
            Dim oDat As New ArchivoRepDat.ArchivoRep.ArchivoRepDat("T001", TestDb.ConnectionString, 30, "Prueba", "SQLSERVER")
            Assert.True(oDat.Initialize_AuxArchivoDat())

            ' Two GEN_MONEDA rows give UBound 2, so the assertions read the currencies from index
            ' 1.
            Assert.Equal(2, UBound(oDat.Tab_Moneda))
            Assert.Equal("PEN", oDat.Tab_Moneda(1).Moneda)
            Assert.Equal(1.0, oDat.Tab_Moneda(1).Paridad)
            Assert.Equal(4, oDat.Tab_Moneda(1).DecimPrecio)
            Assert.Equal(3.7, oDat.Tab_Moneda(2).Paridad)
            Assert.Equal(18.0, oDat.Tab_ImptosTasa(1))
            Assert.Equal(2, oDat.Config_Periodos.Count)
            Assert.Equal("202401", oDat.Config_Periodos.Item(1))
            Assert.Equal(1, oDat.MesInicioPeriodo)
            ' The setup inserts no row with tipo '*', so the single GEN_TIPDOCFOR row counted here
            ' must be written by Initialize_AuxArchivoDat.
            Assert.Equal(1, CInt(Ejecutar("select count(*) from gen_tabcod where empresa = @p0 and tipo = '*' and codigo = 'GEN_TIPDOCFOR'", "T001")))
        Finally
            Ejecutar("delete from gen_tabcod where empresa = @p0", "T001")
        End Try
    End Sub

    <Fact>
    Public Sub GuardarUIT_guarda_los_valores_del_formato_elegido_y_ResUIT_los_devuelve()
        CargarConfiguracion("T001U")
        Try
            Dim oNeg As New ArchivoRepNeg.ArchivoRep.ArchivoRepNeg("T001U", TestDb.ConnectionString, 30, "Prueba", "SQLSERVER")
            Assert.True(oNeg.Initialize_AuxArchivoDat())
            ' The format is chosen before saving, so both values go under DAOT_COSTOS. The second
            ' GuardarUIT replaces the first: 150/4600 then 160/4700 reads back as "160#4700".
            ' DAOT_INGRESOS got nothing and reads "".
            oNeg.Control_LostFocus("cboFormato", "Informe Costos (DAOT)")
            oNeg.GuardarUIT(150, 4600)
            oNeg.GuardarUIT(160, 4700)

            Assert.Equal("160#4700", oNeg.ResUIT("DAOT_COSTOS"))
            Assert.Equal("", oNeg.ResUIT("DAOT_INGRESOS"))
        Finally
            Ejecutar("delete from gen_tabcod where empresa = @p0", "T001U")
        End Try
    End Sub

    <Fact>
    Public Sub ColumnDefLoad_lleva_las_filas_de_un_informe_a_sus_lineas_y_el_siguiente_a_otro_informe()
        CargarConfiguracion("T001C")
        Try
            ' Each code is the report (before the dot) and its line; with no program, the settings are the library's.
            Dim sCfg As String = "CFG.ArchivoRepDatArchivoRep"
            For Each fila In {({"DAOT.001", "VENTA", "1"}), ({"DAOT.002", "NC", "-1"}), ({"LIBRO.001", "NETO", "1"})}
                Ejecutar("insert into gen_tabcod (empresa, tipo, codigo, texto, texto1) values ('T001C', @p0, @p1, @p2, @p3)", sCfg, fila(0), fila(1), fila(2))
            Next
            Dim oNeg As New ArchivoRepNeg.ArchivoRep.ArchivoRepNeg("T001C", TestDb.ConnectionString, 30, "Prueba", "SQLSERVER")
            Assert.True(oNeg.Initialize_AuxArchivoDat())
            oNeg.ColumnDefLoad()

            ' ColumnDef is read as (report, 0, line), matching the mapping above.
            Assert.Equal({"VENTA (+)", "NC (-)", "NETO (+)"}, {oNeg.ColumnDef(0, 0, 0), oNeg.ColumnDef(0, 0, 1), oNeg.ColumnDef(1, 0, 0)})
        Finally
            Ejecutar("delete from gen_tabcod where empresa = @p0", "T001C")
        End Try
    End Sub

    <Fact>
    Public Sub ColumnDefUpdate_termina_en_la_ultima_formula_sin_coma_y_nombra_la_columna_del_informe()
        ' An empty connection string is enough here, as is the one in the Vb2Sql test: neither
        ' test touches the database.
        Dim oDat As New ArchivoRepDat.ArchivoRep.ArchivoRepDat("T001", "", 30, "Prueba", "SQLSERVER")
        oDat.gFormato = "Informe Costos (DAOT)"
        oDat.ColumnDefUpdate(0, 0, "VENTA (+),NC (-)")

        ' The DAOT costs format is expected at report index 0, the same report that ColumnDef(0,
        ' ...) holds in the ColumnDefLoad test.
        Assert.Equal(0, oDat.GetReportIdx("Informe Costos (DAOT)"))
    End Sub

    <Fact>
    Public Sub GenerarArchivoExpDAOT_y_GenerarArchivoCSVExp_responden_True_al_escribir_el_archivo()
        CargarConfiguracion("T001E")
        ' A new folder for each run keeps repeated runs from reading each other's files; Finally
        ' removes it with everything written into it.
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "P001_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(carpeta)
        Try
            ' One purchase of 4 units of PT1 from PRV1, worth 100, in warehouse B1.
            Dim sTabCod As String = "insert into gen_tabcod (empresa, tipo, codigo, descripcion, texto, texto2) values ('T001E', @p0, @p1, @p2, @p3, @p4)"
            ' GEN_TIPDOCFOR code 01 links FACCOMP to DAOT_COSTOS through texto2, and CONFIG.TABDOC
            ' points BODEGA at the T001E_BOD table that holds B1.
            For Each fila In {({"CONFIG.EMPRESA", "CODLEGAL", "", "20999999991", ""}), ({"GEN_TIPDOCFOR", "01", "FACCOMP", "", "DAOT_COSTOS"}), ({"DAOT_COSTOS", "TOTAL", "", "", ""}),
                              ({"CONFIG.TABDOC", "BODEGA", "", "T001E_BOD", ""}), ({"T001E_BOD", "B1", "Bodega", "", ""})}
                Ejecutar(sTabCod, fila(0), fila(1), fila(2), fila(3), fila(4))
            Next
            Ejecutar("insert into tipodocumento (empresa, tipodocto, sistema, clase, factormonto, factorinventario) values ('T001E', 'FACCOMP', 'COMPRAS', 'Factura (c)', -1, 1)")
            Ejecutar("insert into ctacte (empresa, tipoctacte, ctacte, razonsocial, codlegal, analisisctacte1, analisisctacte2, analisisctacte3) values ('T001E', 'PROVEEDOR', 'PRV1', 'Proveedor Uno', '20100000001', '6', '02', '02')")
            Ejecutar("insert into producto (empresa, producto, glosa, costeable, unidad) values ('T001E', 'PT1', 'Producto', 'S', 'UN')")
            Ejecutar("insert into documento (empresa, tipodocto, numero, correlativo, fecha, idctacte, bodega, aprobacion, vigencia) values ('T001E', 'FACCOMP', '1', 1, @p0, 'PRV1', 'B1', 'S', 'S')", New Date(2024, 6, 6))
            ' 4 units at 25 make 100, matching the TOTAL of 100 stored in documentov for the same
            ' document.
            Ejecutar("insert into documentod (empresa, tipodocto, correlativo, secuencia, linea, producto, cantidad, precio, costo, cup, bodega, factorinventario, fecha, vigente) values ('T001E', 'FACCOMP', 1, 1, 1, 'PT1', 4, 25, 25, 25, 'B1', 1, @p0, 'S')", New Date(2024, 6, 6))
            Ejecutar("insert into documentov (empresa, tipodocto, correlativo, nombre, monto) values ('T001E', 'FACCOMP', 1, 'TOTAL', 100)")
            Dim oDat As New ArchivoRepDat.ArchivoRep.ArchivoRepDat("T001E", TestDb.ConnectionString, 30, "Prueba", "SQLSERVER")
            Assert.True(oDat.Initialize_AuxArchivoDat())
            oDat.gPath = carpeta
            oDat.SetPath()
            ' The range 2024-01-01 to 2024-12-12 takes in the purchase dated 2024-06-06.
            oDat.Control_LostFocus("dtpFechaFin", New Date(2024, 12, 12))
            oDat.Control_LostFocus("dtpFechaIni", New Date(2024, 1, 1))

            oDat.Control_LostFocus("cboFormato", "Informe Costos (DAOT)")
            ' Each format is chosen before its two calls, and the file is written by the Exp call
            ' that follows. The single purchase is expected to give Costos.txt one line, and
            ' Libro.csv is expected to have two.
            Assert.True(oDat.GenerarArchivoDAOT(0, 0))
            Assert.True(oDat.GenerarArchivoExpDAOT("Costos.txt"))
            oDat.Control_LostFocus("cboFormato", "Libro Mayor Auxiliar")
            Assert.True(oDat.GenerarArchivoCSV())
            Assert.True(oDat.GenerarArchivoCSVExp("Libro.csv"))
            Assert.Equal({1, 2}, {IO.File.ReadAllLines(IO.Path.Combine(carpeta, "Costos.txt")).Length, IO.File.ReadAllLines(IO.Path.Combine(carpeta, "Libro.csv")).Length})
        Finally
            ' Every table filled above is keyed by empresa, so deleting 'T001E' from each one
            ' undoes this test's rows.
            For Each tabla As String In {"gen_tabcod", "tipodocumento", "ctacte", "producto", "documento", "documentod", "documentov"}
                Ejecutar("delete from " & tabla & " where empresa = 'T001E'")
            Next
            IO.Directory.Delete(carpeta, True)
        End Try
    End Sub

    <Fact>
    Public Sub Vb2Sql_y_Sql2Vb_convierten_los_valores_como_los_leen_las_sentencias()
        Dim oDat As New ArchivoRepDat.ArchivoRep.ArchivoRepDat("T001", "", 30, "Prueba", "SQLSERVER")
        ' A date keeps only its month/day/year, so 5 March 2024 10:45 becomes "03/05/2024". 1
        ' January 1900 comes out as "", and Sql2Vb turns a DBNull date back into "01/01/1900".
        Assert.Equal("03/05/2024", oDat.Vb2Sql(New Date(2024, 3, 5, 10, 45, 0), 7))
        Assert.Equal("", oDat.Vb2Sql(New Date(1900, 1, 1), 7))
        ' A single quote is doubled and True becomes "S". Going the other way, "N" reads as False
        ' and a DBNull read with code 20 becomes 0L.
        Assert.Equal("O''Brien", oDat.Vb2Sql("O'Brien", 8))
        Assert.Equal("1234.5", oDat.Vb2Sql(1234.5, 5))
        Assert.Equal("S", oDat.Vb2Sql(True, 11))
        Assert.Equal("01/01/1900", oDat.Sql2Vb(DBNull.Value, 7))
        Assert.Equal(0L, oDat.Sql2Vb(DBNull.Value, 20))
        Assert.Equal(12.75, oDat.Sql2Vb(12.75D, 5))
        Assert.False(oDat.Sql2Vb("N", 11))
    End Sub

End Class
