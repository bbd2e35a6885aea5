' Test helper: the connection string of the database stand-in (stubs/SqlServer), read from its
' appsettings.json (port, first SQL login, database), always on this machine's loopback address,
' Ejecutar, which runs one statement on it, FirmarCon, which signs in through the Flex32 stand-in, and
' CerrandoMensajes, which closes the message boxes a job shows.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public Module TestDb
    Public ReadOnly ConnectionString As String = Build()

    ''' <summary>
    ''' Runs sSql with valores as @p0, @p1, ... and returns the first column of its first row
    ''' (Nothing when it gives no rows).
    ''' </summary>
    Public Function Ejecutar(sSql As String, ParamArray valores() As Object) As Object
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(sSql, cn)
                For i As Integer = 0 To valores.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, valores(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs oJob signed in through the Flex32 stand-in, pointed (FLEX32_INI) at a settings file that
    ''' names company sEmpresa, user sUsuario and this database on server sServidor.
    ''' </summary>
    Public Sub FirmarCon(sEmpresa As String, sUsuario As String, sServidor As String, oJob As Action)
        Dim oCnn As New SqlConnectionStringBuilder(ConnectionString)
        Dim sIni As String = Path.GetTempFileName()
        File.WriteAllLines(sIni, {"Empresa=" & sEmpresa, "Usuario=" & sUsuario, "NombreEmpresa=Empresa " & sEmpresa, "TipoBD=SQLSERVER",
                                  "NivelAuditoria=1", "Servidor=" & sServidor, "UsuarioBD=" & oCnn.UserID, "PasswordBD=" & oCnn.Password,
                                  "BaseDatos=" & oCnn.InitialCatalog, "BaseDatosSeguridad=" & oCnn.InitialCatalog})
        Environment.SetEnvironmentVariable("FLEX32_INI", sIni)
        Try
            oJob()
        Finally
            Environment.SetEnvironmentVariable("FLEX32_INI", Nothing)
            File.Delete(sIni)
        End Try
    End Sub

    ''' <summary>
    ''' Runs oJob closing each form (a message box) once it is on screen, and gives their titles.
    ''' </summary>
    Public Function CerrandoMensajes(oJob As Action) As List(Of String)
        Dim titulos As New List(Of String)
        Dim cerrar As EventHandler = Sub(s, e)
                                         For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible).ToArray()
                                             titulos.Add(f.Text) : f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, cerrar
        Try
            oJob()
        Finally
            RemoveHandler Application.Idle, cerrar
        End Try
        Return titulos
    End Function

    Private Function Build() As String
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
End Module
