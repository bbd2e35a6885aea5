' Reads security users, connection entries and companies through one DataAccess instance, pointing
' it at another connection string for each query and restoring the old one afterwards. SetConfig
' stores the settings and a default company code, which the user lookups fall back on. Each query
' method clears ErrorFound and Status on entry and reports failure there instead of throwing, so
' callers check both after every call. GetDataUsuarioSecurity builds on GetDCSecUsers and copies
' the first returned row into the caller's user object.
Option Strict Off
Option Explicit On

Imports welreLix.elvavelDAL
Imports torneRio.InterfacesSeguridad
Imports ElvavelConfig

Public Class elvavelDLSecurityCore

#Region "   Variables Privadas     "

    Private _sUsrDBSecurity As String = ""
    Private _sPWdUsrDBSecurity As String = ""
    ''' <summary>
    ''' Default company code set by SetConfig; used when neither the argument nor the user object
    ''' supplies one.
    ''' </summary>
    Private _EmpresaSecurity As String = ""
    ''' <summary>
    ''' Connection string that GetDCSecUsers swaps into _oDAL for the duration of its query.
    ''' </summary>
    Private _sSecCnn As String = ""
    ''' <summary>
    ''' Outcome of the most recent query call; reset at the start of each one.
    ''' </summary>
    Private _ErrorFound As Boolean = False
    Private _Status As String = ""

    Private _oConfig As Settings

    ''' <summary>
    ''' Shared by every query method, which is why each one saves and restores its ConnectionString.
    ''' </summary>
    Private _oDAL As DataAccess = New DataAccess( )

#End Region

#Region "   Propiedades y Metodos Publicos   "

    Public ReadOnly Property ErrorFound( ) As Boolean
        Get
            Return _ErrorFound
        End Get
    End Property

    Public ReadOnly Property Status( ) As String
        Get
            Return _Status
        End Get
    End Property

#Region " SetConfig( )  "
    ''' <summary>
    ''' Carga La Informaacion de Configuracion
    ''' </summary>
    Public Function SetConfig( _
        ByVal objConfig As Settings,
        ByVal sEmpresa As String _
        ) As Boolean
        _oConfig = objConfig
        _EmpresaSecurity = sEmpresa
        Return True
    End Function

