' Stand-in for Windows Notepad (notepad.exe): "notepad.exe FILE" shows the text file FILE in an editable
' window, as the programs that start it with Shell expect; a missing file opens an empty window.
Imports System.Drawing
Imports System.Windows.Forms

Public Module Notepad

    Public Sub Main(ByVal args As String())
        Dim sArchivo As String = String.Join(" ", args)
        Dim sCarpeta As String = IO.Path.GetDirectoryName(sArchivo)
        ' As on Windows, the case of the file's name does not matter.
        If Not IO.File.Exists(sArchivo) AndAlso sCarpeta <> "" AndAlso IO.Directory.Exists(sCarpeta) Then
            sArchivo = If(IO.Directory.GetFiles(sCarpeta).FirstOrDefault(Function(f) String.Equals(IO.Path.GetFileName(f), IO.Path.GetFileName(sArchivo), StringComparison.OrdinalIgnoreCase)), sArchivo)
        End If
        Dim oForm As New Form With {.Text = IO.Path.GetFileName(sArchivo) & " - Bloc de notas", .Size = New Size(700, 500)}
        Dim oTexto As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill,
                                        .Font = New Font(FontFamily.GenericMonospace, 9)}
        If IO.File.Exists(sArchivo) Then oTexto.Text = IO.File.ReadAllText(sArchivo)
        oForm.Controls.Add(oTexto)
        Application.Run(oForm)
    End Sub

End Module
