Imports SYSADEX.Framework
Imports System.Drawing
Imports Selmetra
Imports Evtazo

Public Class Version

    Public versionAP As String
    Public versionS As String
    Public Aplicacion As String
    Private Shared oCambioFacing As cambioFacingCore

#Region " Código generado por el Diseñador de Windows Forms "
    Private bCambiarSkin As Boolean = True

    Private Sub IniciarSkin()
        oCambioFacing = New SYSADEX.Framework.cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    Private Sub CambioSkin()
        If bCambiarSkin = False Then
            Exit Sub
        End If
        ' Cleared before applying so later paints return at once. Each Version instance
        ' applies its own skin once.
        bCambiarSkin = False
        Dim ComboTipoAplicacion As String = ""

        oCambioFacing.setFacingWinForm(Color.White, ComboTipoAplicacion, Nothing)

    End Sub

    Public Sub New(
                    )
        MyBase.New()

        'Llamada necesaria para el Diseñador de Windows Forms.
        IniciarSkin()
        InitializeComponent()
    End Sub

    'Evento que se genera al pintar la ventana
    Private Sub Version_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        CambioSkin()
    End Sub

#End Region

    ''' <summary>
    ''' Runs once per instance, before first display. Set versionAP, versionS and Aplicacion before
    ''' Show, because later changes are not copied.
    ''' </summary>
    Private Sub Version_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LblVerSistema.Text = versionS
        LblVerAplicacion.Text = versionAP
        LblAplicacion.Text = Aplicacion

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Hiding keeps the instance alive, so it can be shown again.
        Me.Hide()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
