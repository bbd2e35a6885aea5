Imports SYSADEX.Framework

Public Class FormView

#Region " Codigo Cambio de SKIN DBF Facing Version 2.5 VB.Net "
    ''' <summary>
    ''' Shared, so each new FormView overwrites the instance held by earlier forms.
    ''' </summary>
    Private Shared oCambioFacing As cambioFacingCore
    Private Sub IniciarSkin()
        oCambioFacing = New cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub
    Private bCambiarSkin As Boolean = True
    Private Sub CambioSkin()

        ' Paint fires repeatedly, so this flag limits the skin change to the first paint of each
        ' form.
        If Not bCambiarSkin Then Exit Sub
        bCambiarSkin = False

        Dim sFont As String = ""

        oCambioFacing.setFacingWinForm(Color.White, sFont, Nothing)

    End Sub
#End Region

    Public Sub New()
        MyBase.New()

        ' Called before InitializeComponent, so Init gets the form before its designer controls
        ' are created.
        IniciarSkin()
        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

    End Sub

#Region "cambios para facing"
    Private Sub FormView_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        CambioSkin()
    End Sub

#End Region

End Class
