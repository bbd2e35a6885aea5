' Runs a Windows Forms screen that moves commercial documents between files and the database
' through welreLix.InyectaDocumento_Core, in one of three modes: import (CSV, XML or Excel
' inventory), export of a single document to CSV, and an analysis update from Excel. On load it
' logs on through ElvavelConexion and copies the company, user, connection string and timeout into
' fields that every later core object is built from. It then reads company configuration and fills
' the system list. If the first command-line argument is "true", it reads folder paths from
' Directorios.xml, injects every CSV in the source folder, moves each file with its result log to
' an OK or error folder, and closes. Otherwise each action starts from the Inyectar button, which
' checks the chosen mode and file before calling the matching routine.
#Region "Librerias"

Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DraviFen.Comunes
Imports DraviFen.Servicios
Imports welreLix
Imports System.Xml
Imports System.Reflection
Imports System.Drawing.Printing
Imports System.IO
Imports SYSADEX.Framework
Imports SYSADEX
Imports SYSADEX.Framework.Windows

#End Region


Public Class FrmInyecta

#Region "Declaraciones Formulario"

    ''' <summary>
    ''' Holds the status code of the logon and of the config read; the processing routines declare
    ''' their own local lResults, so their codes do not reach this field.
    ''' </summary>
    Private lResults As Integer
    Private oConexion As SqlConnection
    Private oTabGenMoneda As TGenTabCod
    Private oTabConfigEmpresa As TGenTabCod
    ''' <summary>
    ''' Caption used for every message box this form shows.
    ''' </summary>
    Private gTitleMsg As String = "Inyección de documentos Comerciales"
    Private oLogin As ElvavelConexion
    Private gEmpresa As String
    Private gCodigoUsuario As String
    Private gNombreEmpresa As String
    ''' <summary>
    ''' Connection string taken from the logon; every core object, SQL connection and lookup in the
    ''' form is built from it.
    ''' </summary>
    Private gStrConexion As String
    ''' <summary>
    ''' Kept as text because the logon exposes it that way; InitializeParameters converts it with
    ''' CInt, which throws if it is not numeric.
    ''' </summary>
    Private gTimeOut As String
    Public oCollComprobante As Collection = Nothing

    'Variables Declaradas en el Formulario para ser extendidas a todos los metodos
    Dim InyectaRendicion As welreLix.InyectaDocumento_Core
    ''' <summary>
    ''' Upper-cased last three characters of the chosen file name; decides between the CSV and XML
    ''' core methods. It stays as set by the last file dialog until the batch run forces "CSV".
    ''' </summary>
    Dim Extencion As String = ""
    ''' <summary>
    ''' Folder of the running assembly; AyudaTopico looks for the help file here.
    ''' </summary>
    Public dirActual As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    ''' <summary>
    ''' Full paths of the files found by Loaddocumentos; it grows on every call and is never
    ''' cleared.
    ''' </summary>
    Public ListRutas As New List(Of String)
    ''' <summary>
    ''' Bare file names in the same order as ListRutas; the batch loop walks this list and rebuilds
    ''' paths from RutaOrigen.
    ''' </summary>
    Public ListaFile As New List(Of String)
    Public XMLRutas As New XmlDocument()
    Public NodoRutas As XmlNode
    Public NodoRuta As XmlNode = Nothing
    Public RutaOrigen As String
    Public RutaOk As String
    Public RutaError As String
    ''' <summary>
    ''' First command-line argument, or Nothing when none is given; only the text "true" (any case)
    ''' starts the unattended run.
    ''' </summary>
    Public Automatico As String
    ''' <summary>
    ''' Sent to the logon and shown in the About box.
    ''' </summary>
    Public version As String = "7.12"


#End Region

    ''' <summary>
    ''' Shared so one skin helper serves the form; it must exist before the first Paint, which is
    ''' why the constructor creates it.
    ''' </summary>
    Private Shared oCambioFacing As cambioFacingCore
    ''' <summary>
    ''' Shared flag that lets CambioSkin run once per process, not on every repaint.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True

    ''' <summary>
    ''' Binds to the ANSI HtmlHelp entry point of hhctrl.ocx so the .chm help can be opened without
    ''' a managed help API.
    ''' </summary>
    Private Declare Ansi Function HTMLHelp_BaseCall Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer

    ''' <summary>
    ''' Paint fires often, so the skin is applied here but guarded by bCambiarSkin inside
    ''' CambioSkin.
    ''' </summary>
    Private Sub FrmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        CambioSkin()
    End Sub

    Private Sub IniciarSkin()
        oCambioFacing = New cambioFacingCore()
        oCambioFacing.Init(Me)
    End Sub

    Private Sub CambioSkin()
        ' The flag is cleared before the work, so a repaint raised while the skin is applied does
        ' not apply it again.
        If bCambiarSkin = False Then Exit Sub
        bCambiarSkin = False

        Dim ruta As String = ""

        ' Applies a white background with an empty resource path and no extra argument.
        oCambioFacing.setFacingWinForm(System.Drawing.Color.White, ruta, Nothing)
    End Sub


#Region "Inicializaciones del Formulario"

#Region "Inicializaciones de declaraciones"

    ' instancia Propia 
    Private Shared m_vb6FormDefInstance As FrmInyecta
    ''' <summary>
    ''' Set only while DefInstance is creating a form, so the constructor knows to register that
    ''' object as the default instance.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    ' instancia por defecto
    Public Shared Property DefInstance() As FrmInyecta
        Get
            ' A disposed form is replaced by a new one, so callers never get a closed window
            ' through this property.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New FrmInyecta()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As FrmInyecta)
            m_vb6FormDefInstance = Value
        End Set
    End Property