#End Region

    Public Function GetDataUsuarioSecurity(ByRef oUsr As IUsuarioSecurity,
        Optional ByVal sEmpresa As String = "") As Boolean
        Dim bRetVal As Boolean = True
        _ErrorFound = False
        _Status = ""
        Try
            If oUsr Is Nothing Then Throw New Exception("El usuario proporcionado a 'GetDataUsuarioSecurity', no puede ser Nulo")

            ' Company resolution order: the argument, then the user's CodEmpresaSecurity, then
            ' _EmpresaSecurity. For example, an empty argument, an empty user company and
            ' SetConfig("X") give "X".
            If sEmpresa.Length = 0 Then
                sEmpresa = oUsr.CodEmpresaSecurity
                If String.IsNullOrEmpty(sEmpresa) Then sEmpresa = _EmpresaSecurity
            End If
            ' _EmpresaSecurity can still be Nothing or empty, so the resolved value is checked
            ' again here.
            If sEmpresa Is Nothing Then Throw New Exception("La empresa de seguridad proporcionada a 'GetDataUsuarioSecurity', no puede ser Nula")
            If sEmpresa.Length = 0 Then Throw New Exception("La empresa de seguridad proporcionada a 'GetDataUsuarioSecurity', no puede tener largo cero")

            ' GetDCSecUsers resets ErrorFound and Status itself, so any error it records remains
            ' visible after this call.
            Dim dsSec As DataSet = GetDCSecUsers(oUsr.Codigo, sEmpresa)

            If Not dsSec Is Nothing Then
                ' Zero rows is not an error: Status explains it but ErrorFound stays False, which
                ' lets callers tell "not found" apart from a failed query.
                If dsSec.Tables(0).Rows.Count = 0 Then
                    _Status = "No se encontró el usuario: " & oUsr.Codigo
                    bRetVal = False
                End If
            Else
                ' Replaces GetDCSecUsers' own message, while ErrorFound keeps the True value that
                ' call set.
                _Status = "No se pudo recuperar la información de los usuarios"
                Return False
            End If
            If bRetVal Then
                With oUsr
                    ' With Option Strict Off, the Object cell converts implicitly; a DBNull value
                    ' throws a cast error, which the Catch below turns into Status.
                    .Password = dsSec.Tables(0).Rows(0)("PWD")
                    .Descripcion = dsSec.Tables(0).Rows(0)("Descripcion")
                    ' Writes the resolved company back, so later calls on this user skip the
                    ' fallback.
                    .CodEmpresaSecurity = sEmpresa

                End With
            End If
        Catch ex As Exception
            bRetVal = False
            _ErrorFound = True
            _Status = ex.Message
        End Try
        Return bRetVal
    End Function

    Public Function GetDCSecUsers( _
        Optional ByVal sCodigo As String = "",
        Optional ByVal sEmpresa As String = "" _
        ) As DataSet
        Dim dsRet As DataSet
        _ErrorFound = False
        _Status = ""
        ' An explicit Nothing argument would fail on .Length here, outside the Try.
        If sEmpresa.Length = 0 Then sEmpresa = _EmpresaSecurity
        Try
            Dim sSql As String = GetSqlSecUsers(sCodigo, sEmpresa)
            ' Saving the previous connection string and restoring it in Finally keeps _oDAL
            ' pointed where other callers expect, even when the query throws.
            Dim sCnnOld As String = _oDAL.ConnectionString
            _oDAL.ConnectionString = _sSecCnn
            Try
                dsRet = _oDAL.ExecDataSet(sSql, CommandType.Text)
            Catch ex As Exception
                'lET IT SCALE
                dsRet = Nothing
                ' The inner failure is rethrown with the table name added; the outer Catch records
                ' it, and the method then returns Nothing.
                Throw New Exception("No se pudo recuperar DataSet de seg_Usuario: " & ex.Message)
            Finally
                _oDAL.ConnectionString = sCnnOld
            End Try
        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try
        Return dsRet
    End Function

    Public Function GetDCSecCnn( _
        ByVal sSecCnn As String,
        Optional ByVal sCodigo As String = "",
        Optional ByVal sEmpresa As String = "" _
        ) As DataSet
        Dim dsRet As DataSet
        _ErrorFound = False
        _Status = ""
        Try
            Dim sSql As String = GetSqlSecCnn(sCodigo, sEmpresa)
            Dim sCnnOld As String = _oDAL.ConnectionString
            ' Unlike GetDCSecUsers, the connection string comes from the caller rather than a
            ' field.
            _oDAL.ConnectionString = sSecCnn
            Try
                dsRet = _oDAL.ExecDataSet(sSql, CommandType.Text)
            Catch ex As Exception
                'lET IT SCALE
                dsRet = Nothing
                Throw New Exception("No se pudo recuperar DataSet de seg_Empresa: " & ex.Message)
            Finally
                _oDAL.ConnectionString = sCnnOld
            End Try
        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try
        Return dsRet
    End Function

    Public Function GetDCSecEmpresas( _
         ByVal sSecCnn As String,
        Optional ByVal sCodigo As String = "",
        Optional ByVal sEmpresa As String = "" _
        ) As DataSet
        Dim dsRet As DataSet
        _ErrorFound = False
        _Status = ""
        Try
            Dim sSql As String = GetSqlSecEmpresas(sCodigo, sEmpresa)
            Dim sCnnOld As String = _oDAL.ConnectionString
            _oDAL.ConnectionString = sSecCnn
            Try
                dsRet = _oDAL.ExecDataSet(sSql, CommandType.Text)
            Catch ex As Exception
                'lET IT SCALE
                dsRet = Nothing
                Throw New Exception("No se pudo recuperar DataSet de seg_Empresa: " & ex.Message)
            Finally
                _oDAL.ConnectionString = sCnnOld
            End Try
        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try
        Return dsRet
    End Function

#End Region

#Region "   Metodos Privados     "

    Private Function GetSqlSecUsers( _
        Optional ByVal strCodigo As String = "",
        Optional ByVal strEmpresa As String = "" _
                                   ) As String
        Dim sSql As String = ""

        Return sSql
    End Function

    Private Function GetSqlSecCnn( _
        Optional ByVal strCodigo As String = "",
        Optional ByVal strEmpresa As String = "" _
                                   ) As String
        Dim strSql As New System.Text.StringBuilder

        strSql.Append("Select * from security.seg_conex ")
        ' A blank or whitespace-only code adds no filter, so every row of seg_conex is returned.
        If strCodigo.Trim.Length > 0 Then
            strSql.Append("Where conecta='$CODIGO$' ")
        End If
        ' Quotes are doubled to keep the code a single SQL literal, e.g. O'X becomes
        ' conecta='O''X'. When no WHERE was appended there is no placeholder, and Replace leaves
        ' the text unchanged.
        strSql.Replace("$CODIGO$", strCodigo.Replace("'", "''"))

        Return strSql.ToString
    End Function

    Private Function GetSqlSecEmpresas( _
        Optional ByVal strCodigo As String = "",
        Optional ByVal strEmpresa As String = "" _
                                   ) As String
        Dim sSql As String = ""
        Return sSql
    End Function


#End Region

End Class
