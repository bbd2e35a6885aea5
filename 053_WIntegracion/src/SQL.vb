' Wraps one SqlConnection and one reusable SqlCommand for SQL Server access. The connection is
' opened through the string constructor or an Open overload, or borrowed from another caller with
' an optional transaction. Callers set tSql and add parameters, then run the command as a reader,
' a non-query, a DataSet or a DataTable. Most failures are caught and stored in oError instead of
' thrown, so callers must check oError after each call. Parameters stay on the shared command
' across executions until ClearParameter is called.
Imports System.Data.SqlClient
Public Class SQL
    'Manejo de Propiedades
    Private strPConexion, strSql As String
    ''' <summary>
    ''' Exposes the live connection so another instance can reuse it through Open(SqlConnection,
    ''' trans).
    ''' </summary>
    ReadOnly Property oCon() As SqlConnection
        Get
            Return oConexion
        End Get
    End Property
    Property tConexion() As String
        Get
            Return strPConexion
        End Get

        Set(ByVal Value As String)
            strPConexion = Value
        End Set
    End Property
    Property tSql() As String
        Get
            Return strSql
        End Get
        Set(ByVal Value As String)
            strSql = Value
            ' The setter pushes the text into the command, so tSql must be set before any Execute
            ' or Get call.
            oCommand.CommandText = strSql
        End Set
    End Property
    'Definicion de Variables
    Private oConexion As SqlConnection
    Private oCommand As SqlCommand
    Private Trans As SqlTransaction
    Public TipoBD As nmTipoBD
    Public oError As Exception
    Private Shared PwdEncripta, PwdIngreso As String
    Private Shared separaDecimal As Char

    'Inicio los objetos de conexion y acceso a Datos
    Public Sub New()
        oError = New Exception
        oCommand = New SqlCommand
        oCommand.Connection = oConexion
    End Sub

    ''' <summary>
    ''' The connection and command are created before Open runs, and the command is bound to the
    ''' connection only afterwards.
    ''' </summary>
    Public Sub New(ByVal tCon As String)
        oError = Nothing
        oConexion = New SqlConnection
        oCommand = New SqlCommand
        Open(tCon)
        oCommand.Connection = oConexion
    End Sub
    'Conectarse a la Base de Datos
    Public Sub Open()
        ' An empty connection string throws instead of being recorded in oError, so tConexion must
        ' be set first.
        If strPConexion.Length = 0 Then
            Throw New Exception("No se ha definido el string de Conexión")
        End If
        Try
            oConexion.ConnectionString = strPConexion
            oConexion.Open()
        Catch ex As Exception
            oError = ex
        End Try
    End Sub
    Public Sub Open(ByVal tCon As String)
        If tCon.Length = 0 Then
            Throw New Exception("No se ha definido el string de Conexión")
        End If
        Try
            strPConexion = tCon
            oConexion.ConnectionString = tCon
            oConexion.Open()

        Catch ex As Exception
            oError = ex
        End Try
    End Sub
    ''' <summary>
    ''' A borrowed connection is not opened here, and passing a transaction makes later executions
    ''' run inside the caller's transaction.
    ''' </summary>
    Public Sub Open(ByVal tCon As SqlConnection, Optional ByVal trans As SqlTransaction = Nothing)
        If Len(tCon.ConnectionString) = 0 Then
            Throw New Exception("No se ha definido el string de Conexión")
        End If
        Try
            oConexion = tCon
            oCommand.Connection = oConexion
            If Not IsNothing(trans) Then
                oCommand.Transaction = trans
            End If
        Catch ex As Exception
            oError = ex
        End Try
    End Sub
    'Desconectarse de la Base de Datos
    Public Sub Close()
        oConexion.Close()
        oConexion.Dispose()
    End Sub
    'Agregar campos al comando que se va a ejecutar
    Public Sub AddParameter(ByVal NombreParametro As String, ByVal Valor As Object)
        ' Parameters build up on the single command, so a second query run without ClearParameter
        ' still carries the earlier ones.
        oCommand.Parameters.Add(NombreParametro, Valor)
    End Sub
    Public Sub ClearParameter()
        oCommand.Parameters.Clear()
    End Sub

    'Ejecutar tareas contra la Base de Datos
    Public Function ExecuteSql() As SqlDataReader
        Try
            oError = Nothing
            ' A timeout of zero means no limit, and because it is set on every call it overrides
            ' any value given through TimeOut.
            oCommand.CommandTimeout = 0
            ' The reader is returned open and belongs to the caller, who must close it before
            ' running another command on this connection.
            Return oCommand.ExecuteReader()
        Catch ex As Exception
            oError = ex
            Return Nothing
        End Try
    End Function
    Public Sub TimeOut(ByVal valor As Integer)
        Try
            oError = Nothing
            oCommand.CommandTimeout = valor
        Catch ex As Exception
            oError = ex
        End Try
    End Sub
    'Ejecutar tareas contra la Base de Datos
    Public Function ExecuteTrans() As Integer
        Try
            oError = Nothing
            ' Returns the number of rows affected, but a failure also returns 0, which only oError
            ' can tell apart.
            Return oCommand.ExecuteNonQuery
        Catch ex As Exception
            oError = ex
            Return 0
        End Try
    End Function
    'Retorna un dataset que se va a llenar con un Dataadapeter
    Public Function GetDataSet() As DataSet
        Dim resultado As DataSet
        'Crear el dataadapeter y agregarle el oCommand
        Dim MiAdapter As New SqlDataAdapter
        ' The adapter's default result name "Table" is mapped to "Resultado". Any extra result
        ' sets keep their default names, such as Table1.
        MiAdapter.TableMappings.Add("Table", "Resultado")
        MiAdapter.SelectCommand = oCommand
        'llenar el dataset y enviarlo como respuesta
        resultado = New DataSet("Resultado")
        Try
            oError = Nothing
            MiAdapter.Fill(resultado)
            Return resultado
        Catch ex As Exception
            oError = ex
            ' On failure the DataSet is still returned, empty or partly filled, rather than
            ' Nothing.
            Return resultado
        End Try
    End Function

    'Retorna una tabla que se va a llenar con un Dataadapeter
    Public Function GetDataTable(ByVal TableName As String) As DataTable
        Dim resultado As DataTable
        'Crear el dataadapeter y agregarle el oCommand
        Dim MiAdapter As New SqlDataAdapter
        Try
            oError = Nothing
            MiAdapter.TableMappings.Add("Table", TableName)
            MiAdapter.SelectCommand = oCommand
            'llenar el dataset y enviarlo como respuesta
            resultado = New DataTable(TableName)
            MiAdapter.Fill(resultado)
            Return resultado
        Catch ex As Exception
            ' With no Return in this branch, the function yields Nothing when the fill fails.
            oError = ex
        End Try
    End Function
    'Manejar Transacciones Controladas por el Desarrollador       
    Public Sub GetTrans()
        Try
            oError = Nothing
            ' Requires an open connection, and the command stays enlisted until CommitTrans or
            ' RollbackTrans.
            Trans = oConexion.BeginTransaction
            oCommand.Transaction = Trans
        Catch ex As Exception
            oError = ex
        End Try
    End Sub
    Public Sub CommitTrans()
        Try
            oError = Nothing
            ' Only a transaction started by GetTrans is held in Trans. One passed to
            ' Open(SqlConnection, trans) is not committed here.
            Trans.Commit()
        Catch ex As Exception
            oError = ex
        End Try
    End Sub
    Public Sub RollbackTrans()
        Try
            oError = Nothing
            Trans.Rollback()
        Catch ex As Exception
            oError = ex
        End Try
    End Sub
    Public Sub obtieneSeparaDecimal()
        ' separaDecimal is Shared, so the separator is worked out once and reused by every
        ' instance.
        If separaDecimal = Nothing OrElse Trim(separaDecimal) = "" Then
            ' Under the current culture, 0.5 formatted as "#.#" gives ".5" or ",5", so its first
            ' character is the culture's decimal separator.
            If Mid(Format(0.5, "#.#"), 1, 1) = "." Then
                separaDecimal = "."
            Else
                separaDecimal = ","
            End If
        End If
    End Sub
End Class