#End Region

    Private Sub FrmInyecta_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Inicializacion()
    End Sub

    ''' <summary>
    ''' Returns 1 after a good logon and 2 when the user cancels or any exception occurs;
    ''' Inicializacion ends the process on 2.
    ''' </summary>
    Private Function SetConecction() As Long
        Try
            Dim gMessageLogon As String = ""

            oLogin = New ElvavelConexion
            ' gMessageLogon is passed for the logon to fill; its content is not read afterwards.
            lResults = oLogin.Logon("COMERCIAL", "INYECTADOCUMENTO ", version, gMessageLogon)
            If lResults = Results.Cancel Then Return 2

            ' These values feed every database object the form creates, so nothing may use them
            ' before this block runs.
            With oLogin
                gEmpresa = .CodigoEmpresa
                gCodigoUsuario = .CodigoUsuario
                gNombreEmpresa = .NombreEmpresa
                gStrConexion = .StringConexion
                gTimeOut = .TimeOut
            End With

            Return 1

        Catch ex As Exception
            MessageBox.Show(ex.Message, gTitleMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 2
        End Try
    End Function

    Private Sub Inicializacion()

        lResults = SetConecction()
        ' On cancel the process ends here. If the logon throws, SetConecction shows the message
        ' and also returns 2, so the process ends as well.
        If lResults = 2 Then End

        ' Panel 0 holds status text, panel 1 the user code and panel 2 the company name; the
        ' "Inicializando..." text is cleared right away.
        sta.Panels(0).Text = "Inicializando..."
        sta.Panels(1).Text = gCodigoUsuario
        sta.Panels(2).Text = gNombreEmpresa
        sta.Panels(0).Text = ""

        ' Order matters: the connection fields from SetConecction must be set before the config
        ' read and the system list query.
        InitializeParameters()
        InicializaObjetos()

        If My.Application.CommandLineArgs.Count > 0 Then Automatico = My.Application.CommandLineArgs(0)

        ' UCase of Nothing yields an empty string, so a start with no arguments takes the
        ' interactive branch.
        If UCase(Automatico) = "TRUE" Then
            'Aqui cargamos todo lo que contiene el directorio de origen
            loadArchivos()
            'AqUi ejecutamos el proceso
            Call InyectaDocumentoBat()
            ' Closing right after the batch means an unattended run never waits for user input.
            Me.Close()
        Else
            sta.Panels(0).Text = ""
        End If

    End Sub

    Private Sub InitializeParameters()

        Dim gMessage As String = ""

        ' Loads every CONFIG.EMPRESA code ("%") for the company; a Read result of 0 is reported as
        ' missing company parameters.
        oTabConfigEmpresa = New TGenTabCod(gEmpresa, "CONFIG.EMPRESA", "%", gStrConexion, CInt(gTimeOut))
        lResults = oTabConfigEmpresa.Read()
        If lResults = 0 Then gMessage &= "- No existe definición de parámetros de Empresa." & ControlChars.CrLf

        ' Messages are collected first and shown once, so more checks could add lines to the same
        ' box.
        If gMessage <> "" Then MessageBox.Show(gMessage, gTitleMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Dim pais As String
        ' Its real effect is on the form: VerificaPais shows the analysis option for some
        ' countries.
        pais = VerificaPais()

    End Sub

    ''' <summary>
    ''' Reads the company's PAIS code from gen_tabcod and makes rdbAnalisis visible when it is PERU,
    ''' PERÚ or ECUADOR. The text is upper-cased first, so "Peru" also matches.
    ''' </summary>
    Private Function VerificaPais() As String

        Dim strSQL As String = "select texto from gen_tabcod where empresa=@Empresa and  tipo='config.empresa' and codigo='PAIS' "
        Dim gPais As String

        Dim VUConexion As New SqlConnection(gStrConexion)
        VUConexion.Open()

        Dim vComando As New SqlCommand(strSQL, VUConexion)
        vComando.CommandText = strSQL
        ' If(gEmpresa, "") sends an empty string rather than Nothing when no company code is set.
        vComando.Parameters.AddWithValue("@Empresa", If(gEmpresa, ""))
        Dim vDataReader As SqlDataReader = vComando.ExecuteReader

        ' With no row, gPais stays Nothing, and Nothing compared to a string in VB equals only "",
        ' so the option stays hidden.
        If vDataReader IsNot Nothing AndAlso vDataReader.HasRows Then
            If vDataReader.Read Then
                gPais = UCase(vDataReader.Item(0).ToString)
            End If
        End If

        ' The reader is closed before the connection because the connection stays busy while a
        ' reader is open.
        vDataReader.Close()
        vComando.Dispose()
        VUConexion.Close()
        If gPais = "PERU" Or gPais = "PERÚ" Or gPais = "ECUADOR" Then
            rdbAnalisis.Visible = True
        End If

    End Function

    ''' <summary>
    ''' Lists the files matching a wildcard path with the VB Dir function. The first call takes the
    ''' pattern; each later Dir() with no argument returns the next match, and "" ends the loop. For
    ''' "C:\In\*.csv" with a.csv and b.csv, ListRutas gets "C:\In\a.csv" and "C:\In\b.csv" and
    ''' ListaFile gets "a.csv" and "b.csv".
    ''' </summary>
    Public Function Loaddocumentos(ByRef rutaArchivo As String) As List(Of String)
        'Esta rutina obtiene los nombres de los archivos a cargar

        Dim varArchivo As String
        varArchivo = rutaArchivo
        varArchivo = Dir(varArchivo)

        Do While varArchivo <> ""
            ' GetDirectoryName drops the wildcard part, so the folder is rebuilt from the pattern
            ' rather than taken from Dir's result, which is only a name.
            ListRutas.Add(Path.GetDirectoryName(rutaArchivo) & "\" & varArchivo)
            ListaFile.Add(varArchivo)
            varArchivo = Dir()
        Loop

        Return ListRutas

    End Function

    ''' <summary>
    ''' Reads the source, OK and error folder paths from Directorios.xml in the application base
    ''' folder, then collects the source folder's CSV files. The root element must be "Directorios"
    ''' with DIRECTORIOORIGEN, DIRECTORIOOK and DIRECTORIOERROR children; a missing one makes
    ''' SelectSingleNode return Nothing, and reading InnerText then throws.
    ''' </summary>
    Private Function loadArchivos()

        XMLRutas.Load(System.AppDomain.CurrentDomain.BaseDirectory() & "Directorios.xml")
        NodoRutas = XMLRutas.SelectSingleNode("Directorios")
        RutaOrigen = NodoRutas.SelectSingleNode("DIRECTORIOORIGEN").InnerText
        RutaOk = NodoRutas.SelectSingleNode("DIRECTORIOOK").InnerText
        RutaError = NodoRutas.SelectSingleNode("DIRECTORIOERROR").InnerText
        ' Only .csv files are picked up, which is why InyectaDocumentoBat sets Extencion to "CSV".
        Loaddocumentos(RutaOrigen & "\*.csv")

    End Function

    Private Sub InicializaObjetos()

        ' Index 0 is the default separator, so the batch run, which never shows the form's
        ' controls to a user, still has one selected.
        cmbSeparador.SelectedIndex = 0

        cboSistema.Items.Clear()
        ' The blank first item lets the user clear the system choice.
        cboSistema.Items.Add("")

        Dim CartaRteInvDet As New welreLix.InyectaDocumento_Core(gEmpresa, gStrConexion, gTimeOut, gCodigoUsuario)
        Dim dtSistemas As New DataTable
        dtSistemas = CartaRteInvDet.getSistemas()
        For i As Integer = 0 To dtSistemas.Rows.Count - 1
            ' Only the first column of each returned row is shown.
            cboSistema.Items.Add(dtSistemas.Rows(i).ItemArray(0))
        Next
    End Sub

#End Region


    ''' <summary>
    ''' Sends the chosen Excel file to the core's UpdateAnalisisE, then writes its MensajeProceso to
    ''' Log.txt in the application folder. An old Log.txt is deleted first, so the file holds only
    ''' this run. Any exception is shown as a message, and the log menu stays disabled because the
    ''' line that enables it is not reached.
    ''' </summary>
    Private Sub UpdateAnalisisE()
        Try
            ResultadoProceso.Text = ""

            InyectaRendicion = New welreLix.InyectaDocumento_Core(gEmpresa, gStrConexion, gTimeOut, gCodigoUsuario)
            InyectaRendicion.MensajeProceso = ""
            Dim JuicioProceso As Boolean = InyectaRendicion.UpdateAnalisisE(txtArchivo.Text)

            ResultadoProceso.Text = InyectaRendicion.MensajeProceso
            Dim rutaArchivoLog As String = My.Application.Info.DirectoryPath & "\Log.txt"

            If System.IO.File.Exists(rutaArchivoLog) Then System.IO.File.Delete(rutaArchivoLog)
            Dim objWriter As StreamWriter
            objWriter = System.IO.File.CreateText(rutaArchivoLog)
            ' The header carries today's date, then a blank line, then the core's message text.
            objWriter.Write("            RESULTADO PROCESAMIENTO ARCHIVO  " & Now.Date & vbCrLf & vbCrLf & InyectaRendicion.MensajeProceso)
            objWriter.Close()

            ' Cleared after it is written, so the form no longer holds this run's text in the core
            ' object.
            InyectaRendicion.MensajeProceso = ""
            MsgBox("Procesamiento finalizado, revise archivo log", vbInformation, gTitleMsg)
            Mnu_VerLog.Enabled = True
        Catch ex As Exception
            MsgBox("El proceso a generado el siguiente problema " & vbCrLf & ex.Message, vbInformation, gTitleMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the interactive import in three stages on the core object: validate, build (Arma...),
    ''' then save (GrabaDocumentos). Each stage returns 1 to continue. For validation, 0 means the
    ''' file's content has problems and any other value means an error. CSV and XML documents use
    ''' the separator-aware methods; inventory files use the ValidaArchivoInventario path.
    ''' </summary>
    Private Sub InyectaDocumentos()
        Dim lResults As Integer
        Dim separador As String
        separador = ""
        InyectaRendicion = New welreLix.InyectaDocumento_Core(gEmpresa, gStrConexion, gTimeOut, gCodigoUsuario)
        Dim sSeparador As String
        ' The separator is only read for document imports; inventory calls take no separator, and
        ' an unmatched choice leaves it as "".
        If rdbDocumentos.Checked Then
            sSeparador = cmbSeparador.SelectedItem.ToString()
            If sSeparador = "(Coma)" Then
                separador = ","
            ElseIf sSeparador = "(Punto y Coma)" Then
                separador = ";"
            End If
        End If


        If rdbDocumentos.Checked = True Then
            ' Extencion comes from cmdAbrir_Click; any value other than "CSV" goes to the XML
            ' methods, which still receive the separator.
            If Extencion = "CSV" Then
                lResults = InyectaRendicion.ValidaDocumentos(Me.txtArchivo.Text, separador)
            Else
                lResults = InyectaRendicion.ValidaDocumentosxml(Me.txtArchivo.Text, separador)
            End If
        Else
            lResults = InyectaRendicion.ValidaArchivoInventario(Me.txtArchivo.Text)
        End If

        If lResults = 1 Then

            sta.Panels(0).Text = "Creando documentos..."
            ' Pumps messages so the status text paints before the long build step blocks the UI
            ' thread.
            Me.DoEvents()

            If rdbDocumentos.Checked = True Then
                If (Extencion = "CSV") Then
                    lResults = InyectaRendicion.ArmaDocumentos(Me.txtArchivo.Text, separador)
                Else
                    lResults = InyectaRendicion.ArmaDocumentosxml(Me.txtArchivo.Text, separador)
                End If
            Else
                lResults = InyectaRendicion.ArmaDocumentoInventario(Me.txtArchivo.Text)
            End If

            If lResults = 1 Then
                sta.Panels(0).Text = "Grabando documentos..."
                Me.DoEvents()
                ' Saving only happens after a full validation and build both returned 1, so a bad
                ' file never reaches GrabaDocumentos.
                lResults = InyectaRendicion.GrabaDocumentos()
                sta.Panels(0).Text = ""

                If lResults = 1 Then
                    ResultadoProceso.Text = InyectaRendicion.MensajeProceso
                    MsgBox("Documentos inyectados correctamente, revise archivo log", vbInformation, gTitleMsg)
                    Mnu_VerLog.Enabled = True
                Else
                    sta.Panels(0).Text = ""
                    Me.DoEvents()
                    ResultadoProceso.Text = InyectaRendicion.MensajeProceso
                    MsgBox("Documentos no inyectados, revise archivo log", vbInformation, gTitleMsg)
                    Mnu_VerLog.Enabled = True
                End If

            Else
                sta.Panels(0).Text = ""
                Me.DoEvents()
                MsgBox("Error al crear Documentos", vbExclamation, gTitleMsg)
            End If

        ElseIf lResults = 0 Then
            sta.Panels(0).Text = ""
            Me.DoEvents()
            ResultadoProceso.Text = InyectaRendicion.MensajeProceso
            MsgBox("El archivo presenta problemas, revise archivo log", vbExclamation, gTitleMsg)
            Mnu_VerLog.Enabled = True
        Else
            sta.Panels(0).Text = ""
            Me.DoEvents()
            ResultadoProceso.Text = "Error al validar informacion a inyectar"
            MsgBox("Error al validar informacion a inyectar, revise archivo log", vbExclamation, gTitleMsg)
            Mnu_VerLog.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Unattended version of the import for every file in ListaFile: it builds and saves each CSV,
    ''' writes the core's message to a per-file .txt, then moves the CSV and its .txt to RutaOk on
    ''' success or RutaError on failure. The move uses overwrite set to True, so a file of the same
    ''' name already in the target folder is replaced. One core object serves all files in the loop.
    ''' </summary>
    Private Sub InyectaDocumentoBat()
        Dim lResults As Integer
        Dim separador As String = ""
        Dim NombreArchivoSinExtencion As String = ""
        Dim ArchivoOriginal As String = ""

        InyectaRendicion = New welreLix.InyectaDocumento_Core(gEmpresa, gStrConexion, gTimeOut, gCodigoUsuario)
        Dim sSeparador As String
        ' Uses whatever separator the combo holds; InicializaObjetos set index 0 before this runs.
        sSeparador = cmbSeparador.SelectedItem.ToString()
        If sSeparador = "(Coma)" Then
            separador = ","
        ElseIf sSeparador = "(Punto y Coma)" Then
            separador = ";"
        End If
        Extencion = "CSV"
        Dim indice As Integer = 0

        Do While indice < ListaFile.Count

            txtArchivo.Text = Automatico & "\" & ListaFile.Item(indice)

            txtArchivo.Text = RutaOrigen & "\" & ListaFile.Item(indice)
            ' Drops the last four characters to strip ".csv": "ventas.csv" gives "ventas", so the
            ' log is "<app folder>\ventas.txt".
            ArchivoOriginal = Strings.Left(ListaFile.Item(indice), ListaFile.Item(indice).Length - 4)
            NombreArchivoSinExtencion = My.Application.Info.DirectoryPath & "\" & ArchivoOriginal & ".txt"

            ' Removes a log left by an earlier run of the same file name before a new one is
            ' created.
            If System.IO.File.Exists(NombreArchivoSinExtencion) Then System.IO.File.Delete(NombreArchivoSinExtencion)

            Dim objWriter As StreamWriter = System.IO.File.CreateText(NombreArchivoSinExtencion)

            ' The result is set to 1 here, so the batch goes straight to building without the
            ' ValidaDocumentos call that InyectaDocumentos makes.
            lResults = 1
            If (lResults = 1) Then

                sta.Panels(0).Text = "Creando documentos..."
                Me.DoEvents()

                If (Extencion = "CSV") Then
                    lResults = InyectaRendicion.ArmaDocumentos(Me.txtArchivo.Text, separador)
                Else
                    lResults = InyectaRendicion.ArmaDocumentosxml(Me.txtArchivo.Text, separador)
                End If

                If lResults = 1 Then
                    sta.Panels(0).Text = "Grabando documentos..."
                    Me.DoEvents()
                    lResults = InyectaRendicion.GrabaDocumentos()
                    sta.Panels(0).Text = ""

                    If lResults = 1 Then
                        ResultadoProceso.Text = InyectaRendicion.MensajeProceso
                        objWriter.WriteLine(ResultadoProceso.Text)
                        ' The writer must be closed before MoveFile, or the open handle on the
                        ' .txt blocks the move.
                        objWriter.Close()
                        My.Computer.FileSystem.MoveFile(RutaOrigen & "\" & ListaFile.Item(indice), RutaOk & "\" & ListaFile.Item(indice), True)
                        My.Computer.FileSystem.MoveFile(NombreArchivoSinExtencion, RutaOk & "\" & ArchivoOriginal & ".txt", True)
                        Mnu_VerLog.Enabled = True
                    Else
                        sta.Panels(0).Text = ""
                        Me.DoEvents()
                        ResultadoProceso.Text = InyectaRendicion.MensajeProceso
                        objWriter.WriteLine(ResultadoProceso.Text)
                        objWriter.Close()
                        ' A save failure sends the source CSV and its log to the error folder, so
                        ' the same file is not picked up again on the next run.
                        My.Computer.FileSystem.MoveFile(RutaOrigen & "\" & ListaFile.Item(indice), RutaError & "\" & ListaFile.Item(indice), True)
                        My.Computer.FileSystem.MoveFile(NombreArchivoSinExtencion, RutaError & "\" & ArchivoOriginal & ".txt", True)

                        Mnu_VerLog.Enabled = True
                    End If

                Else
                    sta.Panels(0).Text = ""
                    Me.DoEvents()
                    ' When building fails, only a fixed line is written, not the core's
                    ' MensajeProceso.
                    objWriter.WriteLine("Error al crear Documentos")
                    objWriter.Close()
                    My.Computer.FileSystem.MoveFile(RutaOrigen & "\" & ListaFile.Item(indice), RutaError & "\" & ListaFile.Item(indice), True)
                    My.Computer.FileSystem.MoveFile(NombreArchivoSinExtencion, RutaError & "\" & ArchivoOriginal & ".txt", True)
                End If

            ElseIf lResults = 0 Then
                sta.Panels(0).Text = ""
                Me.DoEvents()
                ResultadoProceso.Text = InyectaRendicion.MensajeProceso
                objWriter.WriteLine(ResultadoProceso.Text)
                objWriter.Close()
                My.Computer.FileSystem.MoveFile(RutaOrigen & "\" & ListaFile.Item(indice), RutaError & "\" & ListaFile.Item(indice), True)
                My.Computer.FileSystem.MoveFile(NombreArchivoSinExtencion, RutaError & "\" & ArchivoOriginal & ".txt", True)
                Mnu_VerLog.Enabled = True
            Else
                sta.Panels(0).Text = ""
                Me.DoEvents()
                ResultadoProceso.Text = "Error al validar informacion a inyectar"
                objWriter.WriteLine(ResultadoProceso.Text)
                objWriter.Close()
                My.Computer.FileSystem.MoveFile(RutaOrigen & "\" & ListaFile.Item(indice), RutaError & "\" & ListaFile.Item(indice), True)
                My.Computer.FileSystem.MoveFile(NombreArchivoSinExtencion, RutaError & "\" & ArchivoOriginal & ".txt", True)
            End If
            ' The index moves on whatever the outcome, so one bad file does not stop the others.
            indice += 1
        Loop
    End Sub

    ''' <summary>
    ''' Exports one document to a CSV: the core looks it up by the type text and the Tag of
    ''' txtNumeroDocto, which btnbuscarnro_Click fills with the correlativo. It then writes the CSV
    ''' to the path in txtArchivo with the chosen separator. GetDocumento returns 1 when found, and
    ''' 0 when the document does not exist or is not current.
    ''' </summary>
    Private Sub ExportarDocumento()
        Dim lResults As Integer
        Dim separador As String
        separador = ""

        Dim cartadocto As New welreLix.InyectaDocumento_Core(gEmpresa, gStrConexion, gTimeOut, gCodigoUsuario)

        Dim sSeparador As String
        sSeparador = cmbSeparador.SelectedItem.ToString()
        If sSeparador = "(Coma)" Then
            separador = ","
        ElseIf sSeparador = "(Punto y Coma)" Then
            separador = ";"
        End If

        Try
        Catch ex As Exception

        End Try

        sta.Panels(0).Text = "Buscando Documento..."
        Me.DoEvents()

        ' CStr of an empty Tag gives "", which happens if the number was typed rather than picked
        ' through the search button.
        lResults = cartadocto.GetDocumento(Me.cboTipoDocto.Text, CStr(Me.txtNumeroDocto.Tag))
        If lResults = 1 Then
            sta.Panels(0).Text = "Armando Archivo..."
            Me.DoEvents()
            lResults = cartadocto.DocumentoToCSV(Me.txtArchivo.Text, separador)
            sta.Panels(0).Text = ""
            If lResults = 1 Then
                ResultadoProceso.Text = cartadocto.MensajeProceso
                MsgBox("Documento exportado correctamente", vbInformation, gTitleMsg)
                Mnu_VerLog.Enabled = True
            Else
                sta.Panels(0).Text = ""
                Me.DoEvents()
                ResultadoProceso.Text = cartadocto.MensajeProceso
                MsgBox("Documento no exportado", vbInformation, gTitleMsg)
                Mnu_VerLog.Enabled = True
            End If


        ElseIf lResults = 0 Then
            sta.Panels(0).Text = ""
            Me.DoEvents()
            MsgBox("documento no existe o no esta vigente", vbExclamation, gTitleMsg)
            ResultadoProceso.Text = "documento no existe o no esta vigente"
        Else
            sta.Panels(0).Text = ""
            Me.DoEvents()
            MsgBox("Error al exportar documento", vbExclamation, gTitleMsg)
            ResultadoProceso.Text = "Error al exportar documento"

        End If
    End Sub

    ''' <summary>
    ''' Calls Application.DoEvents ten times so queued paint and status messages are processed
    ''' before a long call runs; it does not wait for the core's work.
    ''' </summary>
    Private Sub DoEvents()
        For intCont As Integer = 1 To 10
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' In import or analysis mode it opens a file to read; otherwise, in export mode, it asks where
    ''' to save the CSV. The filter depends on the mode: Excel for inventory or analysis, CSV/XML
    ''' for document import.
    ''' </summary>
    Private Sub cmdAbrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbrir.Click

        If rdbImportar.Checked = True Or rdbAnalisis.Checked = True Then
            OpenFileDialog.InitialDirectory = My.Application.Info.DirectoryPath

            If rdbInventario.Checked = True Or rdbAnalisis.Checked = True Then
                OpenFileDialog.Filter = "xlsx Files (*.xlsx)|*.xlsx|xls Files (*.xls)|*.xls"
            Else
                OpenFileDialog.Filter = "Text Files (*.csv)|*.csv|XML Files (*.XML)|*.xml"
            End If
            OpenFileDialog.FilterIndex = 1

            OpenFileDialog.ShowDialog()
            ' A cancelled dialog returns the dialog's previous FileName, possibly "", and the text
            ' box takes that value.
            Me.txtArchivo.Text = OpenFileDialog.FileName

            If Trim(txtArchivo.Text) <> "" Then
                Me.ResultadoProceso.Text = ""
            End If
            ' The last three characters decide the type: "datos.xml" gives "XML" and "datos.xlsx"
            ' gives "LSX", which is not "CSV".
            Extencion = UCase(Microsoft.VisualBasic.Strings.Right(txtArchivo.Text, 3))
            If Extencion <> "CSV" Then
                ' Only disabled here; the separator is enabled again when the documents option is
                ' checked or export mode picks a file.
                cmbSeparador.Enabled = False
            End If
        Else
            SaveFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath

            SaveFileDialog1.Filter = "Text Files (*.csv)|*.csv"
            SaveFileDialog1.FilterIndex = 1

            SaveFileDialog1.ShowDialog()
            Me.txtArchivo.Text = SaveFileDialog1.FileName

            If Trim(txtArchivo.Text) <> "" Then
                Me.ResultadoProceso.Text = ""
            End If
            Extencion = UCase(Microsoft.VisualBasic.Strings.Right(txtArchivo.Text, 3))
            cmbSeparador.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Entry point for every action: it checks the mode's inputs, calls the matching routine, and
    ''' puts the wait cursor back at the end. The log menu is disabled first, so it only turns on
    ''' again when a routine reaches its result.
    ''' </summary>
    Private Sub CmdInyectar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInyectar.Click
        Mnu_VerLog.Enabled = False

        Me.Cursor = Cursors.WaitCursor

        If rdbImportar.Checked = True Then

            If Trim(txtArchivo.Text) = "" Then
                MessageBox.Show("Debe seleccionar el archivo a inyectar ", Me.gTitleMsg, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Me.ResultadoProceso.Text = "Debe seleccionar el archivo a inyectar..."
                Me.Cursor = Cursors.Default
                Exit Sub
            ElseIf (UCase(Microsoft.VisualBasic.Strings.Right(txtArchivo.Text, 3)) = "CSV" Or UCase(Microsoft.VisualBasic.Strings.Right(txtArchivo.Text, 3)) = "XML") And rdbInventario.Checked Then
                MessageBox.Show("El archivo no corresponde al tipo de Inyección", Me.gTitleMsg, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Me.ResultadoProceso.Text = "El archivo no corresponde al tipo de Inyección..."
                Me.Cursor = Cursors.Default
                Exit Sub
            ElseIf (UCase(Microsoft.VisualBasic.Strings.Right(txtArchivo.Text, 3)) <> "CSV" And UCase(Microsoft.VisualBasic.Strings.Right(txtArchivo.Text, 3)) <> "XML") And rdbDocumentos.Checked Then
                MessageBox.Show("El archivo no corresponde al tipo de Inyección", Me.gTitleMsg, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Me.ResultadoProceso.Text = "El archivo no corresponde al tipo de Inyección..."
                Me.Cursor = Cursors.Default
                Exit Sub
            Else
                Call InyectaDocumentos()

            End If
        ElseIf rdbExportar.Checked Then
            If Trim(txtArchivo.Text) = "" Then
                MessageBox.Show("Debe seleccionar destino del documento ", Me.gTitleMsg, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Me.ResultadoProceso.Text = "Debe seleccionar destino del documento..."
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' Only the visible number is checked; ExportarDocumento uses the Tag set by the search
            ' button.
            If Trim(txtNumeroDocto.Text) = "" Then
                MessageBox.Show("Debe seleccionar el número del documento ", Me.gTitleMsg, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Me.ResultadoProceso.Text = "Debe seleccionar el número del documento..."
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ExportarDocumento()
        ElseIf rdbAnalisis.Checked Then
            If Trim(txtArchivo.Text) = "" Then
                MessageBox.Show("Debe seleccionar el archivo a inyectar ", Me.gTitleMsg, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Me.ResultadoProceso.Text = "Debe seleccionar el archivo a inyectar..."
                Me.Cursor = Cursors.Default
                Exit Sub
            Else
                UpdateAnalisisE()
            End If
        End If

        Me.DoEvents()
        Me.Cursor = Cursors.Default

    End Sub


    Private Sub Mnu_VerLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_VerLog.Click
        VerLog()
    End Sub

    ''' <summary>
    ''' Opens log.txt from the application folder in Notepad; Shell does not wait, so the form stays
    ''' usable.
    ''' </summary>
    Private Sub VerLog()

        Dim rutaArchivoLog As String

        rutaArchivoLog = My.Application.Info.DirectoryPath.ToString() & "\log.txt"
        ' The path is not quoted, so a folder with spaces is split into separate Notepad
        ' arguments.
        Shell("notepad.exe " & rutaArchivoLog, AppWinStyle.NormalFocus)

    End Sub

    ''' <summary>
    ''' Shows the About box only when Get_ParametrosHelp returns True for this product and version.
    ''' Any exception ends the method without a message.
    ''' </summary>
    Public Sub AcercaDe()
        Dim afAbout As New ObtieneVersion
        Dim ver1 As New ObtieneVersion
        Dim RutaEmpresa As String = ""
        Try
            RutaEmpresa = Assembly.GetExecutingAssembly.Location
            If afAbout.Get_ParametrosHelp("Inyectador de Documentos", RutaEmpresa,
            "Comercial", version) Then
                afAbout.ShowDialog()
            End If
            afAbout.Dispose()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Opens Comercial.chm, found next to the assembly, through HtmlHelpA with no owner window,
    ''' passing the command and topic values as written; the return value is not checked.
    ''' </summary>
    Public Sub AyudaTopico()
        Dim path As String = dirActual & "\Comercial.chm" 'Nombre del archivo Ayuda
        Dim links As Integer
        Dim retorno As Long 'Control del resultado HH
        links = 173

        retorno = HTMLHelp_BaseCall(0, path, 15, links)
    End Sub


    ''' <summary>
    ''' Menu shortcut that runs exactly what the Inyectar button does.
    ''' </summary>
    Private Sub EliminarProcesoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EliminarProcesoToolStripMenuItem.Click
        CmdInyectar_Click(sender, e)
    End Sub

    Private Sub TópicoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TópicoToolStripMenuItem.Click
        AyudaTopico()
    End Sub

    Private Sub SalirToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem.Click
        ' End follows Close so the process stops even if other forms or work would keep it alive.
        Me.Close()
        End
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub

    ''' <summary>
    ''' A comma used as the field separator would clash with comma decimals, so the user is warned
    ''' that decimals must use a point.
    ''' </summary>
    Private Sub cmbSeparador_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSeparador.SelectedIndexChanged
        If cmbSeparador.SelectedItem = "(Coma)" Then
            MsgBox("El separador de decimales del archivo a inyectar debe ser punto (.)", vbExclamation, gTitleMsg)
        End If
    End Sub

    Private Sub rdbInventario_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbInventario.CheckedChanged
        cmbSeparador.Enabled = False
    End Sub

    Private Sub rdbDocumentos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbDocumentos.CheckedChanged
        cmbSeparador.Enabled = True
    End Sub

    ''' <summary>
    ''' Registers the default instance, sets the skin framework license, creates the skin helper,
    ''' and then builds the designer controls. The skin helper must exist before the first Paint
    ''' event reaches CambioSkin.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Inicializar Instancia Propia
        If m_vb6FormDefInstance Is Nothing Then
            ' True only when DefInstance is the caller, so that new form becomes the shared
            ' instance.
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If

        Dim pFC As XtremeSkinFramework.SkinFrameworkGlobalSettingsClass = New XtremeSkinFramework.SkinFrameworkGlobalSettingsClass()
        ' The license is set on the global settings object before any skin is applied to this
        ' form.
        pFC.License = "<SKIN_FRAMEWORK_LICENSE_KEY>"

        'Inicializa Facings
        IniciarSkin()

        'Llamada requerida por el Diseñador de Windows Forms
        InitializeComponent()
    End Sub

    Private Sub AceraDeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AceraDeToolStripMenuItem.Click
        AcercaDe()
    End Sub


    ''' <summary>
    ''' Export works on a single document, so the import options and log menu are disabled and the
    ''' document panel enabled. Checking rdbDocumentos also runs its handler, which enables the
    ''' separator.
    ''' </summary>
    Private Sub rdbExportar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbExportar.CheckedChanged
        If rdbExportar.Checked Then
            GroupBox4.Enabled = False
            mnu_log.Enabled = False
            grpDocto.Enabled = True
            txtArchivo.Text = ""
            rdbDocumentos.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Clears everything from export mode, so a stale document type or number cannot carry into an
    ''' import.
    ''' </summary>
    Private Sub rdbImportar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbImportar.CheckedChanged
        If rdbImportar.Checked Then
            GroupBox4.Enabled = True
            mnu_log.Enabled = True
            grpDocto.Enabled = False
            txtArchivo.Text = ""
            cboSistema.Text = ""
            cboTipoDocto.Items.Clear()
            txtNumeroDocto.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Each system change reloads the document types for that system, with a blank first entry; the
    ''' search button then uses the chosen type.
    ''' </summary>
    Private Sub cboSistema_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSistema.SelectedIndexChanged
        Dim objTiposDocto As New welreLix.InyectaDocumento_Core(gEmpresa, gStrConexion, gTimeOut, gCodigoUsuario)
        Dim dtTipoDocumentos As New DataTable
        dtTipoDocumentos = objTiposDocto.getTiposDocumento(cboSistema.Text)
        cboTipoDocto.Items.Clear()
        cboTipoDocto.Items.Add("")
        For i As Integer = 0 To dtTipoDocumentos.Rows.Count - 1
            cboTipoDocto.Items.Add(dtTipoDocumentos.Rows(i).ItemArray(0))
        Next
    End Sub

    ''' <summary>
    ''' Opens a search for a document of the chosen company and type on its own open connection.
    ''' When a row comes back, the number is shown and the correlativo is stored in the Tag for
    ''' ExportarDocumento. A closed search returns Nothing and leaves both unchanged.
    ''' </summary>
    Private Sub btnbuscarnro_Click(sender As System.Object, e As System.EventArgs) Handles btnbuscarnro.Click
        Dim sCallF8 As New welreLix.CtrlF8
        Dim sql As New SqlClient.SqlConnection(gStrConexion)

        sql.Open()

        sCallF8.AddParametro("@Empresa", gEmpresa)
        sCallF8.AddParametro("@TipoDocto", cboTipoDocto.Text)
        sCallF8.sConexionGL = sql
        sCallF8.iIcono = Me.Icon
        Dim rTablaTmp As DataRow = sCallF8.Mostrar("COMERCIAL", "DOCUMENTO")
        If Not IsNothing(rTablaTmp) Then
            txtNumeroDocto.Text = rTablaTmp("numero")
            txtNumeroDocto.Tag = rTablaTmp("correlativo")
        End If
        sql.Close()
    End Sub

    Private Sub txtNumeroDocto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNumeroDocto.TextChanged
    End Sub

    ''' <summary>
    ''' Analysis mode needs only a file, so both the document panel and import options are disabled
    ''' while it is checked and enabled again when it is cleared.
    ''' </summary>
    Private Sub rdbAnalisis_CheckedChanged(sender As Object, e As EventArgs) Handles rdbAnalisis.CheckedChanged
        If rdbAnalisis.Checked Then
            grpDocto.Enabled = False
            GroupBox4.Enabled = False
        Else
            grpDocto.Enabled = True
            GroupBox4.Enabled = True
        End If
    End Sub
End Class
