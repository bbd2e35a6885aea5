' Reads an XML file of documents into the shared oCollDocumentos collection and formats result
' messages. For each DOCUMENTO under the DOCUMENTO_LIST root, ArmaDocumentosxml builds a
' GenDocumento from its ENCABEZADO, then attaches DETALLE lines, PAGOS and VALORES through
' ArmaDetalle, ArmaPago and ArmaTotales, and stores it keyed by Empresa, TipoDocto and
' Correlativo. The header has to be built first because payments and totals are created with its
' TipoDocto and Correlativo. GetResultado fills placeholders in the shared sResultado template.
' Option Strict Off is what lets the Results value be returned as an Integer.
Option Strict Off
Imports DraviFen.Comercial
Imports DraviFen.AccesoDatos.SQL.Results
Imports System.Xml

Partial Public Class InyectaDocumento_Core

#Region "Constructor"

#End Region

#Region "Propiedades"


#End Region

#Region "Metodos Publicos"

    Function ArmaDocumentosxml(ByVal pArchivo As String, ByVal sSeparador As String) As Integer
        'en pArchivo la ruta completa

        Dim aCampos(60) As String '60
        Dim sDato As String = sSeparador
        Dim nNumLinea As Long = 0
        ' Only ever changes from Bien to Error, so one failed header, line, payment or total makes
        ' the whole call return Error while the remaining documents are still processed.
        Dim nResultado As DraviFen.AccesoDatos.SQL.Results = DraviFen.AccesoDatos.SQL.Results.Bien
        Dim InyectaDoc_DA As InyectaDocumento_DA = Nothing
        Dim contados As Integer = 0
        Dim cargados As Integer = 0
        Dim AnticiposFacturados As Integer = 0
        Dim Errores As Integer = 0
        Dim accion As String = "NEW"
        Dim registrosRevisados As Integer = 0

        Dim Documento As DraviFen.Comercial.GenDocumento = Nothing
        Dim DocumentoDetalle As DraviFen.Comercial.TDocumentoDetalle = Nothing
        Dim DocumentoPago As DraviFen.Comercial.TDocumentoPago = Nothing
        Dim DocumentoTotales As DraviFen.Comercial.TDocumentoValores = Nothing

        Dim wlsNombre_Master As String = "DOCUMENTO_LIST"
        Dim wlsNombre As String = "DOCUMENTO"
        Dim Login As String = "LOGIN"
        Dim UserName As String = "usuario"
        Dim Pass As String = "password"

        Dim lsHeader As String = "ENCABEZADO"
        Dim lsDetails As String = "DETALLE"
        Dim wlsEmpresa As String = "Empresa"
        Dim lsEmpresa As String = ""

        Dim Pagos As String = "PAGOS"
        Dim Valores As String = "VALORES"

        ' Replaced on every call, so afterwards the collection holds only documents from this
        ' file.
        oCollDocumentos = New Collection()
        Try
            InyectaDoc_DA = New InyectaDocumento_DA(gEmpresa, gStrConexion, gTimeOut, gUsuario)

            If Not IsNothing(Documento) AndAlso (aCampos(0) = "E" And Documento.Correlativo > 0) Then
                oCollDocumentos.Add(Documento, Documento.Empresa & Documento.TipoDocto & Documento.Correlativo)
            End If
            Dim MyXmlDoc As New XmlDocument
            ' A missing file or malformed XML throws here and is handled by the Catch below, which
            ' leaves the collection empty and returns Error.
            MyXmlDoc.Load(pArchivo)

            Dim oColXMLDoc As XmlNodeList = MyXmlDoc.SelectNodes(wlsNombre_Master & "/" & wlsNombre)

            ' The path is relative to the document, so it matches only DOCUMENTO children of a
            ' root named DOCUMENTO_LIST; any other root gives an empty list, no documents, and a
            ' Bien result.
            Dim xmlM As XmlNodeList = MyXmlDoc.SelectNodes(wlsNombre_Master & "/" & wlsNombre)

            'la estructura es la siguiente:
            'a. DOCUMENTO_LIST
            '       b. cada documento con sus atributos 
            '       - sus campos 
            'c. USUARIO/ NODO ADICIONAL SI ES QUE HUBIER.
            For Each oMaster As XmlNode In xmlM
                'obtengo el encabezado
                Documento = New DraviFen.Comercial.GenDocumento(gEmpresa, gStrConexion, gTimeOut, gUsuario)
                ' Stays Nothing when the header fails, which skips the detail lines of that
                ' document.
                Dim oColXMLLinea As XmlNodeList = Nothing
                If ArmaEncabezado(Documento, oMaster.SelectSingleNode(lsHeader)) = DraviFen.AccesoDatos.SQL.Results.Bien Then
                    oColXMLLinea = oMaster.SelectNodes(lsDetails)
                Else
                    nResultado = DraviFen.AccesoDatos.SQL.Results.Error
                End If

                'obtengo el detalle
                If Not IsNothing(oColXMLLinea) Then
                    For Each oLin As XmlNode In oColXMLLinea
                        DocumentoDetalle = New DraviFen.Comercial.TDocumentoDetalle(gEmpresa, gStrConexion, gTimeOut)
                        If ArmaDetalle(DocumentoDetalle, oLin) = DraviFen.AccesoDatos.SQL.Results.Bien Then
                            Documento.DetailsAdd(DocumentoDetalle)
                        Else
                            nResultado = DraviFen.AccesoDatos.SQL.Results.Error
                        End If
                    Next
                End If

                'obtengo el pago
                Dim xmlPagos As XmlNodeList = oMaster.SelectNodes(Pagos)

                For Each oLin As XmlNode In xmlPagos
                    ' Runs even when the header failed, and uses whatever TipoDocto and
                    ' Correlativo the header step left on the document.
                    DocumentoPago = New DraviFen.Comercial.TDocumentoPago(gEmpresa, gStrConexion, Documento.TipoDocto, Documento.Correlativo, gTimeOut)
                    If ArmaPago(DocumentoPago, oLin) = DraviFen.AccesoDatos.SQL.Results.Bien Then
                        Documento.PagosAdd(DocumentoPago)
                    Else
                        nResultado = DraviFen.AccesoDatos.SQL.Results.Error
                    End If
                Next

                'obtengo Totales
                Dim xmlValores As XmlNodeList = oMaster.SelectNodes(Valores)

                For Each oLin As XmlNode In xmlValores
                    DocumentoTotales = New DraviFen.Comercial.TDocumentoValores(gEmpresa, gStrConexion, Documento.TipoDocto, Documento.Correlativo, gTimeOut)
                    ' A document is stored even if some of its parts failed, so the failure
                    ' appears only in the returned result.
                    If ArmaTotales(DocumentoTotales, oLin) = DraviFen.AccesoDatos.SQL.Results.Bien Then
                        Documento.ValoresAdd(DocumentoTotales)
                    Else
                        nResultado = DraviFen.AccesoDatos.SQL.Results.Error
                    End If
                Next
                'agrega documento
                oCollDocumentos.Add(Documento, Documento.Empresa & Documento.TipoDocto & Documento.Correlativo)

            Next

        Catch ex As Exception
            ' Besides load errors, a second document with the same Empresa, TipoDocto and
            ' Correlativo makes Collection.Add throw. That ends the loop, and the documents added
            ' before it stay in the collection.
            Dim Advertencia As New Advertencias()
            MsgBox(ex.Message)

            nResultado = DraviFen.AccesoDatos.SQL.Results.Error
        End Try

        Return nResultado

    End Function

    ''' <summary>
    ''' This replaces placeholders in the shared sResultado field itself. After one call no
    ''' placeholders remain, so the field must be reset before each call. Codes other than IsOk
    ''' and IsError leave $TIPO$ in place.
    ''' </summary>
    Private Function GetResultado(ByVal CodError As eResultado,
                                  ByVal Message As String) As String

        ' The description goes in before the type, so a Message that itself contains $TIPO$ also
        ' gets that text replaced.
        sResultado = sResultado.Replace("$DESCRIPCION$", Message)
        Select Case CodError
            Case eResultado.IsOk

                sResultado = sResultado.Replace("$TIPO$", "INFORMACION")
            Case eResultado.IsError

                sResultado = sResultado.Replace("$TIPO$", "ERROR")
        End Select

        Return sResultado

    End Function

#End Region

End Class
