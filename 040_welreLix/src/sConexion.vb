' Opens the application's database sessions through a security logon component and publishes the
' results on the shared ParamGeneralesSeguridadERP object, which the caller must assign before
' conect runs. conect logs on for the application and turns the returned ODBC connect string into
' a SqlClient one with ConstruyeConexNet. It opens that connection and copies the session values
' onto the shared object. It then logs on again for the security database, opens a second
' connection through ConstruyeConexNetSecurity, decodes permissions with PermisosUsuario and keeps
' that connection in ConexionNetSecurity1. RegistraTransacciones and Llena_cod_fecha_hora write
' audit rows over that kept connection, so they only work after conect has returned True.
Option Strict Off
Option Explicit On

Imports CtrlFlex
Imports elvavelParamGeneralesCE
Imports elvavelUtils
Imports System.IO
Imports RDO

Public Class sConexion
    ''' <summary>
    ''' Overwritten by every ConstruyeConexNet or ConstruyeConexNetSecurity call. After conect they
    ''' hold the security database's values, while the Bd* properties keep the application
    ''' database's values copied in between.
    ''' </summary>
    Dim Servidor As String
    Dim BaseDatos As String
    Dim Password As String
    Dim Usuario As String
    ''' <summary>
    ''' The open security connection stored by conect for auditing. Until conect succeeds it is a
    ''' new, unopened connection, so RegistraTransacciones would fail on it.
    ''' </summary>
    Dim ConexionNetSecurity1 As New SqlClient.SqlConnection
    Public ParamGeneralesSeguridadERP As elvavelParamGeneralesCE.IParamSeguridadERP

    ''' <summary>
    ''' Scratch state filled by Llena_cod_fecha_hora and read by RegistraTransacciones within one
    ''' call. Fecha is rewritten there into an SQL CONVERT expression.
    ''' </summary>
    Dim StrComponente As String = ""
    Dim CodLog As Double = 0
    Dim Fecha As String = ""
    Dim hora As String = ""

    ''' <summary>
    ''' Logs on twice: first for this application's system, component and version, then with "*"
    ''' for the security database. Any exception shows a message and returns False. A refused
    ''' logon returns False with no message.
    ''' </summary>
    Public Function conect() As Boolean
        ' ConexionNET stays open after success and is handed to the shared object as
        ' BdConexionNet. ConexionODBC is only read after Logon returns 0, so the code relies on
        ' Logon having filled it.
        Dim ConexionNET As New SqlClient.SqlConnection
        Dim ConexionNetSecurity As New SqlClient.SqlConnection
        Dim ConexionODBC As rdoConnection = Nothing


        'Configuracion necesaria para la liberación de la licencia

        Dim CSecurity As New Flex32.Security
        Dim CCtrlFlex As New CtrlFlex.CtrlFlexControl
        Dim StrConex As String
        Dim strConex2 As String

        '-----------------------------------------------------
        ' 1) Conexion con seguridad
        Try
            With CSecurity
                ' The security component receives the executable path wrapped in App, plus a token
                ' from CtrlFlex, before Logon is called.
                .MiApp = New App(System.Windows.Forms.Application.ExecutablePath)
                .token = CCtrlFlex.GetToken

                ' A result of 0 means accepted. The empty Then branch falls through, and any other
                ' value returns False without closing or showing anything.
                If CType(CSecurity, Flex32._Security).Logon(ConexionODBC, ParamGeneralesSeguridadERP.ApSistema, ParamGeneralesSeguridadERP.ApComponente, ParamGeneralesSeguridadERP.ApVersion, Nothing) = 0 Then
                Else
                    Return False
                End If
            End With

            ' Parses SERVER, UID, PWD and DATABASE out of the ODBC connect string. As a side
            ' effect this overwrites the Servidor, Usuario, Password and BaseDatos fields.
            StrConex = ConstruyeConexNet(ConexionODBC.Connect)

            ' MultipleActiveResultSets lets several readers stay open at once on this shared
            ' connection. Persist Security Info keeps the password readable in ConnectionString
            ' after Open.
            ConexionNET.ConnectionString = StrConex + ";Persist Security Info=True;MultipleActiveResultSets=True"
            ConexionNET.Open()


            ' The session values are resolved by the successful Logon, so they are copied only
            ' after it and overwrite what the caller put in for system, component and version.
            ParamGeneralesSeguridadERP.ApComponente = CSecurity.Componente
            ParamGeneralesSeguridadERP.ApSistema = CSecurity.Sistema
            ParamGeneralesSeguridadERP.ApVersion = CSecurity.version
            ParamGeneralesSeguridadERP.ApLinea = CSecurity.Linea
            ParamGeneralesSeguridadERP.ApEmpresa = CSecurity.empresa
            ParamGeneralesSeguridadERP.ApNivelAuditoria = CSecurity.NivelAuditoria
            ParamGeneralesSeguridadERP.ApNombreEmpresa = CSecurity.NombreEmpresa
            ParamGeneralesSeguridadERP.ApPassword = CSecurity.PassWord
            ParamGeneralesSeguridadERP.ApPermisos = CSecurity.permisos
            ParamGeneralesSeguridadERP.ApPermisosParam = CSecurity.PermisosParam
            ParamGeneralesSeguridadERP.ApUsuario = CSecurity.Usuario

            ' These fields still hold the application database values here because
            ' ConstruyeConexNet just ran. The later security parse changes the fields but not
            ' these properties.
            ParamGeneralesSeguridadERP.BdBaseDatos = BaseDatos
            ParamGeneralesSeguridadERP.BdConexionNet = ConexionNET
            ParamGeneralesSeguridadERP.BdPassword = Password
            ParamGeneralesSeguridadERP.BdServidor = Servidor
            ParamGeneralesSeguridadERP.BdStrConexionNet = StrConex
            ParamGeneralesSeguridadERP.BdStrConexionODBC = ConexionODBC.Connect
            ParamGeneralesSeguridadERP.BdTipoBD = CSecurity.TipoBD
            ParamGeneralesSeguridadERP.BdUsuario = Usuario


            ' Only the connect string was needed from the ODBC connection. The .NET connection
            ' remains open.
            ConexionODBC.Close()

        Catch ex As Exception
            ' Cleanup errors while closing ODBC are swallowed so that the message and the False
            ' result still follow.
            ConexionNET.Dispose()
            If ConexionODBC IsNot Nothing Then
                Try
                    ConexionODBC.Close()
                Catch
                End Try
            End If
            MsgBox("Error durante conexión", MsgBoxStyle.Information)
            Return False
        End Try

        '--------------------------------------------------------------
        ' 2)  Conexion con la base de datos de SEGURIDAD
        Try

            ' Reset so that the second Logon starts from Nothing rather than from the connection
            ' closed above.
            ConexionODBC = Nothing

            ' Uses "*" for system and component and the version resolved by the first logon.
            If CType(CSecurity, Flex32._Security).Logon(ConexionODBC, "*", "*", CSecurity.version, Nothing) = 0 Then


                strConex2 = ConstruyeConexNetSecurity(ConexionODBC.Connect)
                ConexionNetSecurity.ConnectionString = strConex2
                ConexionNetSecurity.Open()

                ' Passes ApPermisos from the first logon. When it is non-empty, PermisosUsuario
                ' skips its query and takes parameters from ApPermisosParam.
                PermisosUsuario(ConexionNetSecurity, ParamGeneralesSeguridadERP.ApPermisos)

                Me.ConexionNetSecurity1 = ConexionNetSecurity

                ConexionODBC.Close()

            Else
                Return False
            End If


        Catch ex As Exception
            ConexionNetSecurity.Dispose()
            If ConexionODBC IsNot Nothing Then
                Try
                    ConexionODBC.Close()
                Catch
                End Try
            End If
            MsgBox("Error durante conexión de Seguridad", MsgBoxStyle.Information)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Decodes a positional permission string and a keyword list into PermisosAp flags. Example
    ''' "RW-D": Leer true, Grabar true, Ejecutar false (position 3 is "-"), Borrar true (last
    ''' character). Mid returns "" past the end, so "R" gives Leer true and everything else false.
    ''' An empty permission string or an empty parameter string leaves the matching flags unchanged.
    ''' </summary>
    Public Sub PermisosUsuario(ByVal ConexionNetSecurity As SqlClient.SqlConnection, Optional ByVal StrPermisos As String = "")
        Dim Comand As New SqlClient.SqlCommand
        Dim Reader As SqlClient.SqlDataReader
        Dim StrConsulta As String
        Dim StrParam As String = ""

        Comand.Connection = ConexionNetSecurity
        If StrPermisos = "" Then
            StrConsulta = "select coalesce(permisos,'') permisos,coalesce(parametro,'') parametro " & _
                          "from seg_permiso " & _
                          "where sistema=@SISTEMA " & _
                          "and componente=@COMPONENTE " & _
                          "and empresa=@EMPRESA " & _
                          "and usr=@USUARIO"

            ' If(x, "") replaces Nothing with an empty string so that every parameter has a value.
            Comand.Parameters.AddWithValue("@SISTEMA", If(ParamGeneralesSeguridadERP.ApSistema, ""))
            Comand.Parameters.AddWithValue("@COMPONENTE", If(ParamGeneralesSeguridadERP.ApComponente, ""))
            Comand.Parameters.AddWithValue("@EMPRESA", If(ParamGeneralesSeguridadERP.ApEmpresa, ""))
            Comand.Parameters.AddWithValue("@USUARIO", If(ParamGeneralesSeguridadERP.ApUsuario, ""))
            Comand.CommandText = StrConsulta
            Reader = Comand.ExecuteReader
            ' Only the first matching row is used. With no row, StrPermisos stays "" and the
            ' permission flags are not touched. COALESCE keeps DBNull out of the string
            ' assignments.
            If Reader.Read Then
                StrPermisos = Reader("Permisos")
                StrParam = Reader("Parametro")
            End If
            Reader.Close()
        Else
            ' Permissions came from the caller, so the parameter text comes from the first logon's
            ' ApPermisosParam.
            StrParam = ParamGeneralesSeguridadERP.ApPermisosParam
        End If

        If StrPermisos <> "" Then
            If Left(StrPermisos, 1) = "R" Then
                ParamGeneralesSeguridadERP.PermisosAp.Leer = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Leer = False
            End If

            If Mid(StrPermisos, 2, 1) = "W" Then
                ParamGeneralesSeguridadERP.PermisosAp.Grabar = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Grabar = False
            End If

            If Mid(StrPermisos, 3, 1) = "X" Then
                ParamGeneralesSeguridadERP.PermisosAp.Ejecutar = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Ejecutar = False
            End If

            If Right(StrPermisos, 1) = "D" Then
                ParamGeneralesSeguridadERP.PermisosAp.Borrar = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Borrar = False
            End If


        End If


        ' Upper-casing makes keyword matching case-insensitive.
        StrParam = UCase(StrParam)

        If StrParam <> "" Then

            'ANULA
            If StrParam.IndexOf("ANULA") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Anula = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Anula = False
            End If

            'BDNT
            If StrParam.IndexOf("BDNT") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.BDNT = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.BDNT = False
            End If

            'BR
            If StrParam.IndexOf("BR") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.BR = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.BR = False
            End If

            'DESCENTRALIZA
            If StrParam.IndexOf("DESCENTRALIZA") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Descentraliza = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Descentraliza = False
            End If

            'DESHACER
            If StrParam.IndexOf("DESHACER") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Deshacer = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Deshacer = False
            End If

            'I
            If StrParam.IndexOf("I") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.I = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.I = False
            End If

            'INTEGRA
            If StrParam.IndexOf("INTEGRA") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Integra = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Integra = False
            End If

            'REEMITIR
            If StrParam.IndexOf("REEMITIR") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Reemitir = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Reemitir = False
            End If

            'S
            If StrParam.IndexOf("S") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.S = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.S = False
            End If

            'SUPER
            If StrParam.IndexOf("SUPER") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Super = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Super = False
            End If

            'V
            If StrParam.IndexOf("V") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.V = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.V = False
            End If

            'DSL
            If StrParam.IndexOf("DSL") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Dsl = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Dsl = False
            End If


            'PME
            If StrParam.IndexOf("PME") <> -1 Then
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Pme = True
            Else
                ParamGeneralesSeguridadERP.PermisosAp.Parametros.Pme = False
            End If


        End If

    End Sub

    ''' <summary>
    ''' Each ";" segment is tested for the upper-case keys in order. The value is everything after
    ''' the segment's first "=", because Mid is 1-based and IndexOf is 0-based. For example,
    ''' "UID=abc" gives IndexOf 3, so Mid starts at 5 and returns "abc". Lower-case keys and missing
    ''' keys give empty strings. Other keys such as DRIVER are dropped.
    ''' </summary>
    Public Function ConstruyeConexNet(ByVal ADODBConexion As String) As String
        Dim Dato() As String
        Dim Cadena As String
        Dim StrConex As String
        Dim Servidor As String = ""
        Dim Usuario As String = ""
        Dim Password As String = ""
        Dim BaseDatos As String = ""

        Dato = Split(ADODBConexion, ";")
        For Each Cadena In Dato
            If Cadena.IndexOf("SERVER=") >= 0 Then
                Servidor = Mid(Cadena, Cadena.IndexOf("=") + 2)
            ElseIf Cadena.IndexOf("UID=") >= 0 Then
                Usuario = Mid(Cadena, Cadena.IndexOf("=") + 2)
            ElseIf Cadena.IndexOf("PWD=") >= 0 Then
                Password = Mid(Cadena, Cadena.IndexOf("=") + 2)
            ElseIf Cadena.IndexOf("DATABASE=") >= 0 Then
                BaseDatos = Mid(Cadena, Cadena.IndexOf("=") + 2)
            End If
        Next
        ' Side effect: conect reads these fields right after this call to fill the Bd* properties.
        Me.Servidor = Servidor
        Me.BaseDatos = BaseDatos
        Me.Usuario = Usuario
        Me.Password = Password


        StrConex = "SERVER=" + Servidor + ";UID=" + Usuario + ";PWD=" + Password + _
        ";DATABASE=" + BaseDatos

        Return StrConex

    End Function

    'Construye la Cadena de conexión y le asigna el string de 2da conexion de seguridad
    Public Function ConstruyeConexNetSecurity(ByVal ADODBConexion As String) As String
        Dim Dato() As String
        Dim Cadena As String
        Dim StrConex As String
        Dim Servidor As String = ""
        Dim Usuario As String = ""
        Dim Password As String = ""
        Dim BaseDatos As String = ""

        Dato = Split(ADODBConexion, ";")
        For Each Cadena In Dato
            If Cadena.IndexOf("SERVER=") >= 0 Then
                Servidor = Mid(Cadena, Cadena.IndexOf("=") + 2)
            ElseIf Cadena.IndexOf("UID=") >= 0 Then
                Usuario = Mid(Cadena, Cadena.IndexOf("=") + 2)
            ElseIf Cadena.IndexOf("PWD=") >= 0 Then
                Password = Mid(Cadena, Cadena.IndexOf("=") + 2)
            ElseIf Cadena.IndexOf("DATABASE=") >= 0 Then
                BaseDatos = Mid(Cadena, Cadena.IndexOf("=") + 2)
            End If
        Next
        Me.Servidor = Servidor
        Me.BaseDatos = BaseDatos
        Me.Usuario = Usuario
        Me.Password = Password

        ' This is the only difference from ConstruyeConexNet: the security credentials are also
        ' published on the shared object.
        ParamGeneralesSeguridadERP.BdUsuarioSeg = Usuario
        ParamGeneralesSeguridadERP.BdPasswordSeg = Password

        StrConex = "SERVER=" + Servidor + ";UID=" + Usuario + ";PWD=" + Password + _
       ";DATABASE=" + BaseDatos

        Return StrConex

    End Function

    ''' <summary>
    ''' Writes one AUD_LOG row when the audit level allows the action. Accion is a string matched
    ''' against integer cases, so it must convert to a number. Values outside 0 to 8 leave Registra
    ''' false and insert nothing. Level "0" exits before any query runs. Example: level "2" with
    ''' Accion "4" needs "3", so nothing is inserted, but the lookups in Llena_cod_fecha_hora have
    ''' already run.
    ''' </summary>
    Public Sub RegistraTransacciones(ByVal Accion As String, ByVal Texto As String)

        Dim Registra As Boolean
        Dim Tipo As String
        Dim StrConsulta As String
        Dim Consulta As SqlClient.SqlCommand


        '0 - Insert
        '1 - Update
        '2 - Anular
        '3 - Delete
        '4 - Descentralizar Cta Cte
        '5 - Modificación (Albaranes Compras/Ventas)
        '6 - Nuevo Documento
        '7 - Cancelación
        '8 - Reemitir

        If ParamGeneralesSeguridadERP.ApNivelAuditoria = "0" Then
            Exit Sub
        End If

        ' Gets the next CodLog and the server's date and time before the action is examined.
        Llena_cod_fecha_hora()

        ' The date is spliced into the SQL text inside CONVERT style 103, matching the dd/mm/yyyy
        ' text the server returned. CodLog is spliced too, while the other values go in as
        ' parameters.
        Fecha = "CONVERT(DATETIME,'" & Trim(Fecha) & "',103)"
        StrComponente = ParamGeneralesSeguridadERP.ApComponente

        Select Case Accion
            Case 0
                Tipo = "I"
                Registra = True
                ' Inserts and updates are recorded at any level above "0", under a fixed component
                ' name instead of ApComponente.
                StrComponente = "FLEXCONM"

            Case 1
                Tipo = "S"
                Registra = True
                StrComponente = "FLEXCONM"

            Case 2
                Tipo = "A"
                ' This is a string comparison, which orders single-digit levels correctly.
                If ParamGeneralesSeguridadERP.ApNivelAuditoria >= "2" Then
                    Registra = True
                End If

            Case 3
                Tipo = "T"
                If ParamGeneralesSeguridadERP.ApNivelAuditoria >= "2" Then
                    Registra = True
                End If

            Case 4
                Tipo = "E"
                If ParamGeneralesSeguridadERP.ApNivelAuditoria >= "3" Then
                    Registra = True
                End If

            Case 5
                Tipo = "M"
                If ParamGeneralesSeguridadERP.ApNivelAuditoria >= "3" Then
                    Registra = True
                End If

            Case 6
                Tipo = "N"
                If ParamGeneralesSeguridadERP.ApNivelAuditoria >= "3" Then
                    Registra = True
                End If

            Case 7
                Tipo = "C"
                If ParamGeneralesSeguridadERP.ApNivelAuditoria >= "3" Then
                    Registra = True
                End If

            Case 8
                Tipo = "P"
                If ParamGeneralesSeguridadERP.ApNivelAuditoria >= "3" Then
                    Registra = True
                End If

        End Select

        If Registra Then
            Consulta = New SqlClient.SqlCommand

            Consulta.Connection = ConexionNetSecurity1
            StrConsulta = "INSERT INTO AUD_LOG (CodEMPRESA,CODLOG,FECHA,USUARIO,SISTEMA," + _
                      "HoraInicio,HoraFin,Accion,Opcion,Texto) " + _
                      "VALUES(@EMPRESA," + _
                      Trim(CStr(CodLog)) & "," + _
                      Trim(Fecha) & "," + _
                      "@USUARIO,@SISTEMA,@HORAINICIO,@HORAFIN,@ACCION,@OPCION,@TEXTO)"

            Consulta.Parameters.AddWithValue("@EMPRESA", Trim(ParamGeneralesSeguridadERP.ApEmpresa))
            Consulta.Parameters.AddWithValue("@USUARIO", Trim(ParamGeneralesSeguridadERP.ApUsuario))
            Consulta.Parameters.AddWithValue("@SISTEMA", Trim(ParamGeneralesSeguridadERP.ApSistema))
            ' Start and end time get the same server time.
            Consulta.Parameters.AddWithValue("@HORAINICIO", Trim(hora))
            Consulta.Parameters.AddWithValue("@HORAFIN", Trim(hora))
            Consulta.Parameters.AddWithValue("@ACCION", Trim(Tipo))
            Consulta.Parameters.AddWithValue("@OPCION", Trim(StrComponente))
            Consulta.Parameters.AddWithValue("@TEXTO", Trim(Texto))

            Consulta.CommandText = StrConsulta
            Consulta.ExecuteNonQuery()

        End If

    End Sub

    ''' <summary>
    ''' The next code is the company's highest CodLog plus one; for example, 41 becomes 42. MAX over
    ''' no rows still returns one NULL row, which ChangeNull turns into 0, giving 1.
    ''' </summary>
    Private Sub Llena_cod_fecha_hora()
        Dim Consulta As New SqlClient.SqlCommand
        Dim Lector As SqlClient.SqlDataReader
        Dim StrConsulta As String

        Consulta.Connection = ConexionNetSecurity1
        StrConsulta = "Select max(CodLog)  CodLog from AUD_LOG where Codempresa = @EMPRESA"
        Consulta.Parameters.AddWithValue("@EMPRESA", If(ParamGeneralesSeguridadERP.ApEmpresa, ""))
        Consulta.CommandText = StrConsulta
        Lector = Consulta.ExecuteReader
        If Lector.Read Then
            Me.CodLog = ChangeNull(Lector("CodLog"), "N") + 1
        Else
            Me.CodLog = 1
        End If

        ' The first reader must be closed before the next ExecuteReader, because the security
        ' connection string does not enable multiple active result sets.
        Consulta.Parameters.Clear()
        Consulta.Connection = ConexionNetSecurity1
        Lector.Close()
        StrConsulta = "select convert(char(10),GETDATE(),103) Fecha,convert(char(20),GETDATE(),108) hora"
        Consulta.CommandText = StrConsulta
        Lector = Consulta.ExecuteReader
        If Lector.Read Then
            Me.Fecha = ChangeNull(Lector("Fecha"), "C")
            ' Style 108 gives hh:mm:ss padded in char(20). Taking the first 10 characters and
            ' trimming leaves "hh:mm:ss".
            Me.hora = Trim(Mid(ChangeNull(Lector("Hora"), "C"), 1, 10))
        End If
        Lector.Close()

    End Sub

    ''' <summary>
    ''' Maps database nulls, which VarType reports as VariantType.Null, to a default by type code:
    ''' "C" gives a single space, "F" gives "01/01/1900", "N" gives 0 and anything else gives
    ''' "Error". Non-null values come back unchanged as Object.
    ''' </summary>
    Function ChangeNull(ByVal Dato As Object, ByVal tipo As String)
        Select Case VarType(Dato)
            Case VariantType.Null
                Select Case Trim(tipo)
                    Case "C"
                        Return " "
                    Case "F"
                        Return "01/01/1900"
                    Case "N"
                        Return 0
                    Case Else
                        Return "Error"
                End Select
            Case Else
                Return Dato
        End Select

    End Function

End Class

''' <summary>
''' Holds the path handed to the security component as MiApp. conect builds it from the executable
''' path.
''' </summary>
Public Class App
    Private _Path As String
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal Value As String)
            _Path = Value
        End Set
    End Property
    Public Sub New(tPath As String)
        _Path = tPath
    End Sub

End Class
