Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Configuration
Imports RalraDor.TorleLix

'*****************************************************
'http://www.codeguru.com/columns/csharp_learning/article.php/c15125/
'http://www.codeproject.com/KB/database/Connection_Strings.aspx
'*****************************************************
'Administrador de proveedores de datos, abstrae el tipo de proveedor que se esta usando, devuelve las versiones necesarias para conectarse a bases de datos
'Nota: Instalar los drivers de acceso a datos y configurar un DSN
Friend Class ProviderFactory

    ''' <summary>
    ''' Created once and shared by every call to GetProvider.
    ''' </summary>
    Private Shared _oConfig As Settings = New Settings

    ''' <summary>
    ''' Private, so the class is only used through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Metodos Factory"

    '<summary>
    'Instanciales al proveedor requerido
    '</summary>
    Public Shared Function GetCommand(ByVal provider As EnumProviders) As IDbCommand
        Dim idc As IDbCommand = Nothing

        ' Only SQLClient yields a command. ODBC and OLEDB throw, and any other value returns
        ' Nothing.
        Select Case provider
            Case EnumProviders.ODBC
                'OdbcConnection
                Throw New Exception("Proveedor ODBC no soportado por el momento")

            Case EnumProviders.SQLClient
                idc = New System.Data.SqlClient.SqlCommand()
            Case EnumProviders.OLEDB
                'OleDbConnection
                Throw New Exception("Proveedores OLEDB no soportados por el momento")
        End Select

        Return idc
    End Function


    '<summary>
    'Instancia objeto Command (dbCmd)
    '</summary>
    Public Shared Function GetCommand(ByVal strCmdText As String, ByVal cmdType As CommandType, ByVal cmdTimeout As Int32, ByVal ParameterArray() As ParamStruct, ByVal provider As EnumProviders) As IDbCommand
        Dim dbCmd As IDbCommand = GetCommand(provider)
        'Set comman params 
        If Not ParameterArray Is Nothing Then
            Dim dbpara As IDbDataParameter
            Dim ps As ParamStruct
            Dim i As Short
            ' An empty array runs no iterations. CShort limits the array to 32768 parameters
            ' before an OverflowException.
            For i = 0 To CShort(ParameterArray.Length - 1)
                ps = ParameterArray(i)
                ' Parameters are built for the same provider as the command, so their type
                ' matches its parameter collection.
                dbpara = GetParameter(ps.ParamName, ps.direction, ps.value, ps.DataType, ps.sourceColumn, ps.size, provider)
                dbCmd.Parameters.Add(dbpara)
            Next
        End If
        dbCmd.CommandType = cmdType
        dbCmd.CommandText = strCmdText


        Return dbCmd
    End Function

    '<summary>
    '//Instanciales al proveedor requerido
    '</summary>
    Public Shared Function GetConnection(ByVal provider As EnumProviders) As IDbConnection
        Dim idc As IDbConnection = Nothing
        ' An unrecognised provider returns Nothing instead of throwing. The same holds for the
        ' adapter, parameter and builder factories.
        Select Case provider
            Case EnumProviders.ODBC
                idc = New OdbcConnection()
            Case EnumProviders.SQLClient
                idc = New SqlConnection()
            Case EnumProviders.OLEDB
                idc = New OleDbConnection()
        End Select
        Return idc
    End Function

    'Version con cadena de conexion incluida (??)
    Public Shared Function GetConnection(ByVal strConnString As String, ByVal provider As EnumProviders) As IDbConnection
        Dim dbConn As IDbConnection = GetConnection(provider)

        ' Nothing also counts as "" here, so both fall back to the "ConnectionString" app
        ' setting, which must then be present.
        If strConnString = "" Then strConnString = GetConnectionString()

        ' A string without the case-sensitive text "Provider" gets the enum name appended, so
        ' "Server=s;Database=d" with SQLClient becomes "Server=s;Database=d;App=SQLClient
        ' Provider". A string containing "Provider" is kept as given.
        If strConnString.IndexOf("Provider") < 0 Then strConnString = strConnString + ";App=" + provider.ToString() + " Provider"

        dbConn.ConnectionString = strConnString
        Return dbConn
    End Function

    '// <summary>
    '//Instanciales al proveedor requerido
    '// </summary>
    Public Shared Function GetAdapter(ByVal provider As EnumProviders) As IDbDataAdapter
        Dim idc As IDbDataAdapter = Nothing

        Select Case provider
            Case EnumProviders.ODBC
                idc = New OdbcDataAdapter()
            Case EnumProviders.SQLClient
                idc = New SqlDataAdapter()
            Case EnumProviders.OLEDB
                idc = New OleDbDataAdapter()
        End Select

        Return idc
    End Function

    '<summary>
    'Instanciales al proveedor requerido
    '</summary>
    Public Shared Function GetParameter(ByVal provider As EnumProviders) As IDbDataParameter
        Dim idc As IDbDataParameter = Nothing

        Select Case provider
            Case EnumProviders.ODBC
                idc = New OdbcParameter()
            Case EnumProviders.SQLClient
                idc = New SqlParameter()
            Case EnumProviders.OLEDB
                idc = New OleDbParameter()
        End Select

        Return idc
    End Function

    '<summary>
    'Instancia objeto Parameter (parameter)
    '</summary>
    Public Shared Function GetParameter(ByVal paramName As String, ByVal paramDirection As ParameterDirection, ByVal paramValue As Object, ByVal paramtype As DbType, ByVal sourceColumn As String, ByVal size As Short, ByVal provider As EnumProviders) As IDbDataParameter
        Dim parameter As IDbDataParameter = GetParameter(provider)
        parameter.ParameterName = paramName
        parameter.DbType = paramtype
        ' A size of zero or less keeps the provider's default size.
        If size > 0 Then parameter.Size = size
        ' Nothing leaves Value unset. A database NULL has to be passed as DBNull.Value.
        If Not paramValue Is Nothing Then
            parameter.Value = paramValue
        End If
        parameter.Direction = paramDirection
        If sourceColumn <> "" Then parameter.SourceColumn = sourceColumn
        Return parameter
    End Function

    '<summary>
    'Inicia una transaccion sobre la conexion
    '</summary>
    Public Shared Function GetTransaction(ByVal conn As IDbConnection, ByVal transisolationLevel As IsolationLevel) As IDbTransaction
        ' The connection must already be open. Each command must then be given this
        ' transaction itself.
        Return conn.BeginTransaction(transisolationLevel)
    End Function

    '// <summary>
    '//Instanciales al proveedor requerido
    '// </summary>
    Public Shared Function GetCommandBuilder(ByVal provider As EnumProviders) As Object
        ' Returned as Object because the builders share no common interface in ADO.NET 1.1.
        ' The caller casts it and attaches an adapter.
        Dim cmdBuilder As Object = Nothing

        Select Case provider
            Case EnumProviders.ODBC
                cmdBuilder = New OdbcCommandBuilder()
            Case EnumProviders.SQLClient
                cmdBuilder = New SqlCommandBuilder()
            Case EnumProviders.OLEDB
                cmdBuilder = New OleDbCommandBuilder()
        End Select

        Return cmdBuilder
    End Function
#End Region

    '// <summary>
    '//Propiedades de los distintos proveedores
    '// </summary>
    '        The connection string is configured in the web or app.config file for your application
    '        <appSettings>
    '  <add key="ConnectionString" value ="/some connection strig"/>
    '  </appSettings>
    '' Connection String to database
    Public Shared ReadOnly Property GetConnectionString() As String
        Get
            ' Returns Nothing when the key is absent.
            Return ConfigurationSettings.AppSettings.Get("ConnectionString")
        End Get
    End Property

    '<summary>
    'Retorna el provider
    '</summary>
    Public Shared ReadOnly Property GetProvider() As EnumProviders
        Get
            Return GetDbProvider(_oConfig.GetString("Provider"))
        End Get
    End Property

    '<summary>
    'Setea el provider
    '</summary>
    Private Shared Function GetDbProvider(ByVal sProvider As String) As EnumProviders
        Dim theValue As EnumProviders

        ' Matching ignores case. A Nothing name fails here, and an unmatched name returns the
        ' enum's zero value rather than an error.
        Select Case sProvider.ToUpper
            Case "ODBC"
                theValue = EnumProviders.ODBC
            ' The Jet OLE DB provider name is accepted as OLEDB.
            Case "OLEDB", "MICROSOFT.JET.OLEDB.4.0"
                theValue = EnumProviders.OLEDB
            Case "SQLCLIENT"
                theValue = EnumProviders.SQLClient
        End Select
        Return theValue
    End Function

End Class
