Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' The jobs of FrmInyecta as it calls InyectaDocumento_Core: "Plantilla" (systems, the user's document types, the
''' chosen document written as a CSV template) and "Inyectar" of an XML file (validate, build, stage).
''' </summary>
Public Class InyectaDocumentosTests
    Implements IDisposable

    ''' <summary>
    ''' One connection per test instance: xUnit builds a new instance for each test, so the
    ''' constructor opens it and Dispose closes it around every test.
    ''' </summary>
    Private ReadOnly oCnn As New SqlConnection(TestDb.ConnectionString)
    ''' <summary>
    ''' Read when the instance is built, before the constructor changes the culture, so Dispose can
    ''' put the earlier culture back.
    ''' </summary>
    Private ReadOnly oCulturaPrevia As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' The program runs in the culture it was written for (the README's start line): dates day first.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-CL")
        oCnn.Open()
        ' Cleaning before as well as after means rows left by an interrupted run do not clash with
        ' this test's inserts.
        Limpiar()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Limpiar()
        oCnn.Close()
        Threading.Thread.CurrentThread.CurrentCulture = oCulturaPrevia
    End Sub

    Private Sub Ejecutar(ByVal sSql As String)
        Using oCmd As New SqlCommand(sSql, oCnn)
            ' Every statement gets @e bound to company 01, which is why the SQL in this class
            ' writes @e instead of the literal.
            oCmd.Parameters.AddWithValue("@e", "01")
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub Limpiar()
        For Each sTabla As String In {"documento", "documentod", "documentov", "gen_documento", "gen_documentod", "gen_documentop", "gen_documentov"}
            ' Only FACTURA documents 48001 and 48002 of company 01 are removed, from the document
            ' tables and the staging tables alike, leaving other data alone.
            Ejecutar("delete from " & sTabla & " where empresa = @e and tipodocto = 'FACTURA' and correlativo in (48001, 48002)")
        Next
        Ejecutar("delete from TipoDocumentoSeg where empresa = @e and usr = 'P048'")
    End Sub

    Private Shared Function Columna(ByVal dt As DataTable) As String()
        ' Returns the first column of each row as text, for checking the lists that getSistemas
        ' and getTiposDocumento return.
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub Plantilla_escribe_el_documento_elegido_como_un_CSV_que_se_puede_inyectar()
        ' Granting user P048 RW on FACTURA is what lets getTiposDocumento return that type for
        ' this user.
        Ejecutar("insert into TipoDocumentoSeg (Empresa, TipoDocto, Usr, Permisos) values (@e, 'FACTURA', 'P048', 'RW')")
        Ejecutar("insert into documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, Vigencia) values (@e, 'FACTURA', '48001', 48001, '2026-12-15', 'S')")
        Ejecutar("insert into documentod (Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Fecha) values (@e, 'FACTURA', 48001, 1, 1, 'P001', 3, '2026-12-15')")
        ' One header, one detail and one value row, and no payment row, so the template holds E, D
        ' and V records only.
        Ejecutar("insert into documentov (Empresa, TipoDocto, Correlativo, Nombre, Monto) values (@e, 'FACTURA', 48001, 'TOTAL', 300)")
        Dim oCore As New welreLix.InyectaDocumento_Core("01", TestDb.ConnectionString, 30, "P048")
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "p048_plantilla.csv")

        Assert.Contains("VENTAS", Columna(oCore.getSistemas()))
        Assert.Contains("FACTURA", Columna(oCore.getTiposDocumento("VENTAS")))
        Assert.Equal(1, CInt(oCore.GetDocumento("FACTURA", "48001")))
        Assert.Equal(1, CInt(oCore.DocumentoToCSV(sArchivo, ";")))

        Dim aLineas As String() = File.ReadAllLines(sArchivo)
        ' Four lines come before the records; the lines after them must be E, D and V, in that
        ' order.
        Assert.Equal({"E", "D", "V"}, aLineas.Skip(4).Select(Function(l) l.Split(";"c)(0)).ToArray())
        ' The V record's eighth field carries the Monto of 300 inserted above.
        Assert.Equal("300", aLineas(6).Split(";"c)(7))
        ' The written template passes the same validation as an uploaded CSV.
        Assert.Equal(1, oCore.ValidaDocumentos(sArchivo, ";"))
    End Sub

    <Fact>
    Public Sub Plantilla_deja_en_su_columna_una_glosa_con_el_separador()
        ' The glosa contains ;, the same separator the template is written with.
        Ejecutar("insert into documento (Empresa, TipoDocto, Numero, Correlativo, Fecha, Vigencia, Glosa) values (@e, 'FACTURA', '48001', 48001, '2026-12-15', 'S', 'caja; 2 unidades')")
        Dim oCore As New welreLix.InyectaDocumento_Core("01", TestDb.ConnectionString, 30, "P048")
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "p048_glosa.csv")

        Assert.Equal(1, CInt(oCore.GetDocumento("FACTURA", "48001")))
        Assert.Equal(1, CInt(oCore.DocumentoToCSV(sArchivo, ";")))

        Using oLector As New FileIO.TextFieldParser(sArchivo)
            oLector.SetDelimiters(";")
            ' With quoted fields honoured, the header has as many fields as the names line only if
            ' the glosa was written quoted and kept whole.
            oLector.HasFieldsEnclosedInQuotes = True
            Dim aNombres As String() = oLector.ReadFields()
            ' Skips the three lines between the names line and the E record, matching the four
            ' lines skipped in the previous test.
            For i As Integer = 1 To 3 : oLector.ReadFields() : Next
            Dim aEncabezado As String() = oLector.ReadFields()
            Assert.Equal(aNombres.Length, aEncabezado.Length)
            Assert.Equal("caja; 2 unidades", aEncabezado(Array.IndexOf(aNombres, "glosa")))
        End Using
    End Sub

    ' A DOCUMENTO_LIST with one document: each element that InyectaDocumento_Core reads (its E, D, P and V names).
    Private Shared Function ArchivoXml(ByVal oCore As welreLix.InyectaDocumento_Core) As String
        ' Collects each private String field of InyectaDocumento_Core whose name starts with E, D,
        ' P or V followed by a capital letter. The field's value becomes an element name, placed
        ' in the node for that first letter.
        Dim oNodos As New Dictionary(Of Char, Text.StringBuilder)
        For Each c As Char In "EDPV"
            oNodos(c) = New Text.StringBuilder()
        Next
        For Each oCampo As FieldInfo In GetType(welreLix.InyectaDocumento_Core).GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
            ' A name shorter than two characters, a field that is not a String, or a second letter
            ' in lower case is skipped.
            If oCampo.FieldType IsNot GetType(String) OrElse oCampo.Name.Length < 2 OrElse Not "EDPV".Contains(oCampo.Name(0)) OrElse Not Char.IsUpper(oCampo.Name(1)) Then Continue For
            Dim sNombre As String = CStr(oCampo.GetValue(oCore))
            Dim sValor As String = "0"
            Select Case sNombre
                ' The keys must agree across nodes: Empresa 01, type FACTURA, correlativo and
                ' numero 48002. Dates are day first, to match the es-CL culture set in the
                ' constructor, and every other element gets 0.
                Case "Empresa" : sValor = "01"
                Case "TipoDocto" : sValor = "FACTURA"
                Case "Correlativo", "Numero" : sValor = "48002"
                Case Else : If sNombre.StartsWith("Fecha", StringComparison.OrdinalIgnoreCase) Then sValor = "15/12/2026"
            End Select
            oNodos(oCampo.Name(0)).Append("<" & sNombre & ">" & sValor & "</" & sNombre & ">")
        Next
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "p048.xml")
        ' The nodes go into one DOCUMENTO in the order ENCABEZADO, DETALLE, PAGOS, VALORES.
        File.WriteAllText(sArchivo, "<DOCUMENTO_LIST><DOCUMENTO><ENCABEZADO>" & oNodos("E"c).ToString() & "</ENCABEZADO><DETALLE>" & oNodos("D"c).ToString() &
                          "</DETALLE><PAGOS>" & oNodos("P"c).ToString() & "</PAGOS><VALORES>" & oNodos("V"c).ToString() & "</VALORES></DOCUMENTO></DOCUMENTO_LIST>")
        Return sArchivo
    End Function

    <Fact>
    Public Sub Inyectar_un_XML_deja_el_documento_en_las_tablas_de_paso()
        Dim oCore As New welreLix.InyectaDocumento_Core("01", TestDb.ConnectionString, 30, "P048")
        Dim sArchivo As String = ArchivoXml(oCore)

        ' Same order as for a CSV: validate, build, then stage, using the XML variants of the
        ' first two.
        Assert.Equal(1, oCore.ValidaDocumentosxml(sArchivo, ";"))
        Assert.Equal(1, oCore.ArmaDocumentosxml(sArchivo, ";"))
        Assert.Equal(1, oCore.GrabaDocumentos())

        Assert.Contains("Correlativo: 48002, inyectado correctamente", oCore.MensajeProceso)
        ' Each staging table must end with exactly one row for 48002; Limpiar removes those rows
        ' before the next test.
        For Each sTabla As String In {"gen_documento", "gen_documentod", "gen_documentop", "gen_documentov"}
            Using oCmd As New SqlCommand("select count(*) from " & sTabla & " where empresa = '01' and tipodocto = 'FACTURA' and correlativo = 48002", oCnn)
                Assert.Equal(1, CInt(oCmd.ExecuteScalar()))
            End Using
        Next
    End Sub

End Class
