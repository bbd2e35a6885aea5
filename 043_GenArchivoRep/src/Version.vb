Public Class Version


public versionAP As String
public versionS As String
public Aplicacion As string

   ' Inicio Cambio
    Shared oCambioFacing As SYSADEX.Framework.cambioFacingCore
    Private Sub IniciarSkin()
        oCambioFacing = New SYSADEX.Framework.cambioFacingCore
        oCambioFacing.Init(Me)

    End Sub
    ''' <summary>
    ''' Shared, so the skin is applied once per process; a second Version instance skips it.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True ' Hacemos la validacion para que el skin solo se ejecute una vez
    Private Sub CambioSkin()

        If bCambiarSkin = False Then Exit Sub
        ' Cleared before applying, so later Paint events skip it even if setFacingWinForm throws.
        bCambiarSkin = False
        Dim sNomParamSkin As String = ""
        oCambioFacing.setFacingWinForm(Color.White, sNomParamSkin, Nothing)
    End Sub
    ' Termino Cambio


    Public Sub New()
    Dim oSkinSettings As New XtremeSkinFramework.SkinFrameworkGlobalSettingsClass
    oSkinSettings.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & Chr(13) & Chr(10) & _
                    "PRODUCT-ID: " & "Codejock.SkinFramework.ActiveX.v17.0" & Chr(13) & Chr(10) & _
                    "VALIDATE-CODE: " & "<VALIDATE-CODE>"
        ' inicio cambio
        IniciarSkin()
        InitializeComponent()
    End Sub

Private Sub Version_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

    CambioSkin()
End Sub

    Private Sub Version_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the fields before the first Show; Load runs once, so later changes are not shown.
        LblVerSistema.Text = versionS
        LblVerAplicacion.Text = versionAP
        LblAplicacion.Text = Aplicacion

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closing ends ShowDialog and gives the owner back; a modal dialog keeps its instance.
        Me.Close()
    End Sub
End Class
