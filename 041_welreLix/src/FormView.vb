' Applies a skin to the form: the constructor builds a shared skinning helper bound to this form,
' and the first paint in the process applies a white skin with an empty style file name.
Imports SYSADEX.Framework

Public Class FormView
    Inherits System.Windows.Forms.Form

    Public orden2 As Boolean = False
    ''' <summary>
    ''' Shared by all instances; each new form replaces it with a helper bound to itself.
    ''' </summary>
    Shared oCambioFacing As cambioFacingCore

    Public resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormView))

    ''' <summary>
    ''' Shared, so only the first paint of any instance applies the skin.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True

    Private Sub IniciarSkin()
        oCambioFacing = New cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    Private Sub CambioSkin()
        If bCambiarSkin = False Then
            Return
        End If
        ' Cleared before applying, so later paints return at once.
        bCambiarSkin = False
        Dim sArchivoEstilos As String = ""

        oCambioFacing.setFacingWinForm(Color.White, sArchivoEstilos, Nothing)


    End Sub

    Public Sub New()

        MyBase.New()

        Dim objSkinFrameworkApp As New XtremeSkinFramework.SkinFrameworkGlobalSettings
        objSkinFrameworkApp.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & vbNewLine & _
        "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & vbNewLine & _
        "VALIDATE-CODE: YOUR-VALIDATE-CODE"

        ' Runs before InitializeComponent, so the helper is bound before controls exist.
        IniciarSkin()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub


    Private Sub FormView_Paint(ByVal sender As Object, _
                               ByVal e As System.Windows.Forms.PaintEventArgs) _
                               Handles MyBase.Paint

        ' Paint fires often; the shared flag limits skinning to one call.
        CambioSkin()


    End Sub

End Class
