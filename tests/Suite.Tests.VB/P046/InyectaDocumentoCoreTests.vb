Imports System.Data.SqlClient
Imports System.IO
Imports Xunit

Public Class InyectaDocumentoCoreTests

    ' Un registro E, D, P o V del CSV con iLargo columnas; cada campo vale "0", salvo las fechas de
    ' los enums de Advertencias. ValidaDocumentos pide al menos 119, 185, 28 y 15 columnas, y
    ' ArmaDocumentos lee hasta la columna 153 del encabezado y la 185 del detalle.
    Private Shared Function Registro(sTipo As String, iLargo As Integer, sEmpresa As String, sTipoDocto As String, sCorrelativo As String, Optional tipoEnum As Type = Nothing) As String
        ' The upper bound iLargo - 1 gives exactly iLargo fields, indexes 0 to iLargo - 1; with
        ' iLargo 154 the last index is 153, the last header column ArmaDocumentos reads.
        Dim campos(iLargo - 1) As String
        For i As Integer = 0 To iLargo - 1
            campos(i) = "0"
        Next
        ' Only callers that pass an enum get dates; records built without one keep "0" in every
        ' field except the four keys.
        If tipoEnum IsNot Nothing Then
            For Each sNombre As String In [Enum].GetNames(tipoEnum)
                Dim n As Integer = CInt([Enum].Parse(tipoEnum, sNombre))
                ' Each enum member whose name starts with Fecha, in any case, uses its numeric
                ' value as a column index for a day-first date. An index at or past iLargo is
                ' skipped, so a member beyond a short record cannot overflow the array.
                If sNombre.StartsWith("Fecha", StringComparison.OrdinalIgnoreCase) AndAlso n < iLargo Then campos(n) = "01/12/2026"
            Next
        End If
        ' The four keys are written after the date loop, so they win even if an enum member's
        ' value falls on index 0 to 3.
        campos(0) = sTipo : campos(1) = sEmpresa : campos(2) = sTipoDocto : campos(3) = sCorrelativo
        ' The fields are joined with ";", the separator every test hands to ValidaDocumentos and
        ' ArmaDocumentos.
        Return String.Join(";", campos)
    End Function

    ''' <summary>
    ''' Builds a four-line file in the order E, D, P, V, all keyed 01, FACTURA, 46. Each case then
    ''' swaps or appends one record, so each case breaks exactly one rule.
    ''' </summary>
    Private Shared Function ArchivoCsv(caso As String) As String
        Dim sE As String = Registro("E", 154, "01", "FACTURA", "46", GetType(welreLix.Advertencias.EncE))
        Dim sD As String = Registro("D", 186, "01", "FACTURA", "46", GetType(welreLix.Advertencias.EncD))
        Dim sP As String = Registro("P", 28, "01", "FACTURA", "46", GetType(welreLix.Advertencias.EncP))
        Dim sV As String = Registro("V", 15, "01", "FACTURA", "46", GetType(welreLix.Advertencias.EncV))
        Select Case caso
            ' Each corto case is one column under the minimum for its record type: 118 against 119
            ' for E. The expected message reports the count found.
            Case "encabezado corto" : sE = Registro("E", 118, "01", "FACTURA", "46")
            Case "detalle corto" : sD = Registro("D", 184, "01", "FACTURA", "46")
            Case "pago corto" : sP = Registro("P", 27, "01", "FACTURA", "46")
            Case "valores corto" : sV = Registro("V", 14, "01", "FACTURA", "46")
            ' Appending a short V after the good one makes a five-line file, which is why the
            ' expected message names Linea : 5.
            Case "segundo valores corto" : sV &= vbCrLf & Registro("V", 14, "01", "FACTURA", "46")
            ' The key cases use 119 columns, the E minimum, and no enum dates, so the column check
            ' passes and validation reaches the key rule under test.
            Case "sin empresa" : sE = Registro("E", 119, "", "FACTURA", "46")
            Case "otra empresa" : sE = Registro("E", 119, "99", "FACTURA", "46")
            Case "tipo inexistente" : sE = Registro("E", 119, "01", "NOEXISTE", "46")
            Case "detalle de otro correlativo" : sD = Registro("D", 185, "01", "FACTURA", "47")
            Case "pago de otro tipo" : sP = Registro("P", 28, "01", "OC", "46")
            Case "valores sin correlativo" : sV = Registro("V", 15, "01", "FACTURA", "0")
            ' Appends a full copy of all four records after the last V, so the file has eight
            ' lines and the same document twice.
            Case "documento repetido" : sV &= vbCrLf & String.Join(vbCrLf, {sE, sD, sP, sV})
            ' Returns a temp path without writing any file there, for the case that expects code
            ' 2.
            Case "archivo inexistente" : Return Path.Combine(Path.GetTempPath(), "p046_no_existe.csv")
        End Select
        ' Every call writes the same temp file, replacing whatever an earlier case left there.
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "p046.csv")
        File.WriteAllLines(sArchivo, {sE, sD, sP, sV})
        Return sArchivo
    End Function

    ''' <summary>
    ''' Code 1 means the file passed, 0 that a rule failed, and 2 is expected for the missing file.
    ''' The empty expected message of that last case matches any text, since Contains finds an empty
    ''' string in every string.
    ''' </summary>
    <Theory>
    <InlineData("valido", 1, "Análisis del Documento: FACTURA, Correlativo:46")>
    <InlineData("encabezado corto", 0, "Tipo de registro : E tiene 118 de 118 Columnas")>
    <InlineData("detalle corto", 0, "Tipo de registro : D tiene 184 de 184 Columnas")>
    <InlineData("pago corto", 0, "Tipo de registro : P tiene 27 de 27 Columnas")>
    <InlineData("valores corto", 0, "Tipo de registro : V tiene 14 de 14 Columnas")>
    <InlineData("segundo valores corto", 0, "Linea : 5  Tipo de registro : V tiene 14 de 14 Columnas")>
    <InlineData("sin empresa", 0, "Debe ingresar código de empresa")>
    <InlineData("otra empresa", 0, "Código de empresa: 99 no corresponde a la empresa")>
    <InlineData("tipo inexistente", 0, "Tipo de documento: NOEXISTE, no existe")>
    <InlineData("detalle de otro correlativo", 0, "Correlativo: 47 no coincide con el correlativo del encabezado")>
    <InlineData("pago de otro tipo", 0, "Tipo de documento: OC no coincide con el tipo de documento del encabezado")>
    <InlineData("valores sin correlativo", 0, "Debe ingresar correlativo del documento")>
    <InlineData("archivo inexistente", 2, "")>
    Public Sub ValidaDocumentos_revisa_cada_regla_del_CSV(caso As String, iEsperado As Integer, sMensaje As String)
        ' Company 01 is what the CSV's Empresa field must equal; the otra empresa case writes 99
        ' and expects the mismatch message.
        Dim oCore As New welreLix.InyectaDocumento_Core("01", TestDb.ConnectionString, 30, "ANA")
        Assert.Equal(iEsperado, oCore.ValidaDocumentos(ArchivoCsv(caso), ";"))
        Assert.Contains(sMensaje, oCore.MensajeProceso)
    End Sub

    ''' <summary>
    ''' Builds one DOCUMENTO with ENCABEZADO, DETALLE, PAGOS and VALORES nodes. Each node carries
    ''' TipoDocto and Correlativo through sClaves, and only the header carries Empresa. Each case
    ''' alters one node or replaces the whole text.
    ''' </summary>
    Private Shared Function ArchivoXml(caso As String) As String
        Dim sClaves = Function(sTipo As String, sCorr As String) "<TipoDocto>" & sTipo & "</TipoDocto><Correlativo>" & sCorr & "</Correlativo>"
        Dim sEnc As String = "<ENCABEZADO><Empresa>01</Empresa>" & sClaves("FACTURA", "46") & "</ENCABEZADO>"
        Dim sDet As String = "<DETALLE>" & sClaves("FACTURA", "46") & "</DETALLE>"
        Dim sPag As String = "<PAGOS>" & sClaves("FACTURA", "46") & "</PAGOS>"
        Dim sVal As String = "<VALORES>" & sClaves("FACTURA", "46") & "</VALORES>"
        ' Nothing means no case replaced the whole document, so the default assembly below runs;
        ' sin documentos and mal formado set the text themselves.
        Dim sXml As String = Nothing
        Select Case caso
            Case "sin documentos" : sXml = "<DOCUMENTO_LIST></DOCUMENTO_LIST>"
            ' An empty header string drops the ENCABEZADO element entirely, leaving DETALLE as the
            ' first node.
            Case "sin encabezado" : sEnc = ""
            ' Matching the angle bracket after 01 as well keeps the replacement inside the Empresa
            ' element's text.
            Case "otra empresa" : sEnc = sEnc.Replace("<Empresa>01<", "<Empresa>99<")
            ' The replace touches only sEnc, so DETALLE, PAGOS and VALORES still say FACTURA and
            ' only the header type is unknown.
            Case "tipo inexistente" : sEnc = sEnc.Replace("FACTURA", "NOEXISTE")
            Case "detalle de otro correlativo" : sDet = "<DETALLE>" & sClaves("FACTURA", "47") & "</DETALLE>"
            Case "pago de otro tipo" : sPag = "<PAGOS>" & sClaves("OC", "46") & "</PAGOS>"
            Case "valores sin correlativo" : sVal = "<VALORES><TipoDocto>FACTURA</TipoDocto></VALORES>"
            ' An opening list and document with no closing tags is not well-formed XML, and this
            ' case expects code 2 rather than a rule message.
            Case "mal formado" : sXml = "<DOCUMENTO_LIST><DOCUMENTO>"
        End Select
        If sXml Is Nothing Then sXml = "<DOCUMENTO_LIST><DOCUMENTO>" & sEnc & sDet & sPag & sVal & "</DOCUMENTO></DOCUMENTO_LIST>"
        Dim sArchivo As String = Path.Combine(Path.GetTempPath(), "p046.xml")
        File.WriteAllText(sArchivo, sXml)
        Return sArchivo
    End Function

    ''' <summary>
    ''' The XML messages carry the document's position, counted from 1, and the node name, as in
    ''' (documento 1, nodo DETALLE).
    ''' </summary>
    <Theory>
    <InlineData("valido", 1, "Análisis del Documento: FACTURA, Correlativo:46")>
    <InlineData("sin documentos", 0, "no contiene documentos")>
    <InlineData("sin encabezado", 0, "Documento 1 no tiene ENCABEZADO")>
    <InlineData("otra empresa", 0, "Código de empresa: 99 no corresponde a la empresa")>
    <InlineData("tipo inexistente", 0, "Tipo de documento: NOEXISTE, no existe")>
    <InlineData("detalle de otro correlativo", 0, "Correlativo: 47 no coincide con el correlativo del encabezado (documento 1, nodo DETALLE)")>
    <InlineData("pago de otro tipo", 0, "Tipo de documento: OC no coincide con el tipo de documento del encabezado (documento 1, nodo PAGOS)")>
    <InlineData("valores sin correlativo", 0, "Debe ingresar correlativo del documento (documento 1, nodo VALORES)")>
    <InlineData("mal formado", 2, "")>
    Public Sub ValidaDocumentosxml_revisa_cada_regla_del_XML(caso As String, iEsperado As Integer, sMensaje As String)
        Dim oCore As New welreLix.InyectaDocumento_Core("01", TestDb.ConnectionString, 30, "ANA")
        Assert.Equal(iEsperado, oCore.ValidaDocumentosxml(ArchivoXml(caso), ";"))
        Assert.Contains(sMensaje, oCore.MensajeProceso)
    End Sub

    <Fact>
    Public Sub ArmaDocumentos_detiene_un_documento_repetido_al_final_del_archivo()
        ' ArmaDocumentos avisa con MsgBox: se cierra en cuanto está en pantalla.
        Dim oCore As New welreLix.InyectaDocumento_Core("01", TestDb.ConnectionString, 30, "ANA")
        ' The repeated file holds the same document twice. ArmaDocumentos is expected to return 0
        ' yet keep the first copy, so the collection ends with one entry.
        CerrandoMensajes(Sub() Assert.Equal(0, oCore.ArmaDocumentos(ArchivoCsv("documento repetido"), ";")))
        Assert.Equal(1, oCore.oCollDocumentos.Count)
    End Sub

    <Fact>
    Public Sub Un_CSV_valido_se_inyecta_una_vez_y_se_rechaza_repetido()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            ' Removes every staged row of company 01 from all four staging tables, so the first
            ' GrabaDocumentos finds no earlier 46, whatever a previous run left.
            Using cmd As New SqlCommand("delete from gen_documento where empresa = @e; delete from gen_documentod where empresa = @e; delete from gen_documentop where empresa = @e; delete from gen_documentov where empresa = @e", cn)
                cmd.Parameters.AddWithValue("@e", "01")
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim sArchivo As String = ArchivoCsv("valido")
        Dim oCore As New welreLix.InyectaDocumento_Core("01", TestDb.ConnectionString, 30, "ANA")

        ' The three calls run in the order the program needs: validate the file, build the
        ' documents, then stage them.
        Assert.Equal(1, oCore.ValidaDocumentos(sArchivo, ";"))
        Assert.Equal(1, oCore.ArmaDocumentos(sArchivo, ";"))
        Assert.Equal(1, oCore.GrabaDocumentos())
        Assert.Contains("Correlativo: 46, inyectado correctamente", oCore.MensajeProceso)

        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            ' Each staging table must hold exactly one row for company 01, FACTURA, correlativo
            ' 46.
            For Each sTabla As String In {"gen_documento", "gen_documentod", "gen_documentop", "gen_documentov"}
                Using cmd As New SqlCommand("select count(*) from " & sTabla & " where empresa = @e and tipodocto = @t and correlativo = @c", cn)
                    cmd.Parameters.AddWithValue("@e", "01")
                    cmd.Parameters.AddWithValue("@t", "FACTURA")
                    cmd.Parameters.AddWithValue("@c", 46)
                    Assert.Equal(1, CInt(cmd.ExecuteScalar()))
                End Using
            Next
        End Using

        ' Building the same file again still succeeds. The repeat is caught only when staging
        ' finds 46 already in the tables, which returns the ErrorBD result.
        Assert.Equal(1, oCore.ArmaDocumentos(sArchivo, ";"))
        Assert.Equal(CInt(DraviFen.AccesoDatos.SQL.Results.ErrorBD), oCore.GrabaDocumentos())
        Assert.Contains("Correlativo: 46, ya existe en tablas de paso", oCore.MensajeProceso)
    End Sub

End Class
