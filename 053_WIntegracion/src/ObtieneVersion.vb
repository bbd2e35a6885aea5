''' <summary>
''' Shows system and application names and versions on a form; callers must call Get_ParametrosHelp
''' before the form loads, because the Load handler only copies the four public fields into labels.
''' </summary>
Public Class ObtieneVersion
    Public oNameSistema As String
    Public oVerSistema As String
    Public oNameApp As String
    Public oVerApp As String

    Function Get_ParametrosHelp(ByVal NameApp As String, ByVal RutaApp As String, ByVal NameSistema As String, ByVal VerSistema As String) As Boolean
        Dim resp As Boolean
        Try

            ' Empty name or version arguments fall back to fixed defaults.
            oNameSistema = IIf(NameSistema <> "", NameSistema, "RaltarenERP")
            oVerSistema = IIf(VerSistema <> "", VerSistema, "7.12.0.2")
            oNameApp = IIf(NameApp <> "", NameApp, "Aplicación")
            ' The version is read from the file at RutaApp; if this throws, the fields set above
            ' remain and the function returns False.
            oVerApp = FileVersionInfo.GetVersionInfo(RutaApp).FileVersion
            resp = True
        Catch ex As Exception
            resp = False
        End Try

        Return resp
    End Function

    Private Sub ObtieneVersion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Lbl_Sistema.Text = Me.oNameSistema
        Me.Lbl_VerSistema.Text = Me.oVerSistema
        Me.Lbl_App.Text = Me.oNameApp
        Me.Lbl_VerApp.Text = Me.oVerApp

    End Sub

    Private Sub Btn_Aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Btn_Aceptar_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Aceptar.Click
        Me.Close()
    End Sub
End Class
