' Stand-in for the Flex32 sign-in COM component (no COM and no sign-in service here). Logon signs in
' the user and company that the settings file names and hands back an RDO.rdoConnection whose Connect
' string points at the database named there: BaseDatos for a program, BaseDatosSeguridad for the "*"
' logon. The settings file is Flex32.ini beside this dll, or the file that the environment variable
' FLEX32_INI names. It makes no licence decision.

Imports System.Collections.Generic
Imports System.IO

''' <summary>
''' The interface through which callers reach Logon, as COM interop names it.
''' </summary>
Public Interface _Security
    Function Logon(ByRef Conexion As RDO.rdoConnection, ByVal sSistema As String, ByVal sComponente As String,
                   ByVal sVersion As String, Optional ByVal Reservado As Object = Nothing) As Integer
End Interface

Public Class Security
    Implements _Security

    ''' <summary>
    ''' Logon's result when a setting that the sign-in needs is missing.
    ''' </summary>
    Private Const LogonRechazado As Integer = 2

    Public Property MiApp As Object
    Public Property token As String = ""

    Public ReadOnly Property empresa As String = ""
    Public ReadOnly Property Usuario As String = ""
    Public ReadOnly Property PassWord As String = ""
    Public ReadOnly Property NombreEmpresa As String = ""
    Public ReadOnly Property TipoBD As String = ""
    Public ReadOnly Property Linea As String = ""
    Public ReadOnly Property NivelAuditoria As String = ""
    Public ReadOnly Property permisos As String = ""
    Public ReadOnly Property PermisosParam As String = ""
    Public ReadOnly Property Sistema As String = ""
    Public ReadOnly Property Componente As String = ""
    Public ReadOnly Property version As String = ""

    ''' <summary>
    ''' Returns 0 when signed in, LogonRechazado when Empresa, Usuario, Servidor, UsuarioBD or the
    ''' database is not set. A Nothing connection is created.
    ''' </summary>
    Public Function Logon(ByRef Conexion As RDO.rdoConnection, ByVal sSistema As String, ByVal sComponente As String,
                          ByVal sVersion As String, Optional ByVal Reservado As Object = Nothing) As Integer Implements _Security.Logon
        Dim oSettings As Dictionary(Of String, String) = LeerSettings()
        Dim oConf = Function(sKey As String) If(oSettings.ContainsKey(sKey), oSettings(sKey), "")
        Dim sBaseDatos As String = If(sSistema = "*", "BaseDatosSeguridad", "BaseDatos")

        For Each sKey As String In New String() {"Empresa", "Usuario", "Servidor", "UsuarioBD", sBaseDatos}
            If oConf(sKey) = "" Then Return LogonRechazado
        Next

        _empresa = oConf("Empresa")
        _Usuario = oConf("Usuario")
        _PassWord = oConf("PassWord")
        _NombreEmpresa = oConf("NombreEmpresa")
        _TipoBD = oConf("TipoBD")
        _Linea = oConf("Linea")
        _NivelAuditoria = oConf("NivelAuditoria")
        _permisos = oConf("Permisos")
        _PermisosParam = oConf("PermisosParam")
        _Sistema = sSistema
        _Componente = sComponente
        _version = sVersion

        If Conexion Is Nothing Then Conexion = New RDO.rdoConnection
        Conexion.Connect = "SERVER=" & oConf("Servidor") & ";UID=" & oConf("UsuarioBD") & ";PWD=" & oConf("PasswordBD") &
                           ";DATABASE=" & oConf(sBaseDatos)
        Return 0
    End Function

    ''' <summary>
    ''' Ends the sign-in: the user and company are cleared.
    ''' </summary>
    Public Function Logoff(Optional ByVal Reservado As Object = Nothing) As Integer
        _empresa = ""
        _Usuario = ""
        _PassWord = ""
        _permisos = ""
        _PermisosParam = ""
        Return 0
    End Function

    ''' <summary>
    ''' Reads the Key=Value lines of the settings file; ";" starts a comment.
    ''' </summary>
    Private Shared Function LeerSettings() As Dictionary(Of String, String)
        Dim oConf As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim sFile As String = Environment.GetEnvironmentVariable("FLEX32_INI")

        If String.IsNullOrEmpty(sFile) Then
            sFile = Path.Combine(Path.GetDirectoryName(GetType(Security).Assembly.Location), "Flex32.ini")
        End If
        If File.Exists(sFile) Then
            For Each sLine As String In File.ReadAllLines(sFile)
                Dim iPos As Integer = sLine.IndexOf("="c)
                If iPos > 0 AndAlso Not sLine.TrimStart().StartsWith(";") Then
                    oConf(sLine.Substring(0, iPos).Trim()) = sLine.Substring(iPos + 1).Trim()
                End If
            Next
        End If
        Return oConf
    End Function
End Class

''' <summary>
''' The creatable class behind Security, as COM interop names it.
''' </summary>
Public Class SecurityClass
    Inherits Security
End Class

''' <summary>
''' The program that signs in, handed to Security.MiApp.
''' </summary>
Public Class App
    Public ReadOnly Path As String

    Public Sub New(ByVal Path As String)
        Me.Path = Path
    End Sub
End Class
