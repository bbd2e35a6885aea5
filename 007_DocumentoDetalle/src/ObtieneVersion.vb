Imports Infragistics.Win
Imports SYSADEX.Framework
''' <summary>
''' Shows the name and version of a system and an application in a dialog. A caller fills the four
''' public fields through Get_ParametrosHelp, the Load handler copies them into labels, and the
''' accept button closes the form. The constructor creates the facing helper, and the first Paint
''' uses it to restyle the form with a white background.
''' </summary>
Public Class ObtieneVersion

    Public oNameSistema, oVerSistema, oNameApp, oVerApp As String

    Private oCambioFacing As SYSADEX.Framework.cambioFacingCore

    Public Sub New()
        ' The helper must exist before any Paint, because CambioSkin uses it without a null check.
        IniciarSkin()
        InitializeComponent()
    End Sub

    Private bCambiarSkin As Boolean = True
    Private Sub IniciarSkin()
        oCambioFacing = New SYSADEX.Framework.cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub
    Private Sub CambioSkin()
        ' The flag is per instance, so only the first paint of each form restyles.
        If Not bCambiarSkin Then Exit Sub
        bCambiarSkin = False
        Dim sExtras = ""
        oCambioFacing.setFacingWinForm(System.Drawing.Color.White, sExtras, Nothing)
    End Sub

    Function Get_ParametrosHelp(ByVal NameApp As String, ByVal RutaApp As String, ByVal NameSistema As String, ByVal VerSistema As String) As Boolean
        Try
            ' Empty arguments fall back to fixed default names and versions.
            oNameSistema = IIf(NameSistema <> "", NameSistema, "RaltarenERP")
            oVerSistema = IIf(VerSistema <> "", VerSistema, "7.12")
            oNameApp = IIf(NameApp <> "", NameApp, "Aplicación")
            oVerApp = Strings.Left(RTrim(FileVersionInfo.GetVersionInfo(RutaApp).FileVersion), 4) & ".00 (0" & Replace(Strings.Right(RTrim(FileVersionInfo.GetVersionInfo(RutaApp).FileVersion), 2), ".", "") & ")"
            Return True
        Catch ex As Exception
            ' A path GetVersionInfo cannot read throws and lands here, while the three name and
            ' version fields set above keep their new values.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fields are read only here, so call Get_ParametrosHelp before showing the form.
    ''' </summary>
    Private Sub ObtieneVersion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lbl_Sistema.Text = oNameSistema
        Lbl_VerSistema.Text = oVerSistema
        Lbl_App.Text = oNameApp
        Lbl_VerApp.Text = oVerApp
    End Sub


    Private Sub Btn_Aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Btn_Aceptar_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Aceptar.Click
        Me.Close()
    End Sub

    Private Sub UltraGroupBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraGroupBox4.Click

    End Sub

    Private Sub FrmAcercaDe_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        CambioSkin()
    End Sub

End Class
