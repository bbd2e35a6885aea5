' Runs the main window of a tool that writes report files: it logs on through MyAudit, opens the
' main and security connections, and passes the company, connection string, database type and
' application name to an ArchivoRepNeg object that does the work. On Load, Initialize must run
' SetConecction before InitializeObject and InitializeControls, because those later steps read the
' globals that SetConecction fills. Each edited control is sent by name to Control_LostFocus and
' takes back the value it returns. The chosen format decides which filters are enabled and whether
' UIT figures are required. GenerarArchivo then checks the inputs, builds the target path and asks
' the business object to write the file.
Imports SYSADEX.Framework
Imports System.Data.SqlClient
Imports ArchivoRepNeg.ArchivoRep
Imports CtrlFlex
Imports Infragistics.Win
Imports Flex32
Imports Infragistics.Win.UltraWinStatusBar

Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Company, connection string, database type and user are copied from MyAudit in SetConecction
    ''' and passed to every new ArchivoRepNeg.
    ''' </summary>
    Private gEmpresa As String, gCodigoUsuario As String, gNombreEmpresa As String
    Private gStrConexion As String, gTipoBD As String, gUsuario As String
    Private oArchivoRepNeg As ArchivoRepNeg.ArchivoRep.ArchivoRepNeg
    Private oOrdenesTrabajo As Collection, oRecepciones As Collection
    Private oDT_TareasPendientes As DataTable, oDT_TareasAsignadas As DataTable
    ''' <summary>
    ''' gTitleMsg is set in the constructor, so it is ready before any error box in SetConecction;
    ''' gTimeOut is set to 0 before it is handed to the business object.
    ''' </summary>
    Private gTitleMsg As String, gTimeOut As Integer
    Public Version As System.Version
    ''' <summary>
    ''' These hold the last stored UIT quantity and amount for the cost and income DAOT formats.
    ''' They are filled by Formato_Inicializar and keep their earlier values when the stored value
    ''' comes back empty.
    ''' </summary>
    Private ResVMonto_Costo As Double, ResVCant_Costo As Double
    Private ResVMonto_Ingreso As Double, ResVCant_Ingreso As Double
#Region " Funciones "
    ''' <summary>
    ''' Binds the ANSI HtmlHelpA entry of hhctrl.ocx. Every caller passes window handle 0 and a full
    ''' path to the help file.
    ''' </summary>
    Private Declare Function HTMLHelp_BaseCall Lib "hhctrl.ocx" Alias "HtmlHelpA"( _
                                                            ByVal hWnd As Integer, _
                                                            ByVal lpHelpFile As String, _
                                                            ByVal wCommand As Integer, _
                                                            ByVal dwData As Integer) As Integer
    ''' <summary>
    ''' The form is disabled and shown first so that the status text is visible while connecting. If
    ''' SetConecction reports 0, the process ends before any business object exists.
    ''' </summary>
    Private Sub Initialize()
        Me.Enabled = False
        Me.Show()
        Me.Refresh()
        StatusStrip.Panels.Item(0).Text = ""
        StatusStrip.Panels.Item(1).Text = ""
        StatusStrip.Panels.Item(0).Text = "Inicilizando la aplicación..."

        If CInt(SetConecction()) = 0 Then
            End
        End If

        InitializeParameters()
        InitializeObject()
        InitializeControls()
        Me.Enabled = True
        StatusStrip.Panels.Item(0).Text = ""
        Me.Refresh()
        cboFormato.Focus()
    End Sub
    Private Sub InitializeParameters()
    End Sub
    Private Sub InitializeObject()
        ' The object needs gEmpresa, gStrConexion, gTipoBD and StrAplicacion, which are only set
        ' after SetConecction succeeds. Limpiar calls this again and gets a fresh instance.
        oArchivoRepNeg = New ArchivoRepNeg.ArchivoRep.ArchivoRepNeg(gEmpresa, gStrConexion, gTimeOut, StrAplicacion, gTipoBD)
        oArchivoRepNeg.Initialize_AuxArchivoDat()
        oArchivoRepNeg.ProgramName = My.Application.Info.AssemblyName
        oArchivoRepNeg.ColumnDefLoad()
    End Sub
    Private Sub InitializeControls()
        Dim Valor As Object
        Dim VSP_Val, Retorno As String

        Valor = "" : Retorno = "" : VSP_Val = ""

        ' Lists 23, 5 and 6 fill the format and the start and end warehouse combos. List 22 is
        ' called for its check text through Retorno, the same way Formato_Inicializar reads it.
        ListBox_Load(cboFormato, (oArchivoRepNeg.ListValue(23, "")))
        ListBox_Load(cboBodegaIni, (oArchivoRepNeg.ListValue(5, "")))
        ListBox_Load(cboBodegaFin, (oArchivoRepNeg.ListValue(6, "")))

        oArchivoRepNeg.ListValue(22, Retorno)

        ' Setting SelectedIndex raises SelectedIndexChanged when the index actually changes, which
        ' runs Formato_Inicializar for the third format in the list.
        cboFormato.SelectedIndex = 2
        ' The default dates go through Control_LostFocus, and the returned value replaces the
        ' picker value, so the business object decides the starting range.
        Valor = oArchivoRepNeg.Control_LostFocus("dtpFechaFin", dtpFechaFin.Value)
        dtpFechaFin.Value = CDate(Valor)

        Valor = ""
        Valor = oArchivoRepNeg.Control_LostFocus("dtpFechaIni", dtpFechaIni.Value)
        dtpFechaIni.Value = CDate(Valor)

        StatusStrip.Panels.Item(1).Text = MyAudit.NombreEmpresa
    End Sub
    ''' <summary>
    ''' Returns 1 only when both logons succeed and both connections open. A failed first logon ends
    ''' the process at once. A failed second logon, or any exception (shown in a message box),
    ''' leaves the result at 0, and Initialize then ends the process.
    ''' </summary>
    Private Function SetConecction() As Long
        Dim strConexion As String
        Dim strConexionSeguridad As String
        Dim oCon As New CtrlFlex.CtrlFlexControl

        Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
        SetConecction = 0
        Try

            With MyAudit

                .MiApp = New App(System.Windows.Forms.Application.ExecutablePath())
                .token = oCon.GetToken()

                If .Logon(conODBC, "COMERCIAL", "GENARCHIVOREP", "7.12.0.2") <> 0 Then
                    End
                    Exit Function
                End If

                StatusStrip.Panels.Item(0).Text = "Inicializando aplicación ..."
            End With

            If MyAudit.Logon(segODBC, "*", "*", "7.12.0.3") <> 0 Then
                Exit Function
            End If

            StrVersSistema = Version.Major & "." & Version.Minor
            StrVersAplicacion = Version.Major & "." & Version.Minor & "." & Version.MajorRevision & "." & Version.MinorRevision
            StrAplicacion = "Generación de Archivos de Reportes"
            StrAplicacionExe = "GenArchivoRep"
            HelpFile = "COMERCIAL.CHM"
            HelpContextID = 164

            'Abrir Coenxion principal
            strConexion = ConstruyeConexNet(conODBC.Connect)
            oConexion.ConnectionString = strConexion
            oConexion.Open()
            'Abrir coneccion seguridad
            strConexionSeguridad = ConstruyeConexNet(segODBC.Connect)
            oConexionSeg.ConnectionString = strConexionSeguridad
            oConexionSeg.Open()

            ' These globals are only set after both connections open, so a failure leaves them
            ' empty.
            gEmpresa = MyAudit.empresa
            gStrConexion = strConexion
            gTimeOut = 0
            gTipoBD = MyAudit.TipoBD
            gUsuario = MyAudit.Usuario

            SetConecction = 1
        Catch ex As Exception
            MessageBox.Show(ex.Message, gTitleMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Both are Shared, so the skin is applied once per process on the first Paint, even if the
    ''' form is created again.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True
    Private Shared oCambioFacing As cambioFacingCore

    ''' <summary>
    ''' Runs from the constructor, so oCambioFacing exists before CambioSkin can use it.
    ''' </summary>
    Private Sub IniciarSkin()
        oCambioFacing = New cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    Private Sub CambioSkin()
        ' The flag is cleared before applying the skin, so the repaint this causes does not apply
        ' it again.
        If bCambiarSkin = False Then Exit Sub
        bCambiarSkin = False
        Dim sRealce As String = ""
        Call oCambioFacing.setFacingWinForm(Color.White, sRealce, Nothing)
    End Sub
#End Region
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim Retorno As Object
        Retorno = ""
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Initialize()
    End Sub

    ''' <summary>
    ''' The order is: the business object sees the new text, the form adjusts its fields, and only
    ''' then is gFormato updated. So Formato_Inicializar runs while the object still holds the
    ''' previous format.
    ''' </summary>
    Private Sub cboFormato_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFormato.SelectedIndexChanged
        Dim Ret As Object

        Ret = ""
        Ret = oArchivoRepNeg.Control_LostFocus("cboFormato", cboFormato.Text)
        Formato_Inicializar(cboFormato.Text)
        oArchivoRepNeg.gFormato = cboFormato.Text
    End Sub

    Private Sub chkProdStock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProdStock.CheckedChanged
        oArchivoRepNeg.Check_Value("chkProdStock", chkProdStock.Checked)
    End Sub

    Private Sub chkProdMovto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProdMovto.CheckedChanged
        oArchivoRepNeg.Check_Value("chkProdMovto", chkProdMovto.Checked)
    End Sub

    ''' <summary>
    ''' Opens the PRODUCTOCOSTEABLE lookup. The code slot is element 1 of the four-element Retorno.
    ''' The chosen code then goes through Control_LostFocus like a typed value.
    ''' </summary>
    Private Sub cmdHelpProdIni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Retorno() As String, bRet As Boolean
        Dim Valor As Object
        ReDim Retorno(3)

        Valor = ""
        bRet = Call_ConsF8("PRODUCTOCOSTEABLE", "Comercial.qry", gEmpresa, Retorno)
        txtProductoIni.Text = Retorno(1)

        Valor = oArchivoRepNeg.Control_LostFocus("txtProductoIni", txtProductoIni.Text)
        txtProductoIni.Text = Valor
    End Sub

    Private Sub cmdHelpProdFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Retorno() As String, bRet As Boolean
        Dim Valor As Object
        ReDim Retorno(3)

        Valor = ""
        bRet = Call_ConsF8("PRODUCTOCOSTEABLE", "Comercial.qry", gEmpresa, Retorno)
        txtProductoFin.Text = Retorno(1)

        Valor = oArchivoRepNeg.Control_LostFocus("txtProductoFin", txtProductoFin.Text)
        txtProductoFin.Text = Valor
    End Sub

    ''' <summary>
    ''' Warehouse lists 5 and 6 are reloaded after the flag changes, so the combos match the new
    ''' setting.
    ''' </summary>
    Private Sub chkBodegaCons_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBodegaCons.CheckedChanged
        oArchivoRepNeg.Check_Value("chkBodegaCons", chkBodegaCons.Checked)
        ListBox_Load(cboBodegaIni, (oArchivoRepNeg.ListValue(5, "")))
        ListBox_Load(cboBodegaFin, (oArchivoRepNeg.ListValue(6, "")))
    End Sub

    ''' <summary>
    ''' Each LostFocus handler sends the control name and value to the business object and writes
    ''' back what it returns, so a value it rejects or corrects shows up at once.
    ''' </summary>
    Private Sub dtpFechaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaIni.LostFocus
        Dim Valor As Object
        Valor = oArchivoRepNeg.Control_LostFocus("dtpFechaIni", dtpFechaIni.Value)
        dtpFechaIni.Value = CDate(Valor)
    End Sub

    Private Sub dtpFechaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaFin.LostFocus
        Dim Valor As Object
        Valor = oArchivoRepNeg.Control_LostFocus("dtpFechaFin", dtpFechaFin.Value)
        dtpFechaFin.Value = CDate(Valor)
    End Sub

    Private Sub cboBodegaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBodegaIni.LostFocus
        Dim Valor As Object
        Valor = ""
        Valor = oArchivoRepNeg.Control_LostFocus("cboBodegaIni", cboBodegaIni.Text)
        cboBodegaIni.Text = Valor
    End Sub

    Private Sub cboBodegaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBodegaFin.LostFocus
        Dim Valor As Object
        Valor = ""
        Valor = oArchivoRepNeg.Control_LostFocus("cboBodegaFin", cboBodegaFin.Text)
        cboBodegaFin.Text = Valor
    End Sub

    Private Sub txtProductoIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProductoIni.LostFocus
        Dim Valor As Object
        Valor = ""
        Valor = oArchivoRepNeg.Control_LostFocus("txtProductoIni", txtProductoIni.Text)
        txtProductoIni.Text = Valor
    End Sub

    Private Sub txtProductoFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProductoFin.LostFocus
        Dim Valor As Object
        Valor = ""
        Valor = oArchivoRepNeg.Control_LostFocus("txtProductoFin", txtProductoFin.Text)
        txtProductoFin.Text = Valor
    End Sub

    Private Sub cmdGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GenerarArchivo()
    End Sub

    ''' <summary>
    ''' If the dialog is cancelled, Buscar_Carpeta returns Nothing and the TextBox then reads as
    ''' empty, so GenerarArchivo later stops with its missing-folder message.
    ''' </summary>
    Private Sub cmdPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Carpeta As String
        Carpeta = ""
        Carpeta = Buscar_Carpeta("Seleccione la carpeta de destino para archivo a generar...", "")
        oArchivoRepNeg.SetPath(Carpeta)
        txtPath.Text = Carpeta
    End Sub

    ''' <summary>
    ''' Uses the Shell.Application COM object late-bound. Any exception, including the one raised
    ''' when the dialog is cancelled and no folder object comes back, gives Nothing.
    ''' </summary>
    Private Function Buscar_Carpeta(Optional ByVal Titulo As String = "", Optional ByVal Path_Inicial As Object = "") As String

        Dim oShellFolder As Object, oFolderSelectionObject As Object, oFolderObject As Object
        Dim Resultado As String

        Try

            oShellFolder = CreateObject("Shell.Application")
            oFolderSelectionObject = oShellFolder.BrowseForFolder(0, Titulo, 0, Path_Inicial)
            oFolderObject = oFolderSelectionObject.Self
            Resultado = oFolderObject.Path

        Catch
            Resultado = Nothing
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Validates the folder and, for DAOT formats, the UIT fields. It then picks the file name,
    ''' asks before overwriting, and calls the business object. The UIT values are stored only after
    ''' a successful generation.
    ''' </summary>
    Private Sub GenerarArchivo()
        Dim Ret As Object, Generado As Boolean, Archivo As String
        Dim Archivo_Full As String, UIT As Double, UITCantidad As Long
        Dim dtHoy As Date, strHora As String, strFecha As String

        Generado = True
        Ret = ""
        Archivo_Full = "" : Archivo = "" : UIT = 0 : UITCantidad = 0

        If txtPath.Text = "" Then
            MsgBox("Debe indicar la carpeta en la cual se generará el archivo.", MsgBoxStyle.Exclamation, StrAplicacion)
            Exit Sub
        End If

        If InStr(cboFormato.Text, "DAOT") > 0 Then
            If Trim(TxtCantUIT.Text) = "" Then
                MsgBox("Debe indicar la cantidad UIT.", MsgBoxStyle.Exclamation, StrAplicacion)
                TxtCantUIT.Focus()
                Exit Sub
            End If
            If Not IsNumeric(TxtCantUIT.Text) Then
                MsgBox("El campo cantidad UIT debe ser numérico.", MsgBoxStyle.Exclamation, StrAplicacion)
                TxtCantUIT.Focus()
                Exit Sub
            End If
            ' CLng rounds the text, so "0.4" passes IsNumeric but becomes 0 and is rejected here.
            If CLng(TxtCantUIT.Text) <= 0 Then
                MsgBox("La cantidad UIT debe ser mayor a 0.", MsgBoxStyle.Exclamation, StrAplicacion)
                TxtCantUIT.Focus()
                Exit Sub
            End If
            If Trim(TxtUit.Text) = "" Then
                MsgBox("Debe indicar el monto UIT.", MsgBoxStyle.Exclamation, StrAplicacion)
                TxtUit.Focus()
                Exit Sub
            End If
            If Not IsNumeric(TxtUit.Text) Then
                MsgBox("El campo monto UIT debe ser numérico.", MsgBoxStyle.Exclamation, StrAplicacion)
                TxtUit.Focus()
                Exit Sub
            End If
            UITCantidad = CLng(TxtCantUIT.Text)
            ' The Double conversion of the text relies on the IsNumeric check above.
            UIT = TxtUit.Text
            ' The cost or income file name is chosen by a substring of the format text. Both names
            ' are fixed, so a second run hits the overwrite prompt below.
            If InStr(cboFormato.Text, "Costos") > 0 Then
                Archivo = "Costos.txt"
            ElseIf InStr(cboFormato.Text, "Ingresos") > 0 Then
                Archivo = "Ingresos.txt"
            End If

        ElseIf cboFormato.Text = "Libro Mayor Auxiliar" Then
            dtHoy = Date.Today
            ' Today's date plus an underscore plus the current time. Replace with start 1 removes
            ' every colon, hyphen and slash, so the separators of the current culture's formats do
            ' not reach the file name, and each run at a different second gives a new name.
            strFecha = dtHoy.Date & "_"
            strHora = DateTime.Now.ToLongTimeString.ToString
            strFecha = strFecha + strHora
            strFecha = Replace(strFecha, ":", "", 1)
            strFecha = Replace(strFecha, "-", "", 1)
            strFecha = Replace(strFecha, "/", "", 1)

            Archivo = "LibroMayorAux" & strFecha & ".csv"
        End If

        Archivo_Full = txtPath.Text & "\" & Archivo

        ' An existing file is only deleted after the user says yes. Otherwise nothing is
        ' generated.
        If FileIO.FileSystem.FileExists(Archivo_Full) Then
            If MsgBox("Actualmente existe un archivo " & Archivo & " en la carpeta destino." & vbNewLine & vbNewLine & "Desea eliminar el archivo existente y continuar con el proceso? ", MsgBoxStyle.YesNo, StrAplicacion) = MsgBoxResult.Yes Then
                Kill(Archivo_Full)
            Else
                MsgBox("Proceso cancelado por usuario.", MsgBoxStyle.Critical, StrAplicacion)
                Exit Sub
            End If
        End If

        StatusStrip.Panels.Item(0).Text = "Ejecutando proceso..."
        ' The business object gets only the bare file name; the folder was given to it earlier
        ' through SetPath.
        Ret = oArchivoRepNeg.GenerarArchivo(Archivo, UIT, UITCantidad)
        If Ret = True Then
            If MsgBox("Archivo generado exitosamente. Desea visualizar el archivo creado?", MsgBoxStyle.YesNo, StrAplicacion) = MsgBoxResult.Yes Then
                Process.Start(Archivo_Full)
            End If
            ' The UIT fields are read again from the text boxes and stored with GuardarUIT, so the
            ' next DAOT selection can prefill them through ResUIT.
            If InStr(cboFormato.Text, "DAOT") > 0 Then
                If Trim(TxtCantUIT.Text) <> "" And Trim(TxtUit.Text) <> "" Then
                    UITCantidad = CLng(TxtCantUIT.Text)
                    UIT = TxtUit.Text
                    Ret = oArchivoRepNeg.GuardarUIT(UITCantidad, UIT)

                    If Ret = True Then
                    End If

                End If
            End If
        End If
        StatusStrip.Panels.Item(0).Text = ""
    End Sub

    Private Sub GenerarArchivoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerarArchivoToolStripButton.Click
        GenerarArchivo()
    End Sub

    Private Sub TópicoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TópicoToolStripMenuItem.Click
        Dim RutaEx As String, ContextId As Long
        Dim Long_Retorno As Long
        ' Strips the backslash plus the product name plus ".exe" (5 extra characters) to get the
        ' program folder. For "C:\App\GenArchivoRep.exe" and a 13-character product name, 18
        ' characters are removed, leaving "C:\App". This only works when the executable is named
        ' after ProductName.
        RutaEx = Microsoft.VisualBasic.Left(Application.ExecutablePath, Application.ExecutablePath.Length - (Application.ProductName.Length + 5))
        ' Command 15 is sent with the application's HelpContextID; the other help items send
        ' commands 2 and 0 with ID 0.
        ContextId = Val(HelpContextID)
        Long_Retorno = HTMLHelp_BaseCall(0, RutaEx & "\" & HelpFile, 15, ContextId)
    End Sub

    Private Sub BuscarAyudaSobreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuscarAyudaSobreToolStripMenuItem.Click
        Dim RutaEx As String, ContextId As Long
        Dim Long_Retorno As Long
        RutaEx = Microsoft.VisualBasic.Left(Application.ExecutablePath, Application.ExecutablePath.Length - (Application.ProductName.Length + 5))
        ContextId = Val(0)
        Long_Retorno = HTMLHelp_BaseCall(0, RutaEx & "\" & HelpFile, 2, ContextId)
    End Sub

    Private Sub UsoDeLaAyudaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsoDeLaAyudaToolStripMenuItem.Click
        Dim RutaEx As String, ContextId As Long
        Dim Long_Retorno As Long
        RutaEx = Microsoft.VisualBasic.Left(Application.ExecutablePath, Application.ExecutablePath.Length - (Application.ProductName.Length + 5))
        ContextId = Val(0)
        Long_Retorno = HTMLHelp_BaseCall(0, RutaEx & "\" & HelpFile, 0, ContextId)
    End Sub

    Private Sub AcercaDeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcercaDeToolStripMenuItem.Click
        ' Shows the application name and the two version strings built in SetConecction.
        Dim oVer As New Version
        oVer.Aplicacion = StrAplicacion
        oVer.versionAP = StrVersAplicacion
        oVer.versionS = StrVersSistema
        oVer.ShowDialog()
    End Sub

    Private Sub AyudaToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AyudaToolStripButton.Click
        Dim RutaEx As String, ContextId As Long
        Dim Long_Retorno As Long
        RutaEx = Microsoft.VisualBasic.Left(Application.ExecutablePath, Application.ExecutablePath.Length - (Application.ProductName.Length + 5))
        ContextId = Val(HelpContextID)
        Long_Retorno = HTMLHelp_BaseCall(0, RutaEx & "\" & HelpFile, 15, ContextId)
    End Sub

    ''' <summary>
    ''' Resets the folder and the filters and builds a new ArchivoRepNeg. The state of the previous
    ''' object is therefore left behind, and its lists and dates are reloaded. Clearing a checkbox
    ''' that was set raises its CheckedChanged handler, which forwards false to whichever object is
    ''' current at that moment.
    ''' </summary>
    Private Function Limpiar() As Boolean
        txtPath.Text = ""
        chkBodegaCons.Checked = False

        InitializeParameters()
        InitializeObject()
        InitializeControls()

        txtProductoIni.Text = ""
        txtProductoFin.Text = ""

        chkProdStock.Checked = False
        chkProdMovto.Checked = False
        chkBodegaCons.Checked = False

        Me.Enabled = True
        StatusStrip.Panels.Item(0).Text = ""
        Me.Refresh()
        cboFormato.Focus()
    End Function

    Private Sub NuevoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoToolStripButton.Click
        Limpiar()
    End Sub

    Private Sub LimiparToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimiparToolStripMenuItem.Click
        Limpiar()
    End Sub

    Private Sub SalirToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem.Click
        End
    End Sub

    Private Sub GenerarArchivoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerarArchivoToolStripMenuItem.Click
        GenerarArchivo()
    End Sub

    ''' <summary>
    ''' For DAOT formats, a non-empty check text from list 22 disables all three generate entry
    ''' points and hides the UIT fields until Limpiar or another format is chosen. With no problems,
    ''' the fields are shown and prefilled from stored values. The ledger format always enables
    ''' generation and hides the UIT fields. Formato_HabilitaCampos then sets the filters.
    ''' </summary>
    Private Sub Formato_Inicializar(ByVal Formato As String)
        Dim Ret As Object
        Dim Retorno, Resultado As String
        Dim Pos As Long
        Retorno = "" : Ret = ""

        If Formato <> "Libro Mayor Auxiliar" Then
            oArchivoRepNeg.ListValue(22, Retorno)
            If Retorno <> "" Then
                MsgBox("Existen problemas que impiden que pueda ser generado correctamente el formato seleccionado." & vbNewLine & "Verifique lo siguiente :" & vbNewLine & Retorno & vbNewLine & vbNewLine & "Presione Limpiar una vez corregido lo anterior, o si lo desea seleccione otro reporte.", MsgBoxStyle.Critical, StrAplicacion)
                cmdUGenerar.Enabled = False
                GenerarArchivoToolStripButton.Enabled = False
                GenerarArchivoToolStripMenuItem.Enabled = False
                TxtUit.Visible = False
                lblUit.Visible = False
                TxtCantUIT.Visible = False
            Else
                cmdUGenerar.Enabled = True
                GenerarArchivoToolStripButton.Enabled = True
                GenerarArchivoToolStripMenuItem.Enabled = True
                TxtUit.Visible = True
                lblUit.Visible = True
                TxtCantUIT.Visible = True
                TxtUit.Text = ""
                TxtCantUIT.Text = ""

                Ret = oArchivoRepNeg.ResUIT("DAOT_COSTOS")

                Resultado = Ret
                If Resultado <> "" Then
                    ' Stored values have the form quantity#amount. For "12#4500", Pos is 3, so the
                    ' quantity is Mid(1, 2) = 12 and the amount is everything after "#", which is
                    ' 4500.
                    Pos = InStr(Resultado, "#")
                    ResVCant_Costo = Mid(Resultado, 1, Pos - 1)
                    ResVMonto_Costo = Mid(Resultado, Pos + 1, Len(Resultado))

                End If

                Ret = ""
                Ret = oArchivoRepNeg.ResUIT("DAOT_INGRESOS")


                Resultado = Ret

                If Resultado <> "" Then

                    Pos = InStr(Resultado, "#")
                    ResVCant_Ingreso = Mid(Resultado, 1, Pos - 1)
                    ResVMonto_Ingreso = Mid(Resultado, Pos + 1, Len(Resultado))

                End If

                If InStr(Formato, "Costos") > 0 Then

                    ' The fields are only prefilled when a nonzero amount has been stored for this
                    ' DAOT kind.
                    If ResVMonto_Costo <> 0 Then
                        TxtCantUIT.Text = ResVCant_Costo
                        TxtUit.Text = ResVMonto_Costo
                    End If

                ElseIf InStr(Formato, "Ingresos") > 0 Then

                    If ResVMonto_Ingreso <> 0 Then
                        TxtCantUIT.Text = ResVCant_Ingreso
                        TxtUit.Text = ResVMonto_Ingreso
                    End If

                End If


            End If
        Else
            cmdUGenerar.Enabled = True
            GenerarArchivoToolStripButton.Enabled = True
            GenerarArchivoToolStripMenuItem.Enabled = True
            TxtUit.Visible = False
            lblUit.Visible = False
            TxtCantUIT.Visible = False
        End If

        Formato_HabilitaCampos(Formato)
    End Sub

    ''' <summary>
    ''' Product and warehouse filters only apply to the ledger format. Other formats clear and
    ''' disable them, and unchecking the boxes forwards false through their CheckedChanged handlers.
    ''' The ledger branch re-enables them but leaves the checkboxes as they are.
    ''' </summary>
    Private Sub Formato_HabilitaCampos(ByVal Formato As String)

        If Formato <> "Libro Mayor Auxiliar" Then
            Label2.Enabled = False
            Label8.Enabled = False
            txtProductoIni.Text = ""
            txtProductoFin.Text = ""
            txtProductoIni.Enabled = False
            txtProductoFin.Enabled = False
            cmdUHelpProdIni.Enabled = False
            cmdUHelpProdFin.Enabled = False
            Label11.Enabled = False
            Label12.Enabled = False
            cboBodegaIni.Enabled = False
            cboBodegaFin.Enabled = False
            cboBodegaIni.SelectedIndex = -1
            cboBodegaFin.SelectedIndex = -1
            Label3.Enabled = False
            Label6.Enabled = False
            Label7.Enabled = False
            chkProdMovto.Checked = False
            chkProdStock.Checked = False
            chkBodegaCons.Checked = False
            chkProdMovto.Enabled = False
            chkProdStock.Enabled = False
            chkBodegaCons.Enabled = False
        Else
            Label2.Enabled = True
            Label8.Enabled = True
            txtProductoIni.Text = ""
            txtProductoFin.Text = ""
            txtProductoIni.Enabled = True
            txtProductoFin.Enabled = True
            cmdUHelpProdIni.Enabled = True
            cmdUHelpProdFin.Enabled = True
            Label11.Enabled = True
            Label12.Enabled = True
            cboBodegaIni.Enabled = True
            cboBodegaFin.Enabled = True
            Label3.Enabled = True
            Label6.Enabled = True
            Label7.Enabled = True
            chkProdMovto.Enabled = True
            chkProdStock.Enabled = True
            chkBodegaCons.Enabled = True
        End If
    End Sub

    Private Sub FormulasToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormulasToolStripMenuItem4.Click
        Dim frm As Formulas = New Formulas(oArchivoRepNeg)
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Formulas is disabled while the ledger format is selected, and re-enabled for any other
    ''' format.
    ''' </summary>
    Private Sub AdministraciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdministraciónToolStripMenuItem.Click
        If cboFormato.Text = "Libro Mayor Auxiliar" Then
            FormulasToolStripMenuItem4.Enabled = False
        Else
            FormulasToolStripMenuItem4.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' gTitleMsg is set here, before Load, because SetConecction uses it for error boxes.
    ''' IniciarSkin runs before InitializeComponent so the shared skin object exists for the first
    ''' Paint.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        gTitleMsg = "Raltaren ERP - Generación de Archivos de Reportes"

        'Tell .NET to initialize the Skin Framework.  This line of code should
        '  precede the call to InitializeComponent().

        Dim bInit As XtremeSkinFramework.SkinFrameworkGlobalSettingsClass
        bInit = New XtremeSkinFramework.SkinFrameworkGlobalSettingsClass
        bInit.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & vbNewLine & _
                        "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & vbNewLine & _
                        "VALIDATE-CODE: XXX-XXX-XXX-XXX"

        IniciarSkin()
        InitializeComponent()
    End Sub

    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        CambioSkin()
    End Sub

    Private Sub cmdUGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUGenerar.Click
        GenerarArchivo()
    End Sub

    ''' <summary>
    ''' Same as cmdPath_Click: the chosen folder, or Nothing on cancel, goes to both the business
    ''' object and txtPath.
    ''' </summary>
    Private Sub cmdUPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUPath.Click
        Dim Carpeta As String
        Carpeta = ""
        Carpeta = Buscar_Carpeta("Seleccione la carpeta de destino para archivo a generar...", "")
        oArchivoRepNeg.SetPath(Carpeta)
        txtPath.Text = Carpeta
    End Sub
    ''' <summary>
    ''' Same lookup as cmdHelpProdIni_Click: product code from Retorno(1), then normalized by
    ''' Control_LostFocus.
    ''' </summary>
    Private Sub cmdUHelpProdIni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUHelpProdIni.Click
        Dim Retorno() As String, bRet As Boolean
        Dim Valor As Object
        ReDim Retorno(3)

        Valor = ""
        bRet = Call_ConsF8("PRODUCTOCOSTEABLE", "Comercial.qry", gEmpresa, Retorno)
        txtProductoIni.Text = Retorno(1)

        Valor = oArchivoRepNeg.Control_LostFocus("txtProductoIni", txtProductoIni.Text)
        txtProductoIni.Text = Valor
    End Sub
    Private Sub cmdUHelpProdFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUHelpProdFin.Click
        Dim Retorno() As String, bRet As Boolean
        Dim Valor As Object
        ReDim Retorno(3)

        Valor = ""
        bRet = Call_ConsF8("PRODUCTOCOSTEABLE", "Comercial.qry", gEmpresa, Retorno)
        txtProductoFin.Text = Retorno(1)

        Valor = oArchivoRepNeg.Control_LostFocus("txtProductoFin", txtProductoFin.Text)
        txtProductoFin.Text = Valor
    End Sub
End Class
