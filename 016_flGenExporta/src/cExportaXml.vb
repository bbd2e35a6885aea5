' Builds an XML tax report for one company and period from database tables and saves it to a file.
' Callers run SetConfig, then Init, which loads a template into the shared XmlDocument and
' configures the repository, and then GenerarXml. GenerarXml gathers identification, purchases and
' sales, plus imports and exports when enabled. Each part comes from a Datos method that runs a
' FOR XML query, patches the returned text and reparses it through that same XmlDocument. The
' parts are wrapped in an iva element, parsed once more and saved; a failure returns False and
' leaves the reason in ErrorFound and Status.
Imports ElvavelConfig
Imports System.Runtime.InteropServices
Imports System.Xml

Public Class cExportaXml

    ''' <summary>
    ''' Company code used to filter every query and to configure the repository; both SetConfig and
    ''' Init overwrite it, so the later call wins.
    ''' </summary>
    Public TEmpresa As String = ""
    Public _Usuario As String = "" 'Usuario

    Public StringSqlConnection As String
    Public PathTemplates As String

    ''' <summary>
    ''' When False, GenerarXml skips the import section and its query entirely, and the
    ''' concatenation adds nothing for it.
    ''' </summary>
    Public IncluirImportaciones As Boolean = True
    Public IncluirExportaciones As Boolean = True
    ''' <summary>
    ''' One document shared by all steps: Init loads the template into it, then each Datos method
    ''' and GenerarXml replace its content with LoadXml, so these calls must not run at the same
    ''' time on one instance.
    ''' </summary>
    Private XmlDTE As New XmlDocument()

    Private sRutaArchivoTemplate As String = ""         'Ruta donde se encuentra la estructura de archivo para el DMS (Carpeta)
    Private sNombreArchivoTemplate As String = "estructura.xml"        'Nombre del Archivo donde se encuetra la estructura del DMS
    Private sNombreArchivoSalidaXml As String = "Salida.xml"           'Nombre del Archivo donde generara el XML para el SRI

    ''' <summary>
    ''' Identification values filled by DatosIndetificacion and kept on the instance, so a later run
    ''' keeps an earlier value when its row is missing.
    ''' </summary>
    Private RucInformante As String
    Private RazonSocial As String
    Private Direccion As String
    Private Telefono As String
    Private fax As String
    Private Email As String
    Private TipoRepLegal As String
    Private idRepLegal As String
    Private RucContador As String
    Private AnoInformado As String
    Private MesInformado As String

    Private bExportaAscii As Boolean = True
    Private sSeparadorAscii As String = "|"

    ''' <summary>
    ''' Repository that supplies the column lists for the purchase and sales queries; Init
    ''' configures it, so Init must run before GenerarXml.
    ''' </summary>
    Private oRepAT As New cATRepositorioDb
    ''' <summary>
    ''' Together with sStatus, the result of the last failing step; most methods clear both at their
    ''' start through ResetStatus.
    ''' </summary>
    Private bErrorFound As Boolean = False
    Private sStatus As String = ""

    Public ReadOnly Property ErrorFound() As Boolean
        Get
            Return bErrorFound
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            Return sStatus
        End Get
    End Property

    ''' <summary>
    ''' Returns only the output file name given to Init, or the default; GenerarXml saves to that
    ''' name, so a bare name resolves against the process working directory.
    ''' </summary>
    Public ReadOnly Property PathArchivoSalidaXml() As String
        Get
            Return sNombreArchivoSalidaXml
        End Get
    End Property

    ''' <summary>
    ''' With no arguments it clears the error state; failing steps call it with True and their
    ''' message.
    ''' </summary>
    Public Sub ResetStatus(Optional ByVal blnErrorFound As Boolean = False, Optional ByVal strStatus As String = "")
        bErrorFound = blnErrorFound
        sStatus = strStatus
    End Sub

    Private _oDAL As New welreLix.elvavelDAL.DataAccess
    Private _oConfig As Settings

    ''' <summary>
    ''' Must run before Init, because Init passes the stored Settings on to the repository.
    ''' </summary>
    Public Sub SetConfig(oConf As Settings,
                         Optional sEmpresa As String = "", Optional sUsuario As String = "", Optional sCnn As String = "", Optional iAgnoPeriodo As Int32 = 0, Optional iMesPeriodo As Int32 = 0)

        _oConfig = oConf
        TEmpresa = sEmpresa
        _Usuario = sUsuario
        ' With the period left at its defaults the year becomes "0" and the month "00"; a month of
        ' 3 becomes "03".
        AnoInformado = CStr(iAgnoPeriodo)
        MesInformado = Format(iMesPeriodo, "00")

        ' The connection string passed here is a fallback, used only when the settings leave the
        ' data access layer with an empty one.
        _oDAL.SetConfig(_oConfig)
        If _oDAL.ConnectionString.Trim.Length = 0 Then
            _oDAL.ConnectionString = sCnn
        End If

    End Sub

    ''' <summary>
    ''' Loads the template from folder plus backslash plus file name with no error handling, so a
    ''' missing or malformed template throws to the caller; when it returns, it returns True.
    ''' </summary>
    Public Overridable Function Init(ByVal strRutaArchivoTemplate As String, _
                          Optional ByVal strNombreArchivoTemplate As String = "", _
                          Optional ByVal strNombreArchivoSalidaXml As String = "", _
                          Optional ByVal strEmpresa As String = "", _
                          Optional ByVal blnExportaAscii As Boolean = True, _
                          Optional ByVal strSeparadorAscii As String = "|") As Boolean

        bExportaAscii = blnExportaAscii
        sSeparadorAscii = strSeparadorAscii

        TEmpresa = strEmpresa

        ' Empty names keep the current defaults, "Salida.xml" and "estructura.xml" on a first
        ' call.
        If strNombreArchivoSalidaXml.Length = 0 Then
            strNombreArchivoSalidaXml = sNombreArchivoSalidaXml
        End If

        sNombreArchivoSalidaXml = strNombreArchivoSalidaXml

        If strNombreArchivoTemplate.Length = 0 Then
            strNombreArchivoTemplate = sNombreArchivoTemplate
        End If

        sNombreArchivoTemplate = strNombreArchivoTemplate

        ' Whitespace is kept for the template load; the Datos methods later replace this content.
        XmlDTE.PreserveWhitespace = True
        XmlDTE.Load(strRutaArchivoTemplate & "\" & sNombreArchivoTemplate)
        oRepAT.SetConfig(_oConfig, TEmpresa, _Usuario, "", "")
        Return True

    End Function

    ''' <summary>
    ''' Runs the sections in a fixed order and stops at the first that returns False, copying its
    ''' message into Status.
    ''' </summary>
    Public Function GenerarXml() As Boolean

        ResetStatus()
        Dim cadenaCompras As String
        Dim cadenaVentas As String
        Dim sMsg As String
        Dim cadenaImportaciones As String
        Dim cadenaExportaciones As String
        Dim cadenaIdentificacion As String

        Try

            If DatosIndetificacion(sMsg, cadenaIdentificacion) = False Then
                ResetStatus(True, sMsg)
                Return False
            End If

            If DatosCompras(sMsg, cadenaCompras) = False Then
                ResetStatus(True, sMsg)
                Return False
            End If

            If DatosVentas(sMsg, cadenaVentas) = False Then
                ResetStatus(True, sMsg)
                Return False
            End If

            If IncluirImportaciones Then
                If DatosImportacion(sMsg, cadenaImportaciones) = False Then
                    ResetStatus(True, sMsg)
                    Return False
                End If
            End If

            If IncluirExportaciones Then
                If DatosExportacion(sMsg, cadenaExportaciones) = False Then
                    ResetStatus(True, sMsg)
                    Return False
                End If
            End If

            ' Sections that were skipped are still Nothing and concatenate as empty text, so
            ' disabled imports leave no element at all.
            Dim sCadenaXML As String = "<iva>" & cadenaIdentificacion & cadenaCompras & cadenaVentas & cadenaImportaciones & cadenaExportaciones & "</iva>"

            Try
                ' Reparsing the joined string checks that all fragments together form one
                ' well-formed document before anything is written.
                XmlDTE.LoadXml(sCadenaXML)
                XmlDTE.Save(sNombreArchivoSalidaXml)
            Catch ex As Exception
                ResetStatus(True, ex.Message)
                Return False
            End Try

        Catch Ex As Exception
            ResetStatus(True, Ex.Message)
            Return False
        End Try
        Return True

    End Function

    '****************************************Identificacion de la empresa****************************************
    Public Function DatosIndetificacion(ByRef MsgErr As String, ByRef CadenaIdentificacion As String) As Boolean
        Dim sSql As String
        ' The company code has single quotes doubled before substitution, so "O'B" becomes "O''B"
        ' inside the literal.
        sSql = " Select Texto, codigo From " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "Gen_Tabcod Where Empresa = '@Empresa'  " & _
        " and Tipo = 'Config.Empresa' and Codigo in ('CodLegal', 'razon','direccion','fono', 'fax', 'email','replegal','CODLEGALREP') "
        sSql = Replace(sSql, "@Empresa", Replace(TEmpresa, "'", "''"))


        Dim Resultlect As SqlClient.SqlDataReader
        Try
            Resultlect = _oDAL.ExecDataReader(sSql, CommandType.Text)
        Catch ex As Exception
            MsgErr = "Error al leer datos de Identificación  -" & ex.Message
            ResetStatus(True, MsgErr)
            Return False
        End Try

        Dim Resp As Boolean = True
        ' The first Read decides whether there are rows; the loop then handles the current row and
        ' reads the next until Read returns False.
        If Resultlect.Read Then
            While Resp
                Try
                    ' Matching follows VB string comparison of the returned code; codes that match
                    ' no case are ignored, and fax is read but never validated later.
                    Select Case Resultlect.Item("Codigo")
                        Case "CODLEGAL"
                            Me.RucInformante = Resultlect.Item("texto")
                        Case "RAZON"
                            Me.RazonSocial = Resultlect.Item("texto")
                        Case "DIRECCION"
                            Me.Direccion = Resultlect.Item("texto")
                        Case "FONO"
                            Me.Telefono = Resultlect.Item("texto")
                        Case "FAX"
                            Me.fax = Resultlect.Item("texto")
                        Case "EMAIL"
                            Me.Email = Resultlect.Item("texto")
                        Case "REPLEGAL"
                            Me.idRepLegal = Resultlect.Item("texto")
                        Case "CODLEGALREP"
                            Me.RucContador = Resultlect.Item("texto")
                    End Select
                Catch ex As Exception
                    ' A row whose value cannot be assigned ends the whole step; the reader is
                    ' closed before returning.
                    MsgErr = "Error al leer datos de Identificación  -" & ex.Message
                    Resultlect.Close()
                    ResetStatus(True, MsgErr)
                    Return False
                End Try
                If Not Resultlect.Read Then Resp = False

            End While
        End If
        Resultlect.Close()

        ' Validation runs only after the reader is closed and all rows have been applied.
        If Not ValidarCamposIdentificacion(MsgErr) Then
            ResetStatus(True, MsgErr)
            Return False
        End If
        If Not XMLIdentificacion(XmlDTE, MsgErr, CadenaIdentificacion) Then
            ResetStatus(True, MsgErr)
            Return False
        End If

        Return True
    End Function

    '********************************************* Creación de compras*********************************************
    Public Function DatosCompras(ByRef MsgErr As String, ByRef cadenaCompras As String) As Boolean

        Dim cmd As New SqlClient.SqlCommand
        Dim xmllect2 As SqlClient.SqlDataReader
        Dim CadenaTodo As String
        Dim oCamposAtCompras As String = ""

        ' The repository fills the select list for the purchase table; the third argument is not
        ' used for purchases.
        oRepAT.GetCollCamposTablaDestino(oCamposAtCompras, "ATCompras", "")

        Dim xsql2 As String = "select " & oCamposAtCompras & " from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "AtCompras detalleCompras left join " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "AtComprasAir detalleAir on detalleCompras.idCompras = detalleAir.idcompras"

        xsql2 &= " Where Empresa='$EMPRESA$'"
        ' FOR XML AUTO, ELEMENTS nests each row's joined detalleAir elements inside its
        ' detalleCompras element, ordered by purchase id.
        xsql2 &= " order by detalleCompras.idCompras for xml auto,elements"

        xsql2 = xsql2.Replace("$EMPRESA$", Replace(TEmpresa, "'", "''"))

        ' Unlike the identification step, a failure while executing the query is not caught here
        ' and ends in the catch of GenerarXml.
        xmllect2 = _oDAL.ExecDataReader(xsql2, CommandType.Text)

        Dim Resp As Boolean = True
        Try
            If xmllect2.Read Then
                While Resp
                    ' The FOR XML result can arrive split over several rows, so each row's first
                    ' column is appended in order to rebuild one string; with no rows CadenaTodo
                    ' stays Nothing and the section is an empty compras element.
                    CadenaTodo &= xmllect2.Item(0)
                    If Not xmllect2.Read Then Resp = False
                End While
            End If
        Catch ex As Exception
            MsgErr = ex.Message
            xmllect2.Close()
            ResetStatus(True, MsgErr)
            Return False
        End Try
        xmllect2.Close()
        Dim sCadenaCompras As String = "<compras>" & CadenaTodo & "</compras>"

        ' Opens an air wrapper right after MontoTituloGratuito and closes it at the end of each
        ' purchase, so everything after that element, the detalleAir children, ends up inside air.
        sCadenaCompras = Replace(sCadenaCompras, "</MontoTituloGratuito>", "</MontoTituloGratuito><air>")
        sCadenaCompras = Replace(sCadenaCompras, "</detalleCompras>", "</air></detalleCompras>")
        ' A purchase without retention lines gets an empty detalleAir from the left join; for
        ' example "<air><detalleAir/></air>" becomes "<air></air>".
        sCadenaCompras = Replace(sCadenaCompras, "<air><detalleAir/></air>", "<air></air>")

        ' Parsing here makes a malformed fragment throw out of this method rather than return
        ' False.
        XmlDTE.LoadXml(sCadenaCompras)

        ' Moves the air wrapper within each purchase before the text is taken; it reports failures
        ' only through Status.
        ArmarXMLCompras(XmlDTE)

        ' OuterXml of the whole document is the compras element, since that element is its root.
        cadenaCompras = XmlDTE.OuterXml

        Return True
    End Function

    '********************************************* Creación de ventas*********************************************
    Public Function DatosVentas(ByRef MsgErr As String, ByRef cadenaVentas As String) As Boolean

        Dim cmd As New SqlClient.SqlCommand
        Dim daxml As SqlClient.SqlDataAdapter
        Dim iResp As Integer
        Dim xmllect As SqlClient.SqlDataReader
        Dim CadenaTodo As String
        Dim oCamposAtVentas As String = ""
        Dim oGroupByFields As String = ""

        ' The repository fills both the select list and, when it gives one, a group by list for
        ' sales.
        oRepAT.GetCollCamposTablaDestino(oCamposAtVentas, "ATVentas", oGroupByFields)


        Dim xsql As String = "select " & oCamposAtVentas & " from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "AtVentas detalleVentas "

        xsql = xsql & " Where Empresa='$EMPRESA$'"

        ' Without grouping rows are ordered by sale id; with grouping no order by clause is added.
        If oGroupByFields.Length = 0 Then
            xsql = xsql & " order by detalleventas.idVentas"
        Else
            xsql = xsql & " Group By " & oGroupByFields
        End If

        xsql &= " for xml auto,elements"

        xsql = xsql.Replace("$EMPRESA$", Replace(TEmpresa, "'", "''"))

        xmllect = _oDAL.ExecDataReader(xsql, CommandType.Text)

        Dim Resp As Boolean = True
        Try
            If xmllect.Read Then
                While Resp
                    ' Rebuilds the FOR XML output from its row chunks, as in the purchase step.
                    CadenaTodo &= xmllect.Item(0)
                    If Not xmllect.Read Then Resp = False
                End While
            End If
        Catch ex As Exception
            MsgErr = ex.Message
            xmllect.Close()
            ResetStatus(True, MsgErr)
            Return False
        End Try
        xmllect.Close()
        Dim sCadenaVentas As String = "<ventas>" & CadenaTodo & "</ventas>"

        ' For sales, the air wrapper opens after </retPresuntiva>, which uses the same replace
        ' order as purchases; it closes only where it opened, so a specification without
        ' retPresuntiva gives no air element.
        If InStr(sCadenaVentas, "</retPresuntiva>") > 0 Then
            sCadenaVentas = Replace(sCadenaVentas, "</retPresuntiva>", "</retPresuntiva><air>")
            sCadenaVentas = Replace(sCadenaVentas, "</detalleVentas>", "</air></detalleVentas>")
        End If
        sCadenaVentas = Replace(sCadenaVentas, "<air><detalleAir/></air>", "<air></air>")

        XmlDTE.LoadXml(sCadenaVentas)
        cadenaVentas = XmlDTE.OuterXml

        Return True
    End Function

    '************************************************ Creacion de Importaciones ************************************************************
    Public Function DatosImportacion(ByRef MsgErr As String, ByRef cadenaImportacion As String) As Boolean

        Dim cmd As New SqlClient.SqlCommand
        Dim daxml As SqlClient.SqlDataAdapter
        Dim iResp As Integer
        Dim xmllect As SqlClient.SqlDataReader
        Dim CadenaTodo As String
        Dim sql As String = "select * from " & _
        IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "Atimportacion detalleImportaciones left join " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "AtimportacionAir detalleAir on detalleimportaciones.idImportacion = detalleAir.idImportacion"

        ' The company filter names the import table explicitly because both joined tables are
        ' selected with all columns.
        sql &= " Where detalleImportaciones.Empresa='" & Replace(TEmpresa, "'", "''") & "'"
        sql &= " order by detalleimportaciones.idImportacion for xml auto,elements"

        xmllect = _oDAL.ExecDataReader(sql, CommandType.Text)
        Dim Resp As Boolean = True

        Try
            If xmllect.Read Then
                While Resp
                    CadenaTodo &= xmllect.Item(0)
                    If Not xmllect.Read Then Resp = False
                End While
            End If
        Catch ex As Exception
            MsgErr = ex.Message
            xmllect.Close()
            ResetStatus(True, MsgErr)
            Return False
        End Try
        xmllect.Close()
        Dim sCadenaImportacion As String = "<importaciones>" & CadenaTodo & "</importaciones>"

        ' Same wrapping as purchases, but the air element opens after montoIce and closes before
        ' the end of each import.
        sCadenaImportacion = Replace(sCadenaImportacion, "</montoIce>", "</montoIce><air>")
        sCadenaImportacion = Replace(sCadenaImportacion, "</detalleImportaciones>", "</air></detalleImportaciones>")
        sCadenaImportacion = Replace(sCadenaImportacion, "<air><detalleAir/></air>", "<air></air>")

        XmlDTE.LoadXml(sCadenaImportacion)
        cadenaImportacion = XmlDTE.OuterXml

        Return True
    End Function

    '************************************************ Creación de Exportaciones *************************************************************
    Public Function DatosExportacion(ByRef MsgErr As String, ByRef cadenaExportacion As String) As Boolean

        Dim cmd As New SqlClient.SqlCommand
        Dim daxml As SqlClient.SqlDataAdapter
        Dim iResp As Integer
        Dim xmllect As SqlClient.SqlDataReader
        Dim CadenaTodo As String
        Dim sql As String = "select * from " & _
        IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "Atexportacion detalleExportaciones "

        sql &= " Where detalleExportaciones.Empresa='" & Replace(TEmpresa, "'", "''") & "'"
        sql &= " order by detalleexportaciones.idExportacion for xml auto,elements"
        xmllect = _oDAL.ExecDataReader(sql, CommandType.Text)
        Dim Resp As Boolean = True
        Try
            If xmllect.Read Then
                While Resp
                    CadenaTodo &= xmllect.Item(0)
                    If Not xmllect.Read Then Resp = False
                End While
            End If
        Catch ex As Exception
            MsgErr = ex.Message
            xmllect.Close()
            ResetStatus(True, MsgErr)
            Return False
        End Try
        xmllect.Close()
        Dim sCadenaExportacion As String = "<exportaciones>" & CadenaTodo & "</exportaciones>"
        XmlDTE.LoadXml(sCadenaExportacion)
        cadenaExportacion = XmlDTE.OuterXml
        Return True
    End Function


    ''' <summary>
    ''' Builds the identification elements as text and appends them to the ByRef string; GenerarXml
    ''' passes an unset string, so the result is only this call's elements.
    ''' </summary>
    Public Function XMLIdentificacion(ByVal XmlDte As XmlDocument, ByRef MsgErr As String, ByRef cadenaIdentificacion As String) As Boolean

        Try

            ' Values are escaped before they are concatenated, so an ampersand or an angle
            ' bracket in any of them stays text for the LoadXml in GenerarXml.
            cadenaIdentificacion &= "<numeroRuc>" & System.Security.SecurityElement.Escape(RucInformante) & "</numeroRuc>"
            cadenaIdentificacion &= "<razonSocial>" & System.Security.SecurityElement.Escape(RazonSocial) & "</razonSocial>"
            cadenaIdentificacion &= "<direccionMatriz>" & System.Security.SecurityElement.Escape(Direccion) & "</direccionMatriz>"
            cadenaIdentificacion &= "<telefono>" & System.Security.SecurityElement.Escape(Telefono) & "</telefono>"
            cadenaIdentificacion &= "<fax>" & System.Security.SecurityElement.Escape(fax) & "</fax>"
            cadenaIdentificacion &= "<email>" & System.Security.SecurityElement.Escape(Email) & "</email>"
            ' The representative id type is always written as "C".
            cadenaIdentificacion &= "<tpIdRepre>C</tpIdRepre>"
            cadenaIdentificacion &= "<idRepre>" & System.Security.SecurityElement.Escape(idRepLegal) & "</idRepre>"
            cadenaIdentificacion &= "<rucContador>" & System.Security.SecurityElement.Escape(RucContador) & "</rucContador>"
            ' The period is the one that SetConfig was given.
            cadenaIdentificacion &= "<anio>" & AnoInformado & "</anio>"
            cadenaIdentificacion &= "<mes>" & MesInformado & "</mes>"


            MsgErr = ""
            Return True
        Catch ex As Exception
            MsgErr = "Error al agregar datos de identificación - " & ex.Message
            ResetStatus(True, MsgErr)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks seven fields in a fixed order and reports only the first that is empty; in VB a field
    ''' never set is Nothing, which also compares equal to "", so it counts as missing.
    ''' </summary>
    Public Function ValidarCamposIdentificacion(ByRef MsgErr As String) As Boolean
        ResetStatus()
        Try
            If RucInformante = "" Then
                MsgErr = " No se encuentra EL RUC INFORMANTE "
                ResetStatus(True, MsgErr)
                Return False
            End If
            If RazonSocial = "" Then
                MsgErr = " No se encuentra razon social "
                ResetStatus(True, MsgErr)
                Return False
            End If
            If Direccion = "" Then
                MsgErr = " No se encuentra la direccion matriz "
                ResetStatus(True, MsgErr)
                Return False
            End If
            If Telefono = "" Then
                MsgErr = " No se encuentra el telefono "
                ResetStatus(True, MsgErr)
                Return False
            End If
            If Email = "" Then
                MsgErr = " No se encuentra el email "
                ResetStatus(True, MsgErr)
                Return False
            End If
            If idRepLegal = "" Then
                MsgErr = " No se encuentra la Identificación del Representante Legal "
                ResetStatus(True, MsgErr)
                Return False
            End If
            If RucContador = "" Then
                MsgErr = " No se encuentra la identificación del RUC del contador "
                ResetStatus(True, MsgErr)
                Return False
            End If

            MsgErr = ""
            Return True
        Catch Ex As Exception
            MsgErr = "Error al ValidarCamposIdentificacion - " & Ex.Message
            ResetStatus(True, MsgErr)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Relocates each purchase's air elements so they sit right after valorRetServicios.
    ''' </summary>
    Private Sub ArmarXMLCompras(ByRef XMLAux1 As XmlDocument)
        Dim xlsCompras As XmlNodeList
        Dim xNode As XmlNode
        Dim documentoCompras As XmlNode
        Dim airCompras As XmlNode
        Dim nsmg As XmlNamespaceManager
        Dim nodesFuera As XmlNodeList
        Dim node As XmlNode

        ResetStatus()

        Try

            ' The manager registers an iva prefix, but the XPath names used below have no prefix,
            ' so they match elements without a namespace, as produced by the purchase step.
            nsmg = New XmlNamespaceManager(XMLAux1.NameTable)
            nsmg.AddNamespace("iva", "http://www.sii.cl/SiiDte")

            ' On the document built by DatosCompras this selects the single root compras element.
            xlsCompras = XMLAux1.SelectNodes("compras")

            For Each xNode In xlsCompras

                nodesFuera = xNode.SelectNodes("detalleCompras", nsmg)

                For Each documentoCompras In nodesFuera
                    ' The list is taken before removal so the removed nodes can still be inserted
                    ' again afterwards.
                    Dim nodesDentro As XmlNodeList = documentoCompras.SelectNodes("air", nsmg)
                    For Each airCompras In nodesDentro
                        node = documentoCompras.RemoveChild(airCompras)
                    Next

                    ' When a purchase has no valorRetServicios child, its air elements stay
                    ' removed and are lost from the output.
                    node = documentoCompras.SelectSingleNode("valorRetServicios", nsmg)

                    If Not IsNothing(node) Then
                        For Each airCompras In nodesDentro
                            ' Each node is inserted directly after valorRetServicios, so several
                            ' air elements end in reverse order: A then B becomes
                            ' valorRetServicios, B, A.
                            documentoCompras.InsertAfter(airCompras, node)
                        Next
                    End If

                Next

            Next
        Catch ex As Exception
            ' The error is only recorded in Status; DatosCompras continues and returns True.
            ResetStatus(True, ex.Message)
        End Try


    End Sub

End Class
