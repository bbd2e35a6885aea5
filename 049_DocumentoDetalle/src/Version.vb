''' <summary>
''' Copies three public string fields into labels when the form loads, so callers must set them
''' before the form is first shown.
''' </summary>
Public Class Version
    Public versionAP As String
    Public versionS As String
    Public Aplicacion As String

    Private Sub Version_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblVerSistema.Text = versionS
        LblVerAplicacion.Text = versionAP
        LblAplicacion.Text = Aplicacion
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Hides instead of closing, so the form instance and its field values remain available if
        ' it is shown again.
        Me.Hide()
    End Sub
End Class
