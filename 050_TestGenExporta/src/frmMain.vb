' Runs a Windows Forms front end for an export generator. On load it logs on through the security
' component, reads the .config file beside the executable, brings the stored connection string in
' line with the live ODBC connection, loads the company and fills a checked list of its areas.
' Buttons then build and create a stored procedure, run it for each checked area and pass the
' results to either an XML or a plain-text exporter, and load or back up three configuration
' tables as XML files. oGen is the shared hub: the Empresa, Area and exporter objects take their
' context or connection details from it, and most actions re-read the config and call Init then
' SetConfig on it first. The ExportaAscii value it holds after SetConfig decides between the XML
' and text paths at startup, during export and when opening the output.
Imports SYSADEX.Framework

Imports elvavelUtils = welreLix.valsaVik.valsaVik
Imports StatusDescriptor = welreLix.valsaVik.StatusDescriptor
Imports flGenExporta
Imports ElvavelConfig
Imports Flex32


Partial Public Class frmMain

    ''' <summary>
    ''' Generar, ExportarDatos and Iniciar re-initialize this generator before using it. Aplicar and
    ''' the table load and backup methods use it as the last of those calls left it.
    ''' </summary>
    Private oGen As New flGenExporta.flGenSP
    Private oExportXml As New flGenExporta.cExportaXml
    Private oExportAscii As New flGenExporta.cExportaAscii
    ''' <summary>
    ''' The three dates are copied from the date pickers by LeerParametrosIntefaz. dFechaInforme
    ''' supplies the year and month given to SetConfig, and dFechaDesde and dFechaHasta bound each
    ''' ExecuteSP call.
    ''' </summary>
    Private dFechaInforme As Date
    Private dFechaDesde As Date
    Private dFechaHasta As Date
    Private oConfig As New ElvavelConfig.Settings()
    Private oEmpresa As New flGenExporta.Empresa()
    Private oColAreasSeleccionadas As New Microsoft.VisualBasic.Collection()
    Private oStatus As New StatusDescriptor()
    ''' <summary>
    ''' Set once at startup from the EsProcesoPDB config key. It decides whether the RUC field is
    ''' visible and changes the window title; ExportarDatos reads the key again into a local of the
    ''' same name instead.
    ''' </summary>
    Private bEsProcesoPDB As Boolean
    ''' <summary>
    ''' Shared fields are common to every instance of the form. oFlex32 is created the first time
    ''' ValidaLicencia needs it, and oCambioFacing is replaced each time a form is constructed.
    ''' </summary>
    Private Shared oFlex32 As Flex32.Security
    Private Shared oCambioFacing As cambioFacingCore

    ''' <summary>
    ''' Runs from the constructor, before InitializeComponent, so the facing object is bound to the
    ''' form before its controls exist.
    ''' </summary>
    Private Sub IniciarSkin()
        oCambioFacing = New cambioFacingCore()
        oCambioFacing.Init(Me)
    End Sub

    ''' <summary>
    ''' Shared and initially True. CambioSkin clears it on its first run, so the facing is applied
    ''' once per process, on the first Paint of any instance, and later paints do nothing.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True
    Private Sub CambioSkin()
        Dim SkinActual As String

        If bCambiarSkin = False Then Exit Sub

        bCambiarSkin = False
        SkinActual = ""

        ' Applies a white background with an empty skin name and no further argument.
        oCambioFacing.setFacingWinForm(Color.White, SkinActual, Nothing)

    End Sub

    ''' <summary>
    ''' Win32 HtmlHelpA entry point in hhctrl.ocx. The ANSI alias means the help file path is
    ''' marshalled as an ANSI string. Only the Help menu item calls it.
    ''' </summary>
    Private Declare Function HTMLHelp_BaseCall Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWnd As IntPtr, ByVal lpHelpFile As String, _
ByVal wCommand As Integer, ByVal dwData As IntPtr) As IntPtr

    ''' <summary>
    ''' Each repaint calls CambioSkin, but only the first call gets past its flag.
    ''' </summary>
    Private Sub frmMain_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        CambioSkin()
    End Sub

    Public Sub New()
        MyBase.New()

        ' The skinning library's global license text is set before IniciarSkin and
        ' InitializeComponent create any skinned objects.
        Dim o As New XtremeSkinFramework.SkinFrameworkGlobalSettingsClass()
        o.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & _
        vbCrLf & "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & _
        vbCrLf & "VALIDATE-CODE: XXX-XXX-XXX-XXX"
        IniciarSkin()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Iniciar()

    End Sub

    ''' <summary>
    ''' Startup sequence: security logon, config read, generator setup, connection string sync,
    ''' company load, exporter setup, and filling the area list. Each failure shows a message and
    ''' exits early, which leaves the area list empty. Exceptions are collected in oStatus and
    ''' reported in one dialog after the Try block.
    ''' </summary>
    Private Sub Iniciar()

        Dim oCtrlFlex As CtrlFlex.CtrlFlexControl = New CtrlFlex.CtrlFlexControlClass()
        Dim sPathEXEFLX As String
        Dim strStatus As String = ""
        Dim sEmpresa As String = ""
        Dim bEstaConectado As Boolean
        Dim bExportarAscii As Boolean
        Dim strPathAscii As String = ""
        Dim bOk As Boolean
        Dim sRUC As String = ""
        Dim sCadenaConexionUtilizada As String = ""
        Dim strValoresDeConexion As String
        Dim arrValoresDeConexion As String()
        Dim valor As String
        Dim cont As Integer

        ' Clearing oStatus and setting its context means an exception caught below is reported as
        ' having happened while starting the application.
        oStatus.Clear()
        oStatus.SetContext("Al intentar iniciar aplicación")
        Dim oAudit As Flex32.Security = MiApp.MyAudit
        oAudit.MiApp = New App(System.Windows.Forms.Application.ExecutablePath)
        ' The logon uses a token from the control component. Any non-zero result runs End, which
        ' stops the whole process immediately without showing a message.
        oAudit.token = oCtrlFlex.GetToken()
        If oAudit.Logon(MiApp.conODBC, "COMERCIAL", "PDBCOA", "7.12.0.1", Nothing) <> 0 Then
            End
        Else
            ' The company code used for the rest of startup comes from the logon, not from the
            ' config file.
            sEmpresa = oAudit.empresa
        End If
        ' Only this local reference is released; MiApp.MyAudit still holds the security object.
        oAudit = Nothing

        Try
            ' The XML output path box starts disabled, so it only shows a value and cannot be
            ' edited.
            ActivarControlesXml(False)

            ' The config file is the executable path with ".config" appended, for example
            ' C:\App\TestGenExporta.exe.config.
            oConfig.FilePath = System.Windows.Forms.Application.ExecutablePath & ".config"
            If oConfig.Read(strStatus) Then
                With oGen
                    ' Init("") must come before SetConfig. ErrorFound is checked after Init, so a
                    ' failed Init skips everything that depends on the generator.
                    .Init("")
                    If Not oGen.ErrorFound Then
                        strValoresDeConexion = ""
                        sCadenaConexionUtilizada = oConfig.GetString("ConnectionString")
                        ' Only the segments whose text contains SERVER, UID, PWD or DATABASE are
                        ' kept, each followed by ";". For example,
                        ' "DSN=x;SERVER=s;UID=u;PWD=p;DATABASE=d" becomes
                        ' "SERVER=s;UID=u;PWD=p;DATABASE=d;". String.Contains is case-sensitive,
                        ' so segments with lower-case keys are dropped.
                        arrValoresDeConexion = MiApp.conODBC.Connect.Split(";"c)
                        For cont = 0 To arrValoresDeConexion.Length - 1 Step 1
                            valor = arrValoresDeConexion(cont)
                            If valor.Contains("SERVER") Or valor.Contains("UID") Or valor.Contains("PWD") Or valor.Contains("DATABASE") Then
                                strValoresDeConexion &= valor & ";"
                            End If
                        Next

                        ' The value is written only when it differs from the stored one, so an
                        ' exact match leaves the settings untouched.
                        If sCadenaConexionUtilizada <> strValoresDeConexion Then
                            oConfig.SetValue("ConnectionString", strValoresDeConexion)
                        End If

                        bExportarAscii = oConfig.GetBool("ExportaAscii")
                        bEsProcesoPDB = oConfig.GetBool("EsProcesoPDB")

                        sRUC = oConfig.GetString("RUC")
                        txtRUC.Text = sRUC
                        ActivarControlesPDB(bEsProcesoPDB)

                        ' The text output folder is read only in text mode; otherwise an empty
                        ' path is passed to SetConfig.
                        If bExportarAscii = True Then
                            strPathAscii = oConfig.GetString("RutaSalidaAscii")
                        End If

                        ' Year and month are passed as 0 because no report date has been chosen
                        ' yet; ExportarDatos supplies the real period later.
                        .SetConfig(oConfig, sEmpresa, "", MiApp.conODBC.Connect, bExportarAscii, strPathAscii, bEsProcesoPDB, 0, 0)
                        ' The company takes the generator as its context, so its Load call goes
                        ' through the generator's connection.
                        oEmpresa.SetContext(oGen)
                        ' A False result stops startup before the area list is filled.
                        bOk = oEmpresa.Load(sEmpresa)
                        If Not bOk Then
                            Me.Cursor = Cursors.Default
                            System.Windows.Forms.MessageBox.Show("No se pudo recuperar la información de la Empresa: " & oEmpresa.Codigo)
                            Exit Sub
                        End If
                    Else
                        Me.Cursor = Cursors.Default
                        System.Windows.Forms.MessageBox.Show("No se pudo iniciar generador: " & oGen.Status)
                        Exit Sub
                    End If
                End With

                ' ExportaAscii is read from oGen after SetConfig, so it reflects the config flag
                ' that was just passed in.
                If oGen.ExportaAscii = False Then
                    With oExportXml
                        .IncluirExportaciones = True
                        ' The XML exporter is initialized from three config values and the logon
                        ' company. Its output path is then shown in the text box.
                        .Init(oConfig.GetString("RutaTemplateXml"), oConfig.GetString("ArchivoTemplateXml"), oConfig.GetString("SalidaXml"), sEmpresa, True, "|")
                        If Not oExportXml.ErrorFound Then
                            .SetConfig(oConfig, sEmpresa, "", MiApp.conODBC.Connect)
                        Else
                            System.Windows.Forms.MessageBox.Show("No se pudo iniciar objeto Exportador: " & .Status)
                            Exit Sub
                        End If

                        txtArchivoXml.Text = .PathArchivoSalidaXml
                    End With
                Else
                    ' In text mode the text exporter's Init is not called; only its ErrorFound
                    ' flag is checked before SetConfig with the "txt" extension. The box shows the
                    ' configured output folder.
                    lblComentarioResultado.Text = ""
                    txtArchivoXml.Text = oGen.RutaSalidaAscii
                    With oExportAscii
                        If Not oExportAscii.ErrorFound Then
                            .SetConfig(oConfig, sEmpresa, "", MiApp.conODBC.Connect, "txt", "", False)
                        Else
                            System.Windows.Forms.MessageBox.Show("No se pudo iniciar objeto Exportador: " & .Status)
                            Exit Sub
                        End If
                    End With
                End If
            Else
                Me.Cursor = Cursors.Default
                System.Windows.Forms.MessageBox.Show("Error al intentar leer archivo: " & oConfig.FilePath & ": " & strStatus)
                Exit Sub
            End If

            ' The company's available areas are added already checked, so every area is selected
            ' by default. Each item must convert to String; an item that cannot throws and is
            ' caught below.
            Dim oColAreas As New ArrayList()
            Dim item As String
            oGen.GetCollAreasDisponibles(oColAreas, oEmpresa.Codigo)
            lblRazonSocialEmpresa.Text = oEmpresa.RazonSocial
            For Each item In oColAreas
                chLstAreas.Items.Add(item, True)
            Next
        Catch exp As Exception
            ' The exception is recorded instead of rethrown. The title and path boxes below are
            ' still set after it.
            oStatus.SetStatus(exp, StatusDescriptor.enStatusType.stError, "", False)
        End Try

        If oStatus.ErrorFound Then
            System.Windows.Forms.MessageBox.Show(oStatus.Status, "flGenExporta - Raltaren ERP", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Stop)
        End If

        ' The title is only changed in PDB mode and is never reset.
        If bEsProcesoPDB Then
            Me.Text = "Exportador PDB - Raltaren ERP"
        End If

        ' The executable's folder is found by removing the length of "TestGenExporta.exe" from the
        ' assembly location, for example "C:\App\TestGenExporta.exe" minus 18 characters gives
        ' "C:\App\". This yields the folder only when the file name has that same length.
        sPathEXEFLX = Strings.Left(System.Reflection.Assembly.GetExecutingAssembly.Location, Len(System.Reflection.Assembly.GetExecutingAssembly.Location) - (Len("TestGenExporta.exe") + 0))
        ' The load and backup folders default to subfolders of the executable's folder.
        txtRutaArchivosConfiguracion.Text = sPathEXEFLX & "Configuracion\"
        txtRutaRespaldoArchivosConfiguracion.Text = sPathEXEFLX & "RespaldoConfiguracion\"
    End Sub


    ''' <summary>
    ''' Opens the specification editor modally, passing the company and the repository taken from
    ''' the generator.
    ''' </summary>
    Private Sub EditarEspecificacion()
        Dim f As New frmEdtATCodigos()

        With f
            .SetForm(oEmpresa, oGen.GetPrepositorioDb)
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Builds the stored procedure text and shows it in txtSP. The company comes from the config
    ''' key "Empresa", not from the logon, and text mode, PDB mode and the period are forced off or
    ''' to 0. The Finally block resets the cursor on every path, including the Exit Sub branches.
    ''' </summary>
    Private Sub Generar()
        Dim strStatus As String = ""

        Me.Cursor = Cursors.WaitCursor

        Try
            If oConfig.Read(strStatus) Then
                With oGen
                    .Init("")
                    If Not oGen.ErrorFound Then
                        .SetConfig(oConfig, oConfig.GetString("Empresa"), "", MiApp.conODBC.Connect, False, "", False, 0, 0)
                        ' Prepare must succeed before GetStrStoreProcedure is asked for the
                        ' script.
                        If Not .Prepare("", "", "") Then
                            Me.Cursor = Cursors.Default
                            System.Windows.Forms.MessageBox.Show("No se pudo iniciar generador: " & oGen.Status)
                            Exit Sub
                        End If
                        txtSP.Text = .GetStrStoreProcedure("", "", "", "")
                    Else
                        Me.Cursor = Cursors.Default
                        System.Windows.Forms.MessageBox.Show("No se pudo iniciar generador: " & oGen.Status)
                        Exit Sub
                    End If
                End With
            Else
                Me.Cursor = Cursors.Default
                System.Windows.Forms.MessageBox.Show("Error al intentar leer archivo: " & oConfig.FilePath & ": " & strStatus)
                Exit Sub
            End If
        Catch exp As Exception
            Me.Cursor = Cursors.Default
            System.Windows.Forms.MessageBox.Show("No pudo ejecutarse correctamente 'Generar()': " & exp.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Does not re-initialize the generator, so it creates whatever procedure the last Generar
    ''' prepared. The result is reported using NombreSP on success or Status on failure.
    ''' </summary>
    Private Sub Aplicar()
        If oGen.ExecuteCreaSP() Then
            System.Windows.Forms.MessageBox.Show("Procedimiento almacenado '" & oGen.NombreSP & "', Creado")
        Else
            System.Windows.Forms.MessageBox.Show("Error: " & oGen.Status)
        End If
    End Sub

    ''' <summary>
    ''' Reads the dates, re-initializes the generator with the report period, validates, runs the
    ''' procedure for each checked area and then passes the data to the XML or text exporter. A
    ''' summary is built in sbStatus and is shown only if every step succeeds. The Finally block
    ''' restores the cursor on all paths.
    ''' </summary>
    Private Sub ExportarDatos()
        Dim strStatus As String = ""
        Dim bOk As Boolean = True
        Dim sbStatus As New System.Text.StringBuilder()
        Dim item As String
        Dim bExportarArchivosAscii As Boolean
        Dim strPathAsciiFullPath As String = ""
        Dim strValue As String = ""
        Dim bDatosExportados As Boolean = False
        ' This local hides the form field of the same name, so the field keeps its startup value.
        Dim bEsProcesoPDB As Boolean

        Dim oArea As flGenExporta.Area
        Dim lRegsOut As Long

        txtStatusExport.Text = ""
        ' The dates must be read before SetConfig, which takes its year and month from
        ' dFechaInforme.
        LeerParametrosIntefaz()

        Try
            txtArchivoXml.Text = ""

            If oConfig.Read(strStatus) Then
                With oGen
                    .Init("")
                    If Not oGen.ErrorFound Then
                        ' CType converts "True" or "False", in any letter case, or numeric text.
                        ' Any other text, including an empty string, throws and is handled by the
                        ' Catch block.
                        bExportarArchivosAscii = CType(oConfig.GetString("ExportaAscii"), Boolean)
                        bEsProcesoPDB = oConfig.GetBool("EsProcesoPDB")
                        ' strPathAsciiFullPath is still empty here; it is only filled in the text
                        ' branch further down.
                        .SetConfig(oConfig, oEmpresa.Codigo, "", MiApp.conODBC.Connect, bExportarArchivosAscii, strPathAsciiFullPath, bEsProcesoPDB, dFechaInforme.Year(), dFechaInforme.Month)
                        ' The RUC typed by the user is passed to the generator only in PDB mode.
                        If .EsProcesoPDB Then
                            .RUC = txtRUC.Text
                        End If

                        If .Validar() Then
                            bDatosExportados = True
                            Me.Cursor = Cursors.WaitCursor
                            ' Areas run in list order with the chosen date range. The first error
                            ' stops the loop, so later areas are not run, while earlier ones have
                            ' already executed.
                            For Each item In chLstAreas.CheckedItems
                                bOk = oGen.ExecuteSP(item, dFechaDesde, dFechaHasta, oEmpresa.Codigo)
                                ' Success is judged by oGen.ErrorFound, not by the value returned
                                ' into bOk.
                                If oGen.ErrorFound Then
                                    Me.Cursor = Cursors.WaitCursor
                                    strValue = "Revise la especificación de Exportación y la consistencia de los datos con ella."
                                    txtStatusExport.Text = "No pudo ejecutarse correctamente SP: " & oGen.NombreSP & " : " & Environment.NewLine & strValue & Environment.NewLine & Environment.NewLine & oGen.Status
                                    Exit Sub
                                End If
                            Next
                            Me.Cursor = Cursors.WaitCursor
                            ' After the loop, NombreSP holds whatever name the generator last set.
                            sbStatus.Append("Procedimiento: " & oGen.NombreSP & ", Ejecutado correctamente" & Environment.NewLine)
                        Else
                            Me.Cursor = Cursors.Default
                            System.Windows.Forms.MessageBox.Show(oGen.Status)
                            Exit Sub
                        End If
                    Else
                        Me.Cursor = Cursors.Default
                        System.Windows.Forms.MessageBox.Show("No se pudo iniciar generador: " & oGen.Status)
                        Exit Sub
                    End If
                End With

                If Not bDatosExportados Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                If oGen.ExportaAscii = False Then
                    With oExportXml
                        .IncluirImportaciones = True
                        .IncluirExportaciones = True
                        ' Unlike at startup, the company argument to Init is empty here and
                        ' imports are included too; the company and the report's period reach the
                        ' exporter through SetConfig.
                        .Init(oConfig.GetString("RutaTemplateXml"), _
                                        oConfig.GetString("ArchivoTemplateXml"), _
                                        oConfig.GetString("SalidaXml"), "", True, "|")
                        If Not oExportXml.ErrorFound Then
                            ' Unlike at startup, the exporter now receives the report year and
                            ' month.
                            .SetConfig(oConfig, oEmpresa.Codigo, "", MiApp.conODBC.Connect, dFechaInforme.Year(), dFechaInforme.Month)
                            Me.Cursor = Cursors.WaitCursor
                            bOk = .GenerarXml()
                            If Not bOk Then
                                Me.Cursor = Cursors.WaitCursor
                                txtStatusExport.Text = .Status
                                Exit Sub
                            Else
                                Me.Cursor = Cursors.Default
                                sbStatus.Append("Se ejecutó correctamente Exportación a archivo XML: " & oExportXml.PathArchivoSalidaXml & Environment.NewLine)
                            End If
                        Else
                            Me.Cursor = Cursors.Default
                            System.Windows.Forms.MessageBox.Show("No se pudo iniciar objeto Exportador: " & .Status)
                            Exit Sub
                        End If
                        sbStatus.Append("El proceso de exportación se ejecutó correctamente" & Environment.NewLine)
                    End With
                Else
                    With oExportAscii
                        ' The output folder from the config is passed to SetConfig and shown in
                        ' the path box at the end.
                        strPathAsciiFullPath = oConfig.GetString("RutaSalidaAscii")
                        If Not .ErrorFound Then
                            .SetConfig(oConfig, oEmpresa.Codigo, "", MiApp.conODBC.Connect, "txt", strPathAsciiFullPath, True)
                            Me.Cursor = Cursors.WaitCursor
                            ' The generator's RUC and its period string are set as the exporter's
                            ' identifier and suffix. They must be set before ExportarAreas runs.
                            .IdEmpresa = oGen.RUC
                            .Sufijo = oGen.GetStringPeriodo()

                            bOk = .ExportarAreas()
                            If Not bOk Then
                                Me.Cursor = Cursors.WaitCursor
                                txtStatusExport.Text = .Status
                                Exit Sub
                            Else
                                Me.Cursor = Cursors.Default
                            End If

                        Else
                            Me.Cursor = Cursors.Default
                            System.Windows.Forms.MessageBox.Show("No se pudo iniciar objeto Exportador: " & .Status)
                            Exit Sub
                        End If
                        sbStatus.Append("El proceso de exportación se ejecutó correctamente" & Environment.NewLine)
                    End With
                End If

            Else
                Me.Cursor = Cursors.Default
                System.Windows.Forms.MessageBox.Show("Error al intentar leer archivo: " & oConfig.FilePath & ": " & strStatus)
                Exit Sub
            End If

            ' sbStatus has text only when the export branch finished without exiting, so the
            ' summary appears only after a full success.
            If sbStatus.Length > 0 Then
                If oGen.ExportaAscii = False Then
                    ' In XML mode each checked area is loaded again to count its records.
                    ' GetNumRegs fills lRegsOut by reference, and a failed Load stops the process
                    ' before any summary is shown. Text mode lists no per-area counts.
                    For Each item In chLstAreas.CheckedItems
                        oArea = New flGenExporta.Area()
                        oArea.SetContext(oGen)
                        If Not oArea.Load(item, oEmpresa.Codigo) Then
                            Me.Cursor = Cursors.Default
                            System.Windows.Forms.MessageBox.Show("No pudo recuperarse información de área: " & item)
                            Exit Sub
                        End If

                        oArea.GetNumRegs(lRegsOut)
                        sbStatus.Append(Environment.NewLine & "Se exportaron " & lRegsOut & " registros de área: " & item)
                    Next
                    sbStatus.Append(Environment.NewLine)
                Else
                End If
                ' The status box shows the summary, and the path box shows the XML file in XML
                ' mode or the output folder in text mode.
                txtStatusExport.Text = sbStatus.ToString()
                txtArchivoXml.Text = ""
                If oGen.ExportaAscii = False Then
                    txtArchivoXml.Text = oExportXml.PathArchivoSalidaXml
                Else
                    txtArchivoXml.Text = strPathAsciiFullPath
                End If
            End If
        Catch exp As Exception
            ' Unexpected errors are written to the status box rather than shown in a dialog.
            txtStatusExport.Text = "No pudo ejecutarse correctamente ExportarDatos: " & exp.Message
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Copies the three date pickers into the form fields used by ExportarDatos.
    ''' </summary>
    Private Sub LeerParametrosIntefaz()

        With Me
            .dFechaInforme = .dtFechaInforme.Value
            .dFechaDesde = .dtFechaDesde.Value
            .dFechaHasta = .dtFechaHasta.Value
        End With
    End Sub



    ''' <summary>
    ''' Logs on with a null connection, an application object built on a fixed install folder and a
    ''' fresh token. It returns True only when Logon returns 0; otherwise it clears the application,
    ''' logs off and returns False. The shared oFlex32 object is reused across calls.
    ''' </summary>
    Private Function ValidaLicencia(Optional ByRef strStatus As String = "", Optional ByVal strCnn As String = "", Optional ByVal Empresa As String = "") As Boolean
        'El RDO.rdoConnection es una clase y los constructores para SQLServer son internals, así que hago que éste esté a null
        'RDO.rdoConnection = nothing significa que Flex32.Security creará la conexión a SQLServer
        'Pero en otras aplicacioens no tiene que ser a null
        Dim cnn As RDO.rdoConnection = Nothing

        Dim path As String = "C:\Archivos de programa\RaltarenERP"
        Dim bLicenciaOK As Boolean = False
        If oFlex32 Is Nothing Then
            oFlex32 = New Flex32.Security()
        End If

        Dim ctrl As CtrlFlex.CtrlFlexControl = New CtrlFlex.CtrlFlexControlClass()
        Dim lRet As Integer
        With oFlex32
            .MiApp = New App(path)
            .token = ctrl.GetToken()

            lRet = .Logon(cnn, "COMERCIAL", "MANTENDOCTO", "7.12", Nothing)
            If lRet = 0 Then
                bLicenciaOK = True
            Else
                .MiApp = Nothing
                ctrl = Nothing
                lRet = .Logoff(Nothing)
            End If
        End With

        If Not bLicenciaOK Then
        End If
        Return bLicenciaOK
    End Function

    Private Sub Cerrar()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The box is disabled first and re-enabled only when bActivar is True.
    ''' </summary>
    Private Sub ActivarControlesXml(bActivar As Boolean)
        txtArchivoXml.Enabled = False
        If bActivar Then
            txtArchivoXml.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' The RUC label and box are hidden first and shown only in PDB mode.
    ''' </summary>
    Private Sub ActivarControlesPDB(bActivar As Boolean)
        lblRUC.Visible = False
        txtRUC.Visible = False
        If bActivar Then
            lblRUC.Visible = True
            txtRUC.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the XML output through the shell, so the program associated with the file type shows
    ''' it. Any failure is reported with the full exception text.
    ''' </summary>
    Private Sub CargarArchivoXml()
        Try
            System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(oExportXml.PathArchivoSalidaXml) With {.UseShellExecute = True})
        Catch exp As Exception
            System.Windows.Forms.MessageBox.Show("Error al intentar abrir archivo: " & oExportXml.PathArchivoSalidaXml & Environment.NewLine & exp.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the three tables in a fixed order and stops at the first failure; CargarTabla shows
    ''' its own message for that failure. The confirmation appears only when all three succeed. An
    ''' empty or blank folder is rejected before any load.
    ''' </summary>
    Public Sub CargarArchivosConfiguracion()
        Dim sRuta As String = txtRutaArchivosConfiguracion.Text
        Dim bOk As Boolean
        If sRuta.Trim.Length = 0 Then
            MessageBox.Show("Debe especificar la ruta de Archivos de Configuración")
            Exit Sub
        End If

        bOk = CargarTabla(sRuta, "ATCodigos")
        If bOk Then
            bOk = CargarTabla(sRuta, "ATMapTDoctos")
        End If
        If bOk Then
            bOk = CargarTabla(sRuta, "ATTiposDestino")
        End If

        If bOk Then
            MessageBox.Show("Archivos de Configuración Cargados en la Base de datos")
        End If
    End Sub

    ''' <summary>
    ''' Backs up the same three tables in the same order and stops at the first failure. A
    ''' confirmation is shown only when all three are written.
    ''' </summary>
    Private Function GrabarArchivosConfiguracion() As Boolean
        Dim sRuta As String = txtRutaRespaldoArchivosConfiguracion.Text
        Dim bOk As Boolean
        If sRuta.Trim.Length = 0 Then
            MessageBox.Show("Debe especificar la ruta de Respaldo de Archivos de Configuración")
            Exit Function
        End If

        bOk = GrabarTabla(sRuta, "ATCodigos")
        If bOk Then
            bOk = GrabarTabla(sRuta, "ATMapTDoctos")
        End If
        If bOk Then
            bOk = GrabarTabla(sRuta, "ATTiposDestino")
        End If

        If bOk Then
            MessageBox.Show("Archivos de Configuración Respaldados")
        End If
    End Function

    ''' <summary>
    ''' The file path is folder\table plus "_PDB" in PDB mode, then ".xml". For example, "D:\cfg"
    ''' with "ATCodigos" in PDB mode gives "D:\cfg\ATCodigos_PDB.xml". A missing file shows a
    ''' warning and returns False without calling the generator.
    ''' </summary>
    Private Function CargarTabla(sRuta As String, sTbl As String) As Boolean
        Dim bOk As Boolean = False
        Dim sPath As String
        Dim sCarpetaPDB As String = ""
        If oGen.EsProcesoPDB Then
            sCarpetaPDB = "_PDB"
        End If

        sPath = sRuta & "\" & sTbl & sCarpetaPDB & ".xml"
        If elvavelUtils.FileExists(sPath) Then
            bOk = oGen.CargarTabla(sTbl, sPath, oEmpresa.Codigo)
            If Not bOk Then
                System.Windows.Forms.MessageBox.Show(oGen.Status, "flGenExporta", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Stop)
                Exit Function
            End If
        Else
            System.Windows.Forms.MessageBox.Show("No se encuentra el archivo: " & sPath, "flGenExporta", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            bOk = False
        End If

        Return bOk
    End Function

    ''' <summary>
    ''' Uses the same path rule as CargarTabla but does not check whether the file exists first. A
    ''' generator failure is shown and the function returns False.
    ''' </summary>
    Private Function GrabarTabla(sRuta As String, sTbl As String) As Boolean
        Dim bOk As Boolean = False
        Dim sPath As String
        Dim sCarpetaPDB As String = ""
        If oGen.EsProcesoPDB Then
            sCarpetaPDB = "_PDB"
        End If

        sPath = sRuta & "\" & sTbl & sCarpetaPDB & ".xml"
        bOk = oGen.GrabarTabla(sTbl, sPath, oEmpresa.Codigo)
        If Not bOk Then
            System.Windows.Forms.MessageBox.Show(oGen.Status, "flGenExporta", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Stop)
            Exit Function
        End If

        Return bOk
    End Function


    Private Sub LimpiarStatus()
        txtStatusExport.Text = ""
    End Sub

    Private Sub btnGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerar.Click
        Generar()
    End Sub

    Private Sub btnAplicar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAplicar.Click
        Aplicar()
    End Sub

    Private Sub btnExportarDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportarDatos.Click
        ExportarDatos()
    End Sub

    Private Sub btnLimpiarStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLimpiarStatus.Click
        LimpiarStatus()
    End Sub

    Private Sub chkVerXml_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrar.Click
        Cerrar()
    End Sub

    ''' <summary>
    ''' Loads the selected area to show its document type. SelectedIndex is -1 when nothing is
    ''' selected, and then nothing happens.
    ''' </summary>
    Private Sub chLstAreas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chLstAreas.SelectedIndexChanged
        If chLstAreas.SelectedIndex <> -1 Then
            Dim sArea As String = chLstAreas.SelectedItem
            Dim oArea As New flGenExporta.Area()

            oArea.SetContext(oGen)
            If oArea.Load(sArea, oEmpresa.Codigo) Then
                lblTipoDoctoArea.Text = oArea.CodTipoDocto
            Else
                System.Windows.Forms.MessageBox.Show("No pudo recuperarse información de área: " & sArea)
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' In XML mode the output file is opened; in text mode the user is only told to open the output
    ''' folder.
    ''' </summary>
    Private Sub btnCargarXml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCargarXml.Click
        If oGen.ExportaAscii = False Then
            CargarArchivoXml()
        Else
            System.Windows.Forms.MessageBox.Show("Abra la carpeta indicada")
        End If
    End Sub

    Private Sub btnCargarConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCargarConfig.Click
        CargarArchivosConfiguracion()
    End Sub

    Private Sub btnRespaldarArchivosConfiguracion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRespaldarArchivosConfiguracion.Click
        GrabarArchivosConfiguracion()
    End Sub

    Private Sub btnArchivoRutaConfiguracion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnArchivoRutaConfiguracion.Click
        ' The path is taken only when the dialog is confirmed. After Cancel, SelectedPath still
        ' holds the last choice, and this dialog is shared with the backup folder button.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso FolderBrowserDialog1.SelectedPath.Trim <> "" Then
            txtRutaArchivosConfiguracion.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' The same folder dialog is used here, so it opens at the last folder chosen for either box.
    ''' </summary>
    Private Sub btnArchivoRutaConfiguracionRespaldo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnArchivoRutaConfiguracionRespaldo.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso FolderBrowserDialog1.SelectedPath.Trim <> "" Then
            txtRutaRespaldoArchivosConfiguracion.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub btnEditarEspecificacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditarEspecificacion.Click
        EditarEspecificacion()
    End Sub

    ''' <summary>
    ''' The help file is comercial.chm in the folder above the executable's folder, which is found
    ''' by the same length rule used in Iniciar. The call's return value is not checked.
    ''' </summary>
    Private Sub AyudaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AyudaToolStripMenuItem.Click
        Dim bRet As IntPtr
        Dim sPath As String
        sPath = Strings.Left(System.Reflection.Assembly.GetExecutingAssembly.Location, Len(System.Reflection.Assembly.GetExecutingAssembly.Location) - (Len("TestGenExporta.exe") + 0))
        sPath += "..\"

        bRet = HTMLHelp_BaseCall(IntPtr.Zero, sPath & "comercial.chm", 15, New IntPtr(169))
    End Sub
End Class
