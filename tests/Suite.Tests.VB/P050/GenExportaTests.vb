Imports System.IO
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports flGenExporta
Imports Xunit

' The exporter's jobs as frmMain runs them (flGenSP, cATRepositorioDb, cExportaXml, cExportaAscii),
' on the specification and documents of GenExporta.sql in the database stand-in.
<Collection("GenExporta")>
Public Class GenExportaTests
    ''' <summary>
    ''' A fresh folder per instance, named with a 32-digit hex Guid, so one test's config, structure
    ''' and output files never meet another's.
    ''' </summary>
    Private ReadOnly sDir As String = Path.Combine(Path.GetTempPath(), "GenExporta_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly oConfig As New ElvavelConfig.Settings()

    Public Sub New()
        Directory.CreateDirectory(sDir)
        ' The config file gives the exporter classes the test database under the appSettings key
        ' ConnectionString.
        oConfig.FilePath = Path.Combine(sDir, "TestGenExporta.exe.config")
        File.WriteAllText(oConfig.FilePath, "<configuration><appSettings><add key=""ConnectionString"" value=""" & TestDb.ConnectionString & """/></appSettings></configuration>")
        ' estructura.xml sits in sDir, the folder later handed to cExportaXml.Init.
        File.WriteAllText(Path.Combine(sDir, "estructura.xml"), "<iva/>")
        ' Loads GenExporta.sql from the test output folder and runs it as one batch on each
        ' construction. xUnit builds an instance per test, and the shared Collection keeps these
        ' tests from running at the same time.
        Dim sSql As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "P050", "GenExporta.sql"))
        Using oCnn As New SqlConnection(TestDb.ConnectionString)
            oCnn.Open()
            Call New SqlCommand(sSql, oCnn).ExecuteNonQuery()
        End Using
    End Sub

    ' Generar, Aplicar and the procedure run of Exportar for March 2026.
    Private Function Exportar(ByVal bAscii As Boolean, Optional ByVal sRUC As String = "") As flGenSP
        ' Runs the exporter's steps in the order it needs: Init, then a first SetConfig with no
        ' period, then Prepare and GetStrStoreProcedure to build the procedure text and
        ' ExecuteCreaSP to create it. After that come a second SetConfig with the output mode,
        ' folder and period, then Validar, then ExecuteSP for each area.
        Dim oGen As New flGenSP
        oGen.Init("")
        oGen.SetConfig(oConfig, "01", "", "", False, "", False, 0, 0)
        ' Passing Status as the message puts the exporter's own status text into the failure
        ' report.
        Assert.True(oGen.Prepare("", "", ""), oGen.Status)
        oGen.GetStrStoreProcedure("", "", "", "")
        Assert.True(oGen.ExecuteCreaSP(), oGen.Status)
        ' The seventh argument is True only when a RUC is given. With it on, Validar accepts only
        ' an eleven-digit RUC, as the last test shows, so the ASCII test passes 20123456789.
        oGen.SetConfig(oConfig, "01", "", "", bAscii, sDir, sRUC.Length > 0, 2026, 3)
        oGen.RUC = sRUC
        Assert.True(oGen.Validar(), oGen.Status)
        For Each sArea As String In New String() {"COMPRAS", "VENTAS"}
            ' VB date literals are always month first, so these are 1 and 31 March 2026 whatever
            ' the thread's culture.
            Assert.True(oGen.ExecuteSP(sArea, #3/1/2026#, #3/31/2026#, "01"), oGen.Status)
        Next
        Return oGen
    End Function

    <Fact>
    Public Sub Exportar_Xml_GivesTheAnnexOfThePeriod()
        Dim oGen As flGenSP = Exportar(False)
        Dim oArea As New Area()
        Dim lRegs As Long
        oArea.SetContext(oGen)
        ' GetNumRegs fills lRegs through its argument; VENTAS of company 01 is expected to hold
        ' two records.
        oArea.Load("VENTAS", "01")
        oArea.GetNumRegs(lRegs)
        Assert.Equal("FACTURA", oArea.CodTipoDocto)
        Assert.Equal(2L, lRegs)

        Dim oXml As New cExportaXml
        oXml.SetConfig(oConfig, "01", "", "")
        ' SetConfig is called before and after Init. The second call adds year 2026 and month 3,
        ' which the output shows as <anio>2026</anio><mes>03</mes>.
        oXml.Init(sDir, "", Path.Combine(sDir, "Salida.xml"), "", True, "|")
        oXml.SetConfig(oConfig, "01", "", "", 2026, 3)
        Assert.True(oXml.GenerarXml(), oXml.Status)
        Dim sXml As String = File.ReadAllText(Path.Combine(sDir, "Salida.xml"))
        Assert.Contains("<numeroRuc>99999999-9</numeroRuc>", sXml)
        Assert.Contains("<anio>2026</anio><mes>03</mes>", sXml)
        ' Matches takes a regular expression, so the decimal points are escaped.
        Assert.Matches("<detalleCompras><idProv>22222222-2</idProv><tipoComprobante>01</tipoComprobante><fechaRegistro>10/03/2026</fechaRegistro><secuencial>1001</secuencial><baseImponible>1000\.00</baseImponible><montoIva>190\.00</montoIva><valorRetServicios>0\.00</valorRetServicios><air></air><MontoTituloGratuito>0\.00</MontoTituloGratuito></detalleCompras></compras>", sXml)
        ' Two sales documents for one client come out as one line with numeroComprobantes 2. The
        ' amounts may carry any number of trailing zeros, so 800, 800.0 and 800.00 all match.
        Assert.Matches("<idCliente>11111111-1</idCliente><tipoComprobante>18</tipoComprobante><numeroComprobantes>2</numeroComprobantes><baseImponible>800(\.0+)?</baseImponible><montoIva>152(\.0+)?</montoIva>", sXml)
        ' Import 1 lists its two retentions, 303 and 304, inside air; import 2 has none and writes
        ' an empty air element.
        Assert.Contains("<importaciones><detalleImportaciones><idImportacion>1</idImportacion><Empresa>01</Empresa><idProv>33333333-3</idProv><valorCIF>2500.50</valorCIF><montoIce>12.00</montoIce><air>" &
                        "<detalleAir><idImportacion>1</idImportacion><codRetAir>303</codRetAir><valRetAir>25.00</valRetAir></detalleAir><detalleAir><idImportacion>1</idImportacion><codRetAir>304</codRetAir><valRetAir>5.50</valRetAir></detalleAir></air></detalleImportaciones>" &
                        "<detalleImportaciones><idImportacion>2</idImportacion><Empresa>01</Empresa><idProv>33333333-3</idProv><valorCIF>700.00</valorCIF><montoIce>0.00</montoIce><air></air></detalleImportaciones></importaciones>", sXml)
    End Sub

    ' Company 02 holds a specification and an import too; 01's name has an ampersand, and its sales go
    ' out row by row (no grouping fields). The count of an area's records is 01's alone.
    <Fact>
    Public Sub Exportar_Xml_KeepsToTheCompanyAndEscapesItsData()
        TestDb.Ejecutar("INSERT INTO raltaren.ATCodigos SELECT Linea + 100, '02', Area, Tag, Tabla, DatoSql, Campo_Destino, Tabla_Destino, Habilitado, Obligatorio FROM raltaren.ATCodigos")
        ' Import 3 belongs to 02, so its provider must not reach 01's file, and 01's IMPORTACIONES
        ' count stays at 2.
        TestDb.Ejecutar("INSERT INTO raltaren.ATImportacion VALUES (3, '02', '44444444-4', 900, 0)")
        ' With ATVentas ungrouped, the two sales that the previous test merged into one line with
        ' numeroComprobantes 2 must appear as two detalleVentas.
        TestDb.Ejecutar("UPDATE raltaren.ATTiposDestino SET OrdenAgrupa = 0, OperAgrupa = 'N' WHERE Tabla = 'ATVentas'")
        ' The ampersand must come out escaped as &amp; inside razonSocial.
        TestDb.Ejecutar("UPDATE raltaren.Gen_TabCod SET Texto = 'Perez & Cia' WHERE Empresa = '01' AND Codigo = 'RAZON'")
        Try
            Dim oArea As New Area()
            Dim lRegs As Long
            oArea.SetContext(Exportar(False))
            oArea.Load("IMPORTACIONES", "01")
            oArea.GetNumRegs(lRegs)
            Assert.Equal(2L, lRegs)
            Dim oXml As New cExportaXml
            oXml.SetConfig(oConfig, "01", "", "")
            oXml.Init(sDir, "", Path.Combine(sDir, "Salida.xml"), "", True, "|")
            oXml.SetConfig(oConfig, "01", "", "")
            Assert.True(oXml.GenerarXml(), oXml.Status)
            Dim sXml As String = File.ReadAllText(Path.Combine(sDir, "Salida.xml"))
            Assert.Contains("<razonSocial>Perez &amp; Cia</razonSocial>", sXml)
            Assert.Equal(1, Regex.Matches(sXml, "<detalleCompras>").Count)
            Assert.Equal(2, Regex.Matches(sXml, "<detalleVentas><idCliente>11111111-1</idCliente>").Count)
            Assert.DoesNotContain("44444444-4", sXml)
        Finally
            ' Runs even when an assertion fails, so the name with the ampersand does not reach a
            ' later test.
            TestDb.Ejecutar("UPDATE raltaren.Gen_TabCod SET Texto = 'Empresa de Prueba S.A.' WHERE Empresa = '01' AND Codigo = 'RAZON'")
        End Try
    End Sub

    ' VENTAS fills ATExportacion too: the rows of both its tables go to its one file. A purchase's
    ' type and number is a field with an Eval expression.
    <Fact>
    Public Sub Exportar_Ascii_WritesOneFilePerArea()
        ' The new ATCompras field documento is built by an Eval expression joining
        ' tipoComprobante, a dash and secuencial. With 01 and 1001, it gives the 01-1001 at the
        ' end of the compras line.
        TestDb.Ejecutar("INSERT INTO raltaren.ATTiposDestino VALUES ('ATCompras', 'documento', 'String', 'varchar(30)', 30, 'tipoComprobante+''-''+secuencial', 0, 9, 0, 'N')")
        ' Maps three ATExportacion fields: idExportacion from @@Correlativo for every area, and,
        ' for VENTAS, idCliente and valorFOB from the client's Rut and the document total.
        TestDb.Ejecutar("INSERT INTO raltaren.ATCodigos VALUES (19, '01', '*', '', '', '@@Correlativo', 'idExportacion', 'ATExportacion', 1, 'S'), " &
                        "(20, '01', 'VENTAS', 'RUC', 'Documento', 'cc.Rut', 'idCliente', 'ATExportacion', 1, 'S'), (21, '01', 'VENTAS', 'TOTAL', 'Documento', 'd.Total', 'valorFOB', 'ATExportacion', 1, 'S')")
        ' Declares the three ATExportacion columns with their types and lengths.
        TestDb.Ejecutar("INSERT INTO raltaren.ATTiposDestino VALUES ('ATExportacion', 'idExportacion', 'Integer', 'int', 0, '', 1, -1, 0, 'N'), " &
                        "('ATExportacion', 'idCliente', 'String', 'varchar(20)', 20, '', 0, 1, 0, 'N'), ('ATExportacion', 'valorFOB', 'Decimal', 'decimal(18,2)', 18, '', 0, 2, 0, 'N')")
        Try
            ' An eleven-digit RUC turns on the RUC flag in Exportar's second SetConfig, and
            ' Validar accepts it.
            Dim oGen As flGenSP = Exportar(True, "20123456789")
            Dim oAscii As New cExportaAscii
            oAscii.SetConfig(oConfig, "01", "", "", "txt", sDir, True)
            ' The expected file names are a letter, then the RUC, then the period suffix, as in
            ' C20123456789202603.txt for March 2026.
            oAscii.IdEmpresa = oGen.RUC
            oAscii.Sufijo = oGen.GetStringPeriodo()
            Assert.True(oAscii.ExportarAreas(), oAscii.Status)
            ' The fields follow the XML order: idProv, tipoComprobante, fechaRegistro, secuencial,
            ' baseImponible, montoIva, two zero amounts, then the Eval field 01-1001, each
            ' followed by a pipe.
            Assert.Equal({"22222222-2|01|10/03/2026|1001|1000.00|190.00|0.00|0.00|01-1001|"}, File.ReadAllLines(sDir & "\C20123456789202603.txt"))
            Dim sVentas() As String = File.ReadAllLines(sDir & "\V20123456789202603.txt")
            ' The VENTAS file has four lines because rows of ATVentas and of ATExportacion both go
            ' into it. The expected lines include one of each, the ATExportacion one holding
            ' idCliente and valorFOB.
            Assert.Equal(4, sVentas.Length)
            Assert.Contains("11111111-1|18|1|500.00|95.00|", sVentas)
            Assert.Contains("11111111-1|595.00|", sVentas)
        Finally
            ' Empties ATExportacion even when an assertion fails.
            TestDb.Ejecutar("DELETE FROM raltaren.ATExportacion")
        End Try
    End Sub

    ' Respaldar writes a table to its file; Reconfigurar loads it back for the signed-in company.
    <Fact>
    Public Sub RespaldarYReconfigurar_LoadTheSpecificationForTheCompany()
        Dim oGen As New flGenSP
        Dim sFile As String = Path.Combine(sDir, "ATCodigos.xml")
        oGen.SetConfig(oConfig, "01", "", "", False, "", False, 0, 0)
        ' Writes company 01's ATCodigos rows to the file, then loads that file back as company 02.
        Assert.True(oGen.GrabarTabla("ATCodigos", sFile, "01"), oGen.Status)
        Assert.True(oGen.CargarTabla("ATCodigos", sFile, "02"), oGen.Status)
        ' Lists Linea, Empresa and DatoSql. After the load the list has 18 rows: the last belongs
        ' to company 02 with DatoSql d.Iva, and the fourth holds the area condition
        ' @Area='COMPRAS'.
        Dim oRows As DataRowCollection = oGen.GetPrepositorioDb.GetDCDataMap("", , , , , "Linea, Empresa, DatoSql", True).Tables(0).Rows
        Assert.Equal(18, oRows.Count)
        Assert.Equal("02", oRows(17)("Empresa"))
        Assert.Equal("d.Iva", oRows(17)("DatoSql"))
        Assert.Equal("@Area='COMPRAS'", oRows(3)("DatoSql"))
    End Sub

    ' Reconfigurar from a file whose rows carry a field the table lacks: no row can be written, and the
    ' table keeps the rows it had.
    <Fact>
    Public Sub Reconfigurar_KeepsTheTableWhenARowCannotBeWritten()
        Dim oGen As New flGenSP
        Dim sFile As String = Path.Combine(sDir, "ATCodigos.xml")
        ' The first row is well-formed; the second adds a Nota field that ATCodigos lacks.
        File.WriteAllText(sFile, "<NewDataSet><Table><Linea>1</Linea><Empresa>01</Empresa><Area>*</Area></Table>" &
                          "<Table><Linea>2</Linea><Empresa>01</Empresa><Area>*</Area><Nota>x</Nota></Table></NewDataSet>")
        oGen.SetConfig(oConfig, "01", "", "", False, "", False, 0, 0)
        ' CargarTabla reports False, and the table still counts 18 rows.
        Assert.False(oGen.CargarTabla("ATCodigos", sFile, "01"))
        Assert.Equal(18, CInt(TestDb.Ejecutar("SELECT COUNT(*) FROM raltaren.ATCodigos")))
    End Sub

    ' Editar Especificación: Grabar a new row (next Linea), Grabar it changed, Eliminar it.
    <Fact>
    Public Sub SaveATDataMap_InsertsUpdatesAndDeletesARow()
        Dim oRep As New cATRepositorioDb
        Dim sSelect As String = "Linea, Tag, DatoSql, Habilitado"
        oRep.SetConfig(oConfig, "01")
        Assert.True(oRep.SaveATDataMap(-1, "01", "COMPRAS", "TOTAL", "documento", "d.Total", "S", "total", "ATCompras", 1), oRep.Status)
        ' The DatoSql holds quotes and a comma, and it must come back unchanged.
        Assert.True(oRep.SaveATDataMap(19, "01", "COMPRAS", "TOTAL", "documento", "COALESCE(d.Numero, 'S/N')", "S", "total", "ATCompras", 0), oRep.Status)
        ' Index 18 is the nineteenth row listed, the one just saved. The values are compared as
        ' strings, so Habilitado 0 reads "0".
        Dim oRow As DataRow = oRep.GetDCDataMap("", , , , , sSelect, True).Tables(0).Rows(18)
        Assert.Equal({"19", "TOTAL", "COALESCE(d.Numero, 'S/N')", "0"}, Array.ConvertAll(oRow.ItemArray, Function(o) CStr(o)))
        Assert.True(oRep.DeleteATDataMap(19), oRep.Status)
        Assert.Equal(18, oRep.GetDCDataMap("", , , , , sSelect, True).Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub GetStrStoreProcedure_LoopsTheDocumentsAndInsertsEachField()
        Dim oGen As New flGenSP
        oGen.Init("")
        oGen.SetConfig(oConfig, "01", "", "", False, "", False, 0, 0)
        ' Preparing only COMPRAS keeps the VENTAS table out of the generated procedure, as the
        ' last assertion checks.
        oGen.Prepare("COMPRAS", "", "")
        ' Collapsing every run of whitespace to one space lets the assertions ignore line breaks
        ' and indentation; that is also why a fragment can end in a single space.
        Dim sSp As String = Regex.Replace(oGen.GetStrStoreProcedure("", "", "", ""), "\s+", " ")
        Assert.Contains("CREATE PROCEDURE raltaren.ATExportaDatos @Area varchar(25) = Null", sSp)
        Assert.Contains("IF @Area='COMPRAS' BEGIN Delete from raltaren.ATCompras END", sSp)
        ' A cursor walks the documents of the company and type, and each fetched column becomes a
        ' @Cur variable that the field queries below use.
        Assert.Contains("DECLARE CurDatos CURSOR READ_ONLY FOR Select d.Empresa,d.CtaCte,d.TipoDocto,d.Correlativo,d.RefCorrelativo,d.Vigencia From raltaren.Documento d Where d.Empresa=@pEmpresa And d.TipoDocto=@CurTipoDocumento", sSp)
        Assert.Contains("FETCH NEXT FROM CurDatos INTO @CurEmpresa,@CurCtaCte,@CurTipoDocto,@CurCorrelativo,@CurRefCorrelativo,@CurVigencia", sSp)
        ' The next id comes from the largest idCompras, or 0 when the table is empty.
        Assert.Contains("Select @idCompras=coalesce(max(idCompras), 0) From raltaren.ATCompras", sSp)
        Assert.Contains("Select @idProv=cc.Rut From raltaren.CtaCte cc Where cc.Empresa=@CurEmpresa And cc.CtaCte=@CurCtaCte", sSp)
        Assert.Contains("Select @tipoComprobante=t.Clase From raltaren.TipoDocumento t Where t.Empresa=@CurEmpresa And t.TipoDocto=@CurTipoDocto", sSp)
        Assert.Contains("Select @MontoTituloGratuito=0 ", sSp)
        ' The insert takes each field from its own variable, with Empresa taken from the cursor's
        ' @CurEmpresa.
        Assert.Contains("Insert Into raltaren.ATCompras(idCompras,baseImponible,fechaRegistro,idProv,montoIva,MontoTituloGratuito,secuencial,tipoComprobante,valorRetServicios,Empresa) VALUES (@idCompras,@baseImponible,@fechaRegistro,@idProv,@montoIva,@MontoTituloGratuito,@secuencial,@tipoComprobante,@valorRetServicios,@CurEmpresa)", sSp)
        Assert.DoesNotContain("ATVentas", sSp)
    End Sub

    <Fact>
    Public Sub Validar_RefusesARucOtherThanElevenDigitsInPdbMode()
        Dim oGen As New flGenSP
        ' The seventh argument turns on the RUC check, here with ASCII output to sDir for March
        ' 2026.
        oGen.SetConfig(oConfig, "01", "", "", True, sDir, True, 2026, 3)
        ' An empty RUC, a letter in the eleventh place, and only ten digits are each refused; the
        ' RUC is the failure message, so a failing case names itself.
        For Each sRUC As String In New String() {"", "2012345678A", "2012345678"}
            oGen.RUC = sRUC
            Assert.False(oGen.Validar(), sRUC)
        Next
        ' Eleven digits pass.
        oGen.RUC = "20123456789"
        Assert.True(oGen.Validar())
    End Sub
End Class
