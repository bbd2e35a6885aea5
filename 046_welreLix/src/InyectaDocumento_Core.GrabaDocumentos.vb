' Turns XML nodes into payment and totals records, writes a batch of document headers into staging
' tables inside one database transaction, cleans text values and reads a stored document back for
' display. ArmaPago and ArmaTotales fill a record passed ByRef one field at a time. They report a
' failure by appending to the shared MensajeProceso text and returning 2 instead of 1.
' GrabaDocumentos and GrabaDocumentosxml walk the shared oCollDocumentos collection, skip headers
' already found by correlative or number, and commit only when none were found; both rewrite
' Log.txt and replace MensajeProceso with the outcome. DescartaTransaccion is their cleanup path
' on exceptions, and GetDocumento fills the shared dtEncabezado, dtDetalle, dtPagos and dtValores
' tables; Option Strict Off lets node texts be assigned to typed properties by implicit
' conversion.
Option Strict Off
Option Explicit On
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Imports DraviFen.Comercial.Documentos


Partial Public Class InyectaDocumento_Core


    '-------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Arma un pago del documento a partir de un nodo XML
    ''' </summary>
    Private Function ArmaPago(ByRef oGen_DocumentoP As DraviFen.Comercial.TDocumentoPago, ByVal XNode As System.Xml.XmlNode) As Integer
        ' TipoDocto and Correlativo are read outside the Try, so a missing node here raises a
        ' NullReferenceException to the caller instead of producing a warning; the Catch below
        ' reads the same correlative node again.
        oGen_DocumentoP.TipoDocto = XNode.SelectSingleNode(PTipoDocto).InnerText
        oGen_DocumentoP.Correlativo = XNode.SelectSingleNode(PCorrelativo).InnerText

        Dim r As Integer
        Dim sCampo As String

        Try
            ' sCampo always holds the XPath of the field being read, so when a node is missing or
            ' its text cannot be converted the Catch can name the failing field.
            sCampo = PLinea
            oGen_DocumentoP.Linea = XNode.SelectSingleNode(PLinea).InnerText
            sCampo = PCodigoPago
            oGen_DocumentoP.CodigoPago = XNode.SelectSingleNode(PCodigoPago).InnerText
            sCampo = PEntidad
            oGen_DocumentoP.Entidad = XNode.SelectSingleNode(PEntidad).InnerText
            sCampo = PTipoPago
            oGen_DocumentoP.TipoPago = XNode.SelectSingleNode(PTipoPago).InnerText
            sCampo = PFechaVcto
            ' IIf evaluates both branches, so the node is read twice; empty text becomes the
            ' fallback date string 01/01/1900, anything else is converted implicitly to the
            ' property's type.
            oGen_DocumentoP.FechaVcto = IIf(XNode.SelectSingleNode(PFechaVcto).InnerText = "", "01/01/1900", XNode.SelectSingleNode(PFechaVcto).InnerText)
            sCampo = PMonto
            ' Empty numeric text becomes 0, e.g. "" gives 0 while "250" is converted to the
            ' property's type; text that cannot be converted throws, and the Catch reports it with
            ' sCampo still set to PMonto.
            oGen_DocumentoP.Monto = IIf(XNode.SelectSingleNode(PMonto).InnerText = "", 0, XNode.SelectSingleNode(PMonto).InnerText)
            sCampo = PMontoIngreso
            oGen_DocumentoP.MontoIngreso = IIf(XNode.SelectSingleNode(PMontoIngreso).InnerText = "", 0, XNode.SelectSingleNode(PMontoIngreso).InnerText)
            sCampo = PTipoDoctoPago
            oGen_DocumentoP.TipoDoctoPago = XNode.SelectSingleNode(PTipoDoctoPago).InnerText
            sCampo = PNroDoctoPago
            oGen_DocumentoP.NroDoctoPago = XNode.SelectSingleNode(PNroDoctoPago).InnerText
            sCampo = PCuenta
            oGen_DocumentoP.Cuenta = XNode.SelectSingleNode(PCuenta).InnerText
            sCampo = PMontoBimoneda
            oGen_DocumentoP.MontoBimoneda = IIf(XNode.SelectSingleNode(PMontoBimoneda).InnerText = "", 0, XNode.SelectSingleNode(PMontoBimoneda).InnerText)
            sCampo = PAjusteBimoneda
            oGen_DocumentoP.AjusteBimoneda = IIf(XNode.SelectSingleNode(PAjusteBimoneda).InnerText = "", 0, XNode.SelectSingleNode(PAjusteBimoneda).InnerText)
            sCampo = PNumAutoriza
            oGen_DocumentoP.NumAutoriza = XNode.SelectSingleNode(PNumAutoriza).InnerText
            sCampo = PCuentaPago
            oGen_DocumentoP.CuentaPago = XNode.SelectSingleNode(PCuentaPago).InnerText
            sCampo = PFechaVctoTarjeta
            oGen_DocumentoP.FechaVctoTarjeta = IIf(XNode.SelectSingleNode(PFechaVctoTarjeta).InnerText = "", "01/01/1900", XNode.SelectSingleNode(PFechaVctoTarjeta).InnerText)
            sCampo = PPropietarioTarjeta
            oGen_DocumentoP.PropietarioTarjeta = XNode.SelectSingleNode(PPropietarioTarjeta).InnerText
            sCampo = PFechaVctoDocto
            oGen_DocumentoP.FechaVctoDocto = IIf(XNode.SelectSingleNode(PFechaVctoDocto).InnerText = "", "01/01/1900", XNode.SelectSingleNode(PFechaVctoDocto).InnerText)
            sCampo = PRutComprador
            oGen_DocumentoP.RutComprador = XNode.SelectSingleNode(PRutComprador).InnerText
            sCampo = PRutGirador
            oGen_DocumentoP.RutGirador = XNode.SelectSingleNode(PRutGirador).InnerText
            sCampo = PMonedaPago
            oGen_DocumentoP.MonedaPago = XNode.SelectSingleNode(PMonedaPago).InnerText
            sCampo = PMontoPago
            oGen_DocumentoP.MontoPago = IIf(XNode.SelectSingleNode(PMontoPago).InnerText = "", 0, XNode.SelectSingleNode(PMontoPago).InnerText)
            sCampo = PParidadPago
            oGen_DocumentoP.ParidadPago = IIf(XNode.SelectSingleNode(PParidadPago).InnerText = "", 0, XNode.SelectSingleNode(PParidadPago).InnerText)
            sCampo = PValorGenerico
            oGen_DocumentoP.ValorGenerico = IIf(XNode.SelectSingleNode(PValorGenerico).InnerText = "", 0, XNode.SelectSingleNode(PValorGenerico).InnerText)
            sCampo = PLineaTipo
            oGen_DocumentoP.LineaTipo = IIf(XNode.SelectSingleNode(PLineaTipo).InnerText = "", 0, XNode.SelectSingleNode(PLineaTipo).InnerText)

            ' 1 means every field was assigned; on failure the fields read before the failing one
            ' keep their new values, since the record is ByRef and nothing is undone.
            r = 1
        Catch ex As Exception
            Dim oAdvertencias As Advertencias
            oAdvertencias = New Advertencias
            ' The warning is appended, not assigned, so several failing nodes accumulate in
            ' MensajeProceso until GrabaDocumentos overwrites it.
            MensajeProceso &= oAdvertencias.ErroresXML(sCampo, "Pagos", XNode.SelectSingleNode(PCorrelativo).InnerText)
            ' 2 tells the caller a field failed; the exception itself is not rethrown.
            r = 2
        End Try

        Return r
    End Function

    '-------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Arma los totales del documento a partir de un nodo XML
    ''' </summary>
    Private Function ArmaTotales(ByRef oGen_DocumentoV As DraviFen.Comercial.TDocumentoValores, ByVal XNode As System.Xml.XmlNode) As Integer
        ' Follows the ArmaPago pattern for totals records: identity fields outside the Try, the
        ' rest tracked through sCampo, empty numeric text mapped to 0, Nombre and Texto copied as
        ' they are, and 1 or 2 returned.
        oGen_DocumentoV.TipoDocto = XNode.SelectSingleNode(PTipoDocto).InnerText
        oGen_DocumentoV.Correlativo = XNode.SelectSingleNode(PCorrelativo).InnerText

        Dim r As Integer
        Dim sCampo As String

        Try
            sCampo = VNombre
            oGen_DocumentoV.Nombre = XNode.SelectSingleNode(VNombre).InnerText
            sCampo = VOrden
            oGen_DocumentoV.Orden = IIf(XNode.SelectSingleNode(VOrden).InnerText = "", 0, XNode.SelectSingleNode(VOrden).InnerText)
            sCampo = VFactor
            oGen_DocumentoV.Factor = IIf(XNode.SelectSingleNode(VFactor).InnerText = "", 0, XNode.SelectSingleNode(VFactor).InnerText)
            sCampo = VMonto
            oGen_DocumentoV.Monto = IIf(XNode.SelectSingleNode(VMonto).InnerText = "", 0, XNode.SelectSingleNode(VMonto).InnerText)
            sCampo = VMontoIngreso
            oGen_DocumentoV.MontoIngreso = IIf(XNode.SelectSingleNode(VMontoIngreso).InnerText = "", 0, XNode.SelectSingleNode(VMontoIngreso).InnerText)
            sCampo = VAjuste
            oGen_DocumentoV.Ajuste = IIf(XNode.SelectSingleNode(VAjuste).InnerText = "", 0, XNode.SelectSingleNode(VAjuste).InnerText)
            sCampo = VAjusteIngreso
            oGen_DocumentoV.AjusteIngreso = IIf(XNode.SelectSingleNode(VAjusteIngreso).InnerText = "", 0, XNode.SelectSingleNode(VAjusteIngreso).InnerText)
            sCampo = VTexto
            oGen_DocumentoV.Texto = XNode.SelectSingleNode(VTexto).InnerText
            sCampo = VPorcentaje
            oGen_DocumentoV.Porcentaje = IIf(XNode.SelectSingleNode(VPorcentaje).InnerText = "", 0, XNode.SelectSingleNode(VPorcentaje).InnerText)
            sCampo = VMontoBimoneda
            oGen_DocumentoV.MontoBimoneda = IIf(XNode.SelectSingleNode(VMontoBimoneda).InnerText = "", 0, XNode.SelectSingleNode(VMontoBimoneda).InnerText)
            sCampo = VAjusteBimoneda
            oGen_DocumentoV.AjusteBimoneda = IIf(XNode.SelectSingleNode(VAjusteBimoneda).InnerText = "", 0, XNode.SelectSingleNode(VAjusteBimoneda).InnerText)

            r = 1
        Catch ex As Exception
            Dim oAdvertencias As Advertencias
            oAdvertencias = New Advertencias
            ' Reports under the "Valores" section and takes the correlative shown in the warning
            ' from the VCorrelativo node.
            MensajeProceso &= oAdvertencias.ErroresXML(sCampo, "Valores", XNode.SelectSingleNode(VCorrelativo).InnerText)
            r = 2
        End Try

        Return r
    End Function

    '-------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Graba un documento en las tablas de paso de Raltaren
    ''' </summary>
    Function GrabaDocumentos() As Integer

        Dim i, r, p, v As Integer
        Dim XNode As System.Xml.XmlNode
        Dim oGen_DocumentoP As DraviFen.Comercial.TDocumentoPago
        Dim oGen_DocumentoV As DraviFen.Comercial.TDocumentoValores
        Dim oCabeceraTmp As DraviFen.Comercial.GenDocumento
        Dim oPagoTmp As DraviFen.Comercial.TDocumentoPago
        Dim oTotalesTmp As DraviFen.Comercial.TDocumentoValores

        Dim MsjC As String = New String("")
        Dim Msje As String = New String("")
        Dim oDs As DataSet
        Dim oCabecera As DraviFen.Comercial.GenDocumento = Nothing
        Dim rResultado As DraviFen.AccesoDatos.SQL.Results = DraviFen.AccesoDatos.SQL.Results.OK

        Dim sArchivo As String
        ' The log sits next to the executable and is deleted and recreated on every run, so it
        ' holds only the outcome of the latest batch.
        sArchivo = My.Application.Info.DirectoryPath & "\Log.txt"
        If System.IO.File.Exists(sArchivo) = True Then
            System.IO.File.Delete(sArchivo)
        End If

        Dim objwriter As System.IO.StreamWriter = System.IO.File.CreateText(sArchivo)

        Dim oSQL As DraviFen.AccesoDatos.SQL = Nothing
        Try

            ' One connection and one transaction are shared by every EXISTE and Create call in the
            ' loop, so all inserts are committed or rolled back together.
            oSQL = New DraviFen.AccesoDatos.SQL(gTimeOut)

            'Se abre la conexion el repositorio
            oSQL.ConnectionOpen(gStrConexion)

            'Utilizado para la transaccion
            oSQL.BeginTransaction()

            ' oCollDocumentos must already hold the headers to store; an empty collection leaves
            ' rResultado at OK, commits an empty transaction and logs only the title line.
            For Each oCabecera In oCollDocumentos

                oCabeceraTmp = oCabecera

                ' Duplicates are checked first by correlative and then by number on the open
                ' transaction, so a header repeated later in the collection is checked against a
                ' batch that already includes the earlier Create calls.
                If oCabeceraTmp.EXISTE(oSQL) = True Then
                    Msje = Msje & " Documento: " & oCabeceraTmp.TipoDocto & ", Correlativo: " & oCabeceraTmp.Correlativo & ", ya existe en tablas de paso o se encuentra duplicado en el archivo" & vbNewLine
                    ' One duplicate marks the whole batch as failed, but the loop goes on so every
                    ' duplicate is listed in Msje.
                    rResultado = DraviFen.AccesoDatos.SQL.Results.ErrorBD
                ElseIf oCabeceraTmp.EXISTE(oSQL, oCabecera.Numero) = True Then
                    Msje = Msje & " Documento: " & oCabeceraTmp.TipoDocto & ", Numero: " & oCabeceraTmp.Numero & ", ya existe en tablas de paso o se encuentra duplicado en el archivo" & vbNewLine
                    rResultado = DraviFen.AccesoDatos.SQL.Results.ErrorBD
                Else

                    ' The success line is added before Create; if Create throws, control jumps to
                    ' the Catch and neither list is written to the log.
                    MsjC = MsjC & " Documento: " & oCabeceraTmp.TipoDocto & ", Numero: " & oCabeceraTmp.Numero & ", Correlativo: " & oCabeceraTmp.Correlativo & ", inyectado correctamente en tablas de paso" & vbNewLine
                    oCabeceraTmp.Create(oSQL)

                End If

                oCabeceraTmp = Nothing

            Next


            ' MensajeProceso is overwritten here, dropping any warnings appended earlier, and then
            ' receives only the list that matches the outcome.
            MensajeProceso = "                         RESULTADO DEL PROCESO     " & Now.Date & vbNewLine & vbNewLine


            ' Only OK and ErrorBD can reach this point. Example: three headers where the second
            ' already exists give ErrorBD, so the inserts of the first and third are rolled back
            ' and only the duplicate line is logged.
            If rResultado = DraviFen.AccesoDatos.SQL.Results.OK Then
                oSQL.Commit()
                objwriter.WriteLine(MensajeProceso & MsjC)
                MensajeProceso = MensajeProceso & MsjC
            ElseIf rResultado = DraviFen.AccesoDatos.SQL.Results.ErrorBD Then
                oSQL.Rollback()
                objwriter.WriteLine(MensajeProceso & Msje)
                MensajeProceso = MensajeProceso & Msje

            End If

            ' Closed here only on the normal path; the Catch closes the connection through
            ' DescartaTransaccion.
            oSQL.ConnectionClose()

            ' Cerramos el archivo
            objwriter.Close()

        Catch exc As Exception
            ' Cerramos el archivo
            objwriter.Close()
            ' On any exception the writer is closed, the transaction rolled back and the
            ' connection closed, and Failed is returned; this path adds nothing to MensajeProceso.
            DescartaTransaccion(oSQL)
            rResultado = DraviFen.AccesoDatos.SQL.Results.Failed
        End Try


        ' The enum value is returned through the Integer return type.
        Return rResultado

    End Function

    ''' <summary>
    ''' Runs the same steps as GrabaDocumentos: same log file, same duplicate checks, same
    ''' all-or-nothing commit and the same return values.
    ''' </summary>
    Function GrabaDocumentosxml() As Integer

        Dim i, r, p, v As Integer
        Dim XNode As System.Xml.XmlNode
        Dim oGen_DocumentoP As DraviFen.Comercial.TDocumentoPago
        Dim oGen_DocumentoV As DraviFen.Comercial.TDocumentoValores
        Dim oCabeceraTmp As DraviFen.Comercial.GenDocumento
        Dim oPagoTmp As DraviFen.Comercial.TDocumentoPago
        Dim oTotalesTmp As DraviFen.Comercial.TDocumentoValores

        Dim MsjC As String = New String("")
        Dim Msje As String = New String("")
        Dim oDs As DataSet
        Dim oCabecera As DraviFen.Comercial.GenDocumento = Nothing
        Dim rResultado As DraviFen.AccesoDatos.SQL.Results = DraviFen.AccesoDatos.SQL.Results.OK


        Dim sArchivo As String
        sArchivo = My.Application.Info.DirectoryPath & "\Log.txt"
        If System.IO.File.Exists(sArchivo) = True Then
            System.IO.File.Delete(sArchivo)
        End If

        Dim objwriter As System.IO.StreamWriter = System.IO.File.CreateText(sArchivo)


        Dim oSQL As DraviFen.AccesoDatos.SQL = Nothing
        Try

            oSQL = New DraviFen.AccesoDatos.SQL(gTimeOut)

            'Se abre la conexion al sistema
            oSQL.ConnectionOpen(gStrConexion)

            'Utilizado para la transaccion
            oSQL.BeginTransaction()

            For Each oCabecera In oCollDocumentos

                oCabeceraTmp = oCabecera

                If oCabeceraTmp.EXISTE(oSQL) = True Then
                    Msje = Msje & " Documento: " & oCabeceraTmp.TipoDocto & ", Correlativo: " & oCabeceraTmp.Correlativo & ", ya existe en tablas de paso o se encuentra duplicado en el archivo" & vbNewLine
                    rResultado = DraviFen.AccesoDatos.SQL.Results.ErrorBD
                ElseIf oCabeceraTmp.EXISTE(oSQL, oCabecera.Numero) = True Then
                    Msje = Msje & " Documento: " & oCabeceraTmp.TipoDocto & ", Numero: " & oCabeceraTmp.Numero & ", ya existe en tablas de paso o se encuentra duplicado en el archivo" & vbNewLine
                    rResultado = DraviFen.AccesoDatos.SQL.Results.ErrorBD
                Else

                    MsjC = MsjC & " Documento: " & oCabeceraTmp.TipoDocto & ", Numero: " & oCabeceraTmp.Numero & ", Correlativo: " & oCabeceraTmp.Correlativo & ", inyectado correctamente en tablas de paso" & vbNewLine
                    oCabeceraTmp.Create(oSQL)

                End If

                oCabeceraTmp = Nothing

            Next


            MensajeProceso = "                         RESULTADO DEL PROCESO     " & Now.Date & vbNewLine & vbNewLine


            If rResultado = DraviFen.AccesoDatos.SQL.Results.OK Then
                oSQL.Commit()
                objwriter.WriteLine(MensajeProceso & MsjC)
                MensajeProceso = MensajeProceso & MsjC
            ElseIf rResultado = DraviFen.AccesoDatos.SQL.Results.ErrorBD Then
                oSQL.Rollback()
                objwriter.WriteLine(MensajeProceso & Msje)
                MensajeProceso = MensajeProceso & Msje

            End If

            oSQL.ConnectionClose()

            ' Cerramos el archivo
            objwriter.Close()

        Catch exc As Exception
            ' Cerramos el archivo
            objwriter.Close()
            DescartaTransaccion(oSQL)
            rResultado = DraviFen.AccesoDatos.SQL.Results.Failed
        End Try


        Return rResultado

    End Function

    Function validaComillas(ByVal cadenaUser As Object, ByRef out As Object) As Integer
        ' Removes single and double quotes and turns commas into dots, e.g. it's 1,5 becomes its
        ' 1.5; a Nothing argument throws on ToString.
        out = cadenaUser.ToString.Replace("'", "").Replace("""", "").Replace(",", ".")

        ' The return value is fixed at 3; the cleaned text comes back only through the ByRef out
        ' argument.
        Return 3 ' Proceso terminado satisfactoriamente
    End Function

    ''' <summary>
    ''' Rollback and close each have their own empty Catch, so the connection is still closed if
    ''' Rollback throws, and no cleanup error replaces the exception being handled.
    ''' </summary>
    Private Sub DescartaTransaccion(ByVal oSQL As DraviFen.AccesoDatos.SQL)
        ' oSQL is Nothing when the exception came before the SQL object was constructed.
        If oSQL Is Nothing Then Return
        Try
            oSQL.Rollback()
        Catch
        End Try
        Try
            oSQL.ConnectionClose()
        Catch
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Retorna el arreglo de un documento para su visualización
    ''' </summary>
    Function GetDocumento(ByVal TipoDocto As String, ByVal sCorrelativo As String) As String
        ' dtEncabezado and dtDetalle are reset on each call, but dtPagos and dtValores are
        ' assigned only when a header is found, so after a miss they still hold the previous
        ' document's rows.
        dtEncabezado = New DataTable
        dtDetalle = New DataTable

        Dim oDS As DataSet
        Dim oDA As InyectaDocumento_DA
        Dim rResultado As DraviFen.AccesoDatos.SQL.Results
        Dim oSQL As New DraviFen.AccesoDatos.SQL(gTimeOut)

        'Se abre la conexion el repositorio
        oSQL.ConnectionOpen(gStrConexion)
        ' The connection is opened and closed at once and is not used for the queries; an
        ' exception from ConnectionOpen propagates to the caller because there is no Try here.
        oSQL.ConnectionClose()
        rResultado = DraviFen.AccesoDatos.SQL.Results.OK

        ' The data-access object receives the global company, connection string, timeout and user
        ' and runs the queries on its own.
        oDA = New InyectaDocumento_DA(gEmpresa, gStrConexion, gTimeOut, gUsuario)

        dtEncabezado = oDA.getEncabezadoDocumento(TipoDocto, sCorrelativo)
        If (dtEncabezado IsNot Nothing AndAlso dtEncabezado.Rows.Count > 0) Then
            ' The fourth column of the first header row is the key for fetching detail, payments
            ' and values; when several header rows come back, only the first is used.
            dtDetalle = oDA.getDetalleDocumento(TipoDocto, dtEncabezado.Rows(0).ItemArray(3))
            dtPagos = oDA.getPagoDocumento(TipoDocto, dtEncabezado.Rows(0).ItemArray(3))
            dtValores = oDA.getValoresDocumento(TipoDocto, dtEncabezado.Rows(0).ItemArray(3))
        Else
            ' ErrorBD means no header matched; the enum result is returned through a String return
            ' type, which Option Strict Off allows.
            rResultado = DraviFen.AccesoDatos.SQL.Results.ErrorBD
        End If
        Return rResultado
    End Function

End Class
