' Stand-in for Codejock's skin ActiveX control (no ActiveX here): a plain, hidden control that the
' forms add to themselves. Skins are not rendered; the forms keep the WinForms look and the colours
' that SYSADEX.Framework.cambioFacingCore sets.

Public Class AxSkinFramework
    Inherits System.Windows.Forms.Control

    Public Sub New()
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Takes the .cjstyles file and its ini section; nothing is drawn from them.
    ''' </summary>
    Public Sub LoadSkin(ByVal FileName As String, ByVal IniFileName As String)
    End Sub
End Class
