' Test helper: the connection string of the database stand-in (stubs/SqlServer), read from its
' appsettings.json (port, first SQL login, database), always on this machine's loopback address.
Imports System.IO
Imports System.Text.RegularExpressions

Public NotInheritable Class TestDb
    Public Shared ReadOnly ConnectionString As String = Build()

    Private Shared Function Build() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do While dir IsNot Nothing AndAlso Not File.Exists(Path.Combine(dir, "stubs", "SqlServer", "appsettings.json"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        If dir Is Nothing Then Throw New FileNotFoundException("stubs/SqlServer/appsettings.json not found above " & AppDomain.CurrentDomain.BaseDirectory)
        Dim json As String = File.ReadAllText(Path.Combine(dir, "stubs", "SqlServer", "appsettings.json"))
        Dim port As String = Regex.Match(json, """Port""\s*:\s*(\d+)").Groups(1).Value
        Dim db As String = Regex.Match(json, """Database""\s*:\s*""([^""]*)""").Groups(1).Value
        Dim login As Match = Regex.Match(json, """Logins""\s*:\s*\{\s*""([^""]*)""\s*:\s*""([^""]*)""")
        Return "Server=127.0.0.1," & port & ";Database=" & db & ";User ID=" & login.Groups(1).Value & ";Password=" & login.Groups(2).Value
    End Function
End Class
