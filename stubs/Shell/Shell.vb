' Stand-in for the Windows shell's COM object "Shell.Application" (no COM here): BrowseForFolder
' shows a FolderBrowserDialog and hands back the picked folder as the caller reads it (.Self.Path),
' or Nothing when the dialog is cancelled.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<ProgId("Shell.Application")>
Public Class Application

    ''' <summary>
    ''' Hwnd and Options are not used; RootFolder, when given, is where the dialog starts.
    ''' </summary>
    Public Function BrowseForFolder(ByVal Hwnd As Integer, ByVal Title As String, ByVal Options As Integer, Optional ByVal RootFolder As Object = Nothing) As Folder
        Using dlg As New FolderBrowserDialog
            dlg.Description = Title
            If RootFolder IsNot Nothing AndAlso CStr(RootFolder) <> "" Then dlg.SelectedPath = CStr(RootFolder)
            If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
            Return New Folder(dlg.SelectedPath)
        End Using
    End Function
End Class

''' <summary>
''' A folder picked by BrowseForFolder; Self is its item, whose Path is the folder's full path.
''' </summary>
Public Class Folder
    Private ReadOnly sPath As String

    Public Sub New(ByVal Path As String)
        sPath = Path
    End Sub

    Public ReadOnly Property Self As Folder
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            Return sPath
        End Get
    End Property
End Class
