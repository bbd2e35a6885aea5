' Main window of a Windows Forms program. Its constructor registers a license for the skinning
' component, creates a shared facing object bound to the form, and then builds the designer
' controls. The facing is applied with a white base color on the first paint only, guarded by a
' shared flag. Disposal releases the designer component container before the base form.
Imports System.Data.SqlClient
Partial Public Class FrmMain
	Inherits System.Windows.Forms.Form
    Private DBTable As New DBTable
	Public Version As System.Version

    ''' <summary>
    ''' A Declare without a charset keyword marshals strings as ANSI, which matches the HtmlHelpA
    ''' entry point of hhctrl.ocx.
    ''' </summary>
    Private Declare Function HTMLHelp_BaseCall Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer
    Private Shared oCambioFacing As SYSADEX.Framework.cambioFacingCore
    ''' <summary>
    ''' This flag is shared across all instances, so the facing is applied once per process rather
    ''' than once per form.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True

    Private Sub IniciarSkin()
        ' oCambioFacing is a shared field, so constructing another FrmMain replaces the facing
        ' object that was initialized for the previous form.
        oCambioFacing = New SYSADEX.Framework.cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub
    Private Sub CambioSkin()
        If Not bCambiarSkin Then Exit Sub
        ' The flag is cleared before setFacingWinForm runs, so later paints skip the work even if
        ' that call throws.
        bCambiarSkin = False
        Dim IconoMenu As String = ""
        oCambioFacing.setFacingWinForm(System.Drawing.Color.White, IconoMenu, Nothing)
    End Sub

    Sub New()
		MyBase.New()

        ' The license is set before IniciarSkin creates any skin object.
        Dim oLicense As New XtremeSkinFramework.SkinFrameworkGlobalSettingsClass
        oLicense.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & vbCrLf & _
            "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & vbCrLf & _
            "VALIDATE-CODE: <validate-code>"
        ' IniciarSkin runs before InitializeComponent, so Init receives the form before its
        ' designer controls exist.
        IniciarSkin()
        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' This handler fires on every repaint, but only the first reaches setFacingWinForm. By then
    ''' the window handle already exists.
    ''' </summary>
    Private Sub FrmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        'Cargar el Skin
        CambioSkin()
    End Sub

    'Se utiliza el Dispose del formulario para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is released only on an explicit Dispose, not on the finalizer
        ' path.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in other parts of this partial class attach to these controls
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents F8ClaseDocto As System.Windows.Forms.Button
    Friend WithEvents TxtClaseDocto As System.Windows.Forms.TextBox
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents DD_Format As System.Windows.Forms.ComboBox
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents CmdComentario As System.Windows.Forms.Button

End Class
