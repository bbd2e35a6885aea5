Imports DraviFen.AccesoDatos

Partial Public Class InyectaDocumento_Core
#Region "Declaración de Variables"
    ''' <summary>
    ''' Data-access object that both validators create anew at the start of each run from the four g
    ''' fields below. Here it is used only for the ExisteTipoDocto lookups.
    ''' </summary>
    Private Inyectadocumentos_DA As InyectaDocumento_DA

    ''' <summary>
    ''' Company code that every record or header must carry. It is also the first argument of the
    ''' data-access constructor.
    ''' </summary>
    Private gEmpresa As String
    Private gUsuario As String
    Private gStrConexion As String
    Private gTimeOut As Integer
#End Region

#Region "Rutinas y Funciones de Clase"


    ''' <summary>
    ''' Reads the delimited file one line at a time. Field 0 tags each line as E (header), D, P or
    ''' V. Each E opens a document, and the D, P and V lines that follow must repeat its type (field
    ''' 2) and correlativo (field 3). Returns 1 when every check passes, 0 when any fails and 2 on
    ''' an exception. The report goes to MensajeProceso and to Log.txt beside the executable.
    ''' </summary>
    Public Function ValidaDocumentos(ByVal pArchivo As String, ByVal sSeparador As String) As Int32
        Dim swEscribir As IO.StreamWriter
        Dim iNumLinea As Long = 0
        Dim sCadena1 As String = ""
        Dim sCadena2 As String = ""
        Dim sArchivoLog As String
        Dim iResultadoValidacion As SQL.Results
        Dim sTipoDocumento As String
        Dim sCorrelativo As Long
        Dim ValComillas As Int32
        Dim ValorComillas As Object
        Dim sCadenaLog As String = ""
        Dim iNumVenta As Double = 0
        Dim iNumPago As Double = 0
        Dim nNumValor As Double = 0
        Dim iContDetalle As Integer
        Dim iContPago As Integer
        Dim iContValor As Integer
        Dim iLargo As Integer
        ' Starts at 1, and each failed check only sets it to 0. One bad line therefore marks the
        ' whole file, and the remaining lines are still checked so that every error is reported.
        iResultadoValidacion = 1
        sArchivoLog = My.Application.Info.DirectoryPath & "\Log.txt"
        ' The previous log is removed first, so Log.txt only holds the last run's report.
        If IO.File.Exists(sArchivoLog) Then IO.File.Delete(sArchivoLog)

        swEscribir = IO.File.CreateText(sArchivoLog)
        Try
            'Lógica para procesar archivo
            Inyectadocumentos_DA = New InyectaDocumento_DA(gEmpresa, gStrConexion, gTimeOut, gUsuario)

            ' The parser is used only for ReadLine and EndOfData. Splitting is done by hand below,
            ' on the first delimiter, after every double quote is removed.
            Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(pArchivo, System.Text.Encoding.Default)
                ' The initial size does not matter. Each Split replaces the array, so its length
                ' is the field count of the current line.
                Dim sLineas(120) As String
                Dim Separador = sSeparador
                parser.TextFieldType = FileIO.FieldType.Delimited
                parser.SetDelimiters(Separador)
                sCadena2 = "            ANALISIS DEL ARCHIVO  " & Now.Date & vbCrLf
                sCadena2 = sCadena2 & vbCrLf
                While Not parser.EndOfData
                    ' Fields are read by position: 0 record type, 1 company, 2 document type, 3
                    ' correlativo. A line with fewer than four fields raises an index error, which
                    ' ends in result 2.
                    sLineas = Split(parser.ReadLine.Replace("""", ""), parser.Delimiters(0))
                    For x As Integer = 0 To sLineas.Length - 1
                        ValComillas = 0
                        ValorComillas = ""
                        ' A negative result from validaComillas makes the field take the text it
                        ' left in ValorComillas. Any other result keeps the field as split.
                        ValComillas = validaComillas(sLineas(x), ValorComillas)
                        If ValComillas < 0 Then
                            sLineas(x) = ValorComillas
                        End If
                    Next

                    'Verificamos que hay dobles comillas dentro del texto

                    If iNumLinea > 0 And sLineas(0) = "E" Then
                        'Se agrega la cadena 1 que contiene el detalle de D, P, V a la cadena 2 para evitar que el usuario 
                        'visualice el detalle de ese registro en forma desordenada cuando ocurre una falla. 
                        sCadena2 = sCadena2 & sCadenaLog & sCadena1
                        ' A new E line closes the previous document. Its header block (sCadenaLog)
                        ' goes before its D/P/V block (sCadena1) whatever order the lines had. The
                        ' iNumLinea > 0 test skips this step on the first line.
                        sCadena2 = sCadena2 & vbCrLf
                        sCadenaLog = ""
                        sCadena1 = ""
                        iNumVenta = 0
                        iNumPago = 0
                    End If

                    ' Counts every line read, including lines whose type is not E, D, P or V.
                    ' Messages therefore show the 1-based position in the file.
                    iNumLinea = iNumLinea + 1

                    'Valida Encabezado
                    If sLineas(0) = "E" Then
                        ' The Long keeps the header correlativo for the D, P and V comparisons.
                        ' Those comparisons are numeric, so a detail "007" matches a header "7". A
                        ' non-numeric header correlativo raises a conversion error, which the
                        ' Catch turns into result 2.
                        sCorrelativo = sLineas(3)
                        ' Kept as text; D, P and V lines must match it exactly.
                        sTipoDocumento = sLineas(2)
                        sCadenaLog = sCadenaLog & "******************************************************************************" & vbCrLf
                        sCadenaLog = sCadenaLog & "Análisis del Documento: " & sLineas(2) & ", Correlativo:" & sLineas(3) & vbCrLf
                        sCadenaLog = sCadenaLog & "----------------------------------------------------------" & vbCrLf
                        sCadenaLog = sCadenaLog & "ENCABEZADO" & vbCrLf
                        sCadenaLog = sCadenaLog & "----------------------------------------------------------" & vbCrLf

                        'Validacion longitud del documento Encabezado
                        iLargo = ValidaLargo(sLineas)

                        ' Expected field counts are 119 for E, 185 for D, 28 for P and 15 for V.
                        ' For every record type a count error is written to sCadenaLog, so it
                        ' appears in the header part of that document's report.
                        If iLargo <> 119 Then
                            sCadenaLog = sCadenaLog & "******************************************************************************" & vbCrLf
                            sCadenaLog = sCadenaLog & "Linea : " & iNumLinea & "  Tipo de registro : E tiene " & iLargo & " de 118 Columnas " & vbCrLf
                            iResultadoValidacion = 0
                        End If
                        ' Only the header separates an empty company from a wrong one. D, P and V
                        ' lines report any difference from gEmpresa.
                        If sLineas(1) = "" Then
                            sCadenaLog = sCadenaLog & "- Debe ingresar código de empresa: " & "(línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        ElseIf sLineas(1) <> gEmpresa Then
                            sCadenaLog = sCadenaLog & "-  Código de empresa: " & sLineas(1) & " no corresponde a la empresa en que inicio sesión" & "(línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sLineas(2) = "" Then
                            sCadenaLog = sCadenaLog & "-  Debe ingresar tipo de documento: " & "(línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        ElseIf Not Inyectadocumentos_DA.ExisteTipoDocto(sLineas(2)) Then
                            sCadenaLog = sCadenaLog & "-  Tipo de documento: " & sLineas(2) & ", no existe" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        ' Counters restart with each header, so the DETALLE, PAGO and VALORES
                        ' subtitles appear once per document.
                        iContDetalle = 0
                        iContPago = 0
                        iContValor = 0

                        'Valida Detalle
                    ElseIf sLineas(0) = "D" Then
                        iContDetalle = iContDetalle + 1
                        ' The subtitle is written only before the first D line of the current
                        ' document.
                        If iContDetalle = 1 Then
                            sCadena1 = sCadena1 & "----------------------------------------------------------" & vbCrLf
                            sCadena1 = sCadena1 & "DETALLE" & vbCrLf
                            sCadena1 = sCadena1 & "----------------------------------------------------------" & vbCrLf
                        End If

                        iLargo = ValidaLargo(sLineas)
                        If iLargo <> 185 Then
                            sCadenaLog = sCadenaLog & "******************************************************************************" & vbCrLf
                            sCadenaLog = sCadenaLog & "Linea : " & iNumLinea & "  Tipo de registro : D tiene " & iLargo & " de 184 Columnas " & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sLineas(1) <> gEmpresa Then
                            sCadena1 = sCadena1 & "-  Código de empresa: " & sLineas(1) & " no corresponde a la empresa en que inicio sesión" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        ' Numeric comparison with the header's Long. For example, a header with 15
                        ' and a detail with "015" pass.
                        If sCorrelativo <> sLineas(3) Then
                            sCadena1 = sCadena1 & "-  Correlativo: " & sLineas(3) & " no coincide con el correlativo del encabezado" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sTipoDocumento <> sLineas(2) Then
                            sCadena1 = sCadena1 & "-  Tipo de documento: " & sLineas(2) & " no coincide con el tipo de documento del encabezado" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sLineas(2) = "" Then
                            sCadena1 = sCadena1 & "-  Debe ingresar tipo de documento" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        ElseIf Not Inyectadocumentos_DA.ExisteTipoDocto(sLineas(2)) Then
                            sCadena1 = sCadena1 & "-  Tipo de documento: " & sLineas(2) & ", no existe" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        ' An empty field or "0" both count as a missing correlativo.
                        If sLineas(3) = "" Or sLineas(3) = "0" Then
                            sCadena1 = sCadena1 & "-  Debe ingresar correlativo del documento" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If


                        'Valida Pago
                    ElseIf sLineas(0) = "P" Then
                        iContPago = iContPago + 1

                        If iContPago = 1 Then
                            sCadena1 = sCadena1 & "----------------------------------------------------------" & vbCrLf
                            sCadena1 = sCadena1 & "PAGO" & vbCrLf
                            sCadena1 = sCadena1 & "----------------------------------------------------------" & vbCrLf
                        End If

                        'Validacion longitud del documento Pago
                        iLargo = ValidaLargo(sLineas)

                        ' A P line must have 28 fields; the message text is built the same way as
                        ' for E and D.
                        If iLargo <> 28 Then
                            sCadenaLog = sCadenaLog & "******************************************************************************" & vbCrLf
                            sCadenaLog = sCadenaLog & "Linea : " & iNumLinea & "  Tipo de registro : P tiene " & iLargo & " de 27 Columnas " & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sCorrelativo <> sLineas(3) Then
                            sCadena1 = sCadena1 & "-  Correlativo: " & sLineas(3) & " no coincide con el correlativo del encabezado" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sTipoDocumento <> sLineas(2) Then
                            sCadena1 = sCadena1 & "-  Tipo de documento: " & sLineas(2) & " no coincide con el tipo de documento del encabezado " & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sLineas(1) <> gEmpresa Then
                            sCadena1 = sCadena1 & "-  Código de empresa: " & sLineas(1) & " no corresponde a la empresa en que inicio sesión" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sLineas(2) = "" Then
                            sCadena1 = sCadena1 & "-  Debe ingresar tipo de documento" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        ElseIf Not Inyectadocumentos_DA.ExisteTipoDocto(sLineas(2)) Then
                            sCadena1 = sCadena1 & "-  Tipo de documento: " & sLineas(2) & ", no existe" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sLineas(3) = "" Or sLineas(3) = "0" Then
                            sCadena1 = sCadena1 & "-  Debe ingresar correlativo del documento" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        'Valida Valores
                    ElseIf sLineas(0) = "V" Then
                        ' Counts V lines only so that the VALORES subtitle is written once per
                        ' document.
                        iContValor = iContValor + 1

                        If iContValor = 1 Then
                            sCadena1 = sCadena1 & "----------------------------------------------------------" & vbCrLf
                            sCadena1 = sCadena1 & "VALORES" & vbCrLf
                            sCadena1 = sCadena1 & "----------------------------------------------------------" & vbCrLf
                        End If

                        'Validacion longitud del documento Valores
                        iLargo = ValidaLargo(sLineas)

                        If iLargo <> 15 Then
                            sCadenaLog = sCadenaLog & "******************************************************************************" & vbCrLf
                            sCadenaLog = sCadenaLog & "Linea : " & iNumLinea & "  Tipo de registro : V tiene " & iLargo & " de 14 Columnas " & vbCrLf
                            iResultadoValidacion = 0
                        End If


                        If sTipoDocumento <> sLineas(2) Then
                            ' Unlike the other record types, this message also shows the header
                            ' correlativo.
                            sCadena1 = sCadena1 & "-  Tipo de documento: " & sLineas(2) & " no coincide con el tipo de documento del encabezado " & sCorrelativo & ", (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sCorrelativo <> sLineas(3) Then
                            sCadena1 = sCadena1 & "-  Correlativo: " & sLineas(3) & " no coincide con el correlativo del encabezado " & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sLineas(1) <> gEmpresa Then
                            sCadena1 = sCadena1 & "-  Código de empresa: " & sLineas(1) & " no corresponde a la empresa en que inicio sesión" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sLineas(2) = "" Then
                            sCadena1 = sCadena1 & "-  Debe ingresar tipo de documento" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        ElseIf Not Inyectadocumentos_DA.ExisteTipoDocto(sLineas(2)) Then
                            sCadena1 = sCadena1 & "-  Tipo de documento: " & sLineas(2) & ", no existe" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                        If sLineas(3) = "" Or sLineas(3) = "0" Then
                            sCadena1 = sCadena1 & "-  Debe ingresar correlativo del documento" & " (línea " & iNumLinea & ")" & vbCrLf
                            iResultadoValidacion = 0
                        End If

                    End If

                    ' EndOfData is checked after the current line is processed, so it is true only
                    ' on the last line. It flushes the final document, since no later E line will.
                    If parser.EndOfData Then
                        'Se agrega la cadena 1 que contiene el detalle de D, P, V a la cadena 2 para evitar que el usuario 
                        'visualice el detalle de ese registro en forma desordenada cuando ocurre una falla. 
                        sCadena2 = sCadena2 & sCadenaLog & sCadena1
                        sCadena2 = sCadena2 & vbCrLf
                    End If
                End While

            End Using
            ' The screen and the log receive the same text.
            MensajeProceso = sCadena2
            swEscribir.WriteLine(sCadena2)
            swEscribir.Close()
        Catch ex As Exception
            ' On an exception nothing is written to the log, MensajeProceso keeps its previous
            ' value and the result becomes 2.
            swEscribir.Close()
            iResultadoValidacion = 2
        End Try

        Return iResultadoValidacion

    End Function


    ''' <summary>
    ''' Revisa un archivo XML (DOCUMENTO_LIST/DOCUMENTO con ENCABEZADO, DETALLE, PAGOS y VALORES) con
    ''' las reglas que ValidaDocumentos aplica a los registros E, D, P y V del CSV, antes de que
    ''' ArmaDocumentosxml lo lea. Retorna 1 si es válido, 0 si no lo es (el detalle queda en
    ''' MensajeProceso y Log.txt) y 2 si ocurre un error, por ejemplo un XML mal formado.
    ''' </summary>
    Public Function ValidaDocumentosxml(ByVal pArchivo As String, ByVal sSeparador As String) As Int32
        Dim swEscribir As IO.StreamWriter
        Dim sArchivoLog As String
        Dim sCadena2 As String = ""
        Dim sCadenaLog As String
        Dim iNumDocto As Integer = 0
        Dim iResultadoValidacion As Int32 = 1
        sArchivoLog = My.Application.Info.DirectoryPath & "\Log.txt"
        If IO.File.Exists(sArchivoLog) Then IO.File.Delete(sArchivoLog)

        swEscribir = IO.File.CreateText(sArchivoLog)
        Try
            ' Built before the XML is loaded, because ValidaNodoXml relies on it for the type
            ' lookups.
            Inyectadocumentos_DA = New InyectaDocumento_DA(gEmpresa, gStrConexion, gTimeOut, gUsuario)
            Dim MyXmlDoc As New Xml.XmlDocument
            MyXmlDoc.Load(pArchivo)
            sCadena2 = "            ANALISIS DEL ARCHIVO  " & Now.Date & vbCrLf & vbCrLf

            ' The path is relative to the document node, so only DOCUMENTO children of a root
            ' element named DOCUMENTO_LIST are found.
            Dim xmlM As Xml.XmlNodeList = MyXmlDoc.SelectNodes("DOCUMENTO_LIST/DOCUMENTO")
            ' With no documents the loop below does nothing. The report is then the title plus
            ' this one line.
            If xmlM.Count = 0 Then
                sCadena2 = sCadena2 & "-  El archivo no contiene documentos (DOCUMENTO_LIST/DOCUMENTO)" & vbCrLf
                iResultadoValidacion = 0
            End If

            For Each oMaster As Xml.XmlNode In xmlM
                iNumDocto = iNumDocto + 1
                Dim oEnc As Xml.XmlNode = oMaster.SelectSingleNode("ENCABEZADO")
                ' Each document's block starts anew and is appended to sCadena2 after its checks,
                ' unlike the CSV routine's shared buffers.
                sCadenaLog = "******************************************************************************" & vbCrLf
                If oEnc Is Nothing Then
                    sCadenaLog = sCadenaLog & "-  Documento " & iNumDocto & " no tiene ENCABEZADO" & vbCrLf
                    iResultadoValidacion = 0
                Else
                    ' A missing element reads as "", so it fails the "Debe ingresar" checks in
                    ' ValidaNodoXml rather than throwing.
                    Dim sTipoDocumento As String = TextoNodoXml(oEnc, ETipoDocto)
                    Dim sCorrelativo As String = TextoNodoXml(oEnc, ECorrelativo)
                    sCadenaLog = sCadenaLog & "Análisis del Documento: " & sTipoDocumento & ", Correlativo:" & sCorrelativo & vbCrLf
                    ' El encabezado se revisa primero; DETALLE, PAGOS y VALORES se comparan con él.
                    If ValidaNodoXml(oEnc, iNumDocto, Nothing, sCorrelativo, sCadenaLog) = 0 Then iResultadoValidacion = 0
                    ' The XPath union returns the child nodes in document order, so their messages
                    ' follow the file's order. sTipoDocumento is "" rather than Nothing when the
                    ' header lacks the element, so these nodes are still compared with it.
                    For Each oNodo As Xml.XmlNode In oMaster.SelectNodes("DETALLE|PAGOS|VALORES")
                        If ValidaNodoXml(oNodo, iNumDocto, sTipoDocumento, sCorrelativo, sCadenaLog) = 0 Then iResultadoValidacion = 0
                    Next
                End If
                ' The block is appended even when the header is missing, so that document still
                ' shows its separator and message.
                sCadena2 = sCadena2 & sCadenaLog & vbCrLf
            Next

            MensajeProceso = sCadena2
            swEscribir.WriteLine(sCadena2)
            swEscribir.Close()
        Catch ex As Exception
            swEscribir.Close()
            iResultadoValidacion = 2
        End Try

        Return iResultadoValidacion

    End Function

    ''' <summary>
    ''' Revisa las claves de un nodo: en el ENCABEZADO (sTipoDocumento Nothing) la empresa; en
    ''' DETALLE, PAGOS y VALORES que tipo y correlativo coincidan con los del encabezado; en todos
    ''' que el tipo de documento exista y que haya correlativo. Cada falla se agrega a sCadenaLog y
    ''' hace retornar 0; sin fallas retorna 1.
    ''' </summary>
    Private Function ValidaNodoXml(ByVal XNode As Xml.XmlNode, ByVal iNumDocto As Integer, ByVal sTipoDocumento As String,
                                   ByVal sCorrelativo As String, ByRef sCadenaLog As String) As Int32
        Dim iResultado As Int32 = 1
        ' The location text ends in vbCrLf, so each message added below is a complete line.
        Dim sUbicacion As String = " (documento " & iNumDocto & ", nodo " & XNode.Name & ")" & vbCrLf
        Dim sTipo As String = TextoNodoXml(XNode, ETipoDocto)
        Dim sCorr As String = TextoNodoXml(XNode, ECorrelativo)

        ' Nothing, not "", marks the header. Only the header checks the company; the other nodes
        ' check that they agree with the header.
        If sTipoDocumento Is Nothing Then
            Dim sEmpresa As String = TextoNodoXml(XNode, EEmpresa)
            If sEmpresa = "" Then
                sCadenaLog = sCadenaLog & "-  Debe ingresar código de empresa" & sUbicacion
                iResultado = 0
            ElseIf sEmpresa <> gEmpresa Then
                sCadenaLog = sCadenaLog & "-  Código de empresa: " & sEmpresa & " no corresponde a la empresa en que inicio sesión" & sUbicacion
                iResultado = 0
            End If
        Else
            ' String comparison, unlike the CSV routine's Long. Here "007" and "7" differ.
            If sCorrelativo <> sCorr Then
                sCadenaLog = sCadenaLog & "-  Correlativo: " & sCorr & " no coincide con el correlativo del encabezado" & sUbicacion
                iResultado = 0
            End If
            If sTipoDocumento <> sTipo Then
                sCadenaLog = sCadenaLog & "-  Tipo de documento: " & sTipo & " no coincide con el tipo de documento del encabezado" & sUbicacion
                iResultado = 0
            End If
        End If

        ' Type presence and existence are checked on every node, the header included.
        If sTipo = "" Then
            sCadenaLog = sCadenaLog & "-  Debe ingresar tipo de documento" & sUbicacion
            iResultado = 0
        ElseIf Not Inyectadocumentos_DA.ExisteTipoDocto(sTipo) Then
            sCadenaLog = sCadenaLog & "-  Tipo de documento: " & sTipo & ", no existe" & sUbicacion
            iResultado = 0
        End If

        ' As in the CSV routine, "" and "0" both mean a missing correlativo.
        If sCorr = "" Or sCorr = "0" Then
            sCadenaLog = sCadenaLog & "-  Debe ingresar correlativo del documento" & sUbicacion
            iResultado = 0
        End If

        Return iResultado
    End Function

    ''' <summary>
    ''' Texto del elemento hijo sNombre de XNode, o "" si no está (ArmaDocumentosxml fallaría al leerlo).
    ''' </summary>
    Private Function TextoNodoXml(ByVal XNode As Xml.XmlNode, ByVal sNombre As String) As String
        ' A plain name selects the first direct child element with that name.
        Dim oNodo As Xml.XmlNode = XNode.SelectSingleNode(sNombre)
        If oNodo Is Nothing Then Return ""
        ' InnerText joins the text of all descendants, and returns "" for an empty element.
        Return oNodo.InnerText
    End Function


#End Region

End Class
