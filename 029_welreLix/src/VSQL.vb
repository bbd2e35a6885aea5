' Wraps one SqlConnection and one SqlCommand so callers can run SQL in steps: set the connection
' string or pass it to the constructor, Open, assign tSql, add parameters, then call ExecuteSql,
' ExecuteTrans or GetDataSet. Most failures are caught and stored in oError instead of thrown, so
' callers must check oError or a Nothing or zero result. There are two transaction styles.
' GetTrans, CommitTrans and RollbackTrans bind Trans to the command. BeginTransaccion only sets
' Trans from a connection the caller supplies.
Option Strict On 

Imports System.Data
Imports System.Data.SqlClient
Public Class VSQL
#Region "Variables y Tipos"
    Enum nmTipoBD
        SqlServer = 0
        Oracle = 1
    End Enum
    Private strPConexion As String
    Private strSql As String
    Private oConexion As SqlConnection
    Private oCommand As SqlCommand
    Public Trans As SqlTransaction
    Public TipoBD As nmTipoBD
    ''' <summary>
    ''' Starts as an empty Exception, not Nothing, and is only overwritten by later failures, never
    ''' cleared.
    ''' </summary>
    Public oError As Exception = New Exception()
    Private tAffectedRow As Double
#End Region
#Region "Properties"
    Public ReadOnly Property oCon() As SqlConnection
        Get
            oCon = oConexion
        End Get
    End Property
    Shadows Property tConexion() As String
        Get
            tConexion = strPConexion
        End Get
        Set(ByVal Value As String)
            strPConexion = Value
        End Set
    End Property
    Shadows Property tSql() As String
        Get
            tSql = strSql
        End Get
        Set(ByVal Value As String)
            strSql = Value
            ' Writes straight into the command, so every constructor must create oCommand before
            ' tSql is set.
            oCommand.CommandText = strSql
        End Set
    End Property
    Public Property AffectedRow As Double
        Get
            AffectedRow = tAffectedRow
        End Get
        Set(value As Double)
            tAffectedRow = value
        End Set
    End Property
#End Region
#Region "Constructor"
    Public Sub New()
        oConexion = New SqlConnection()
        oCommand = New SqlCommand()
        oCommand.Connection = oConexion
    End Sub
    Public Sub New(ByVal tCon As String)
        oConexion = New SqlConnection()
        oCommand = New SqlCommand()
        ' The connection is opened before being attached to the command; an open failure is
        ' recorded in oError and construction still succeeds.
        Open(tCon)
        oCommand.Connection = oConexion
    End Sub
#End Region
#Region "Open/Close"
    Public Sub Open()
        Dim Ex As Exception
        If String.IsNullOrEmpty(strPConexion) Then
            Throw New Exception("No se ha definido el string de Conexión")
        End If
        Try
            oConexion.ConnectionString = strPConexion
            oConexion.Open()
        Catch Ex
            Me.oError = Ex
        End Try

    End Sub
    Public Sub Open(ByVal tCon As String)
        Dim Ex As Exception
        If tCon.Length = 0 Then
            Throw New Exception("No se ha definido el string de Conexión")
        End If
        Try
            strPConexion = tCon
            oConexion.ConnectionString = tCon
            oConexion.Open()
        Catch Ex
            Me.oError = Ex
        End Try
    End Sub
    ''' <summary>
    ''' Adopts an outside connection without opening it and enlists the command in the given
    ''' transaction, so several VSQL objects can share one transaction.
    ''' </summary>
    Public Sub Open(ByVal tCon As SqlConnection, Optional ByVal trans As SqlTransaction = Nothing)
        Dim Ex As Exception
        If Len(tCon.ConnectionString) = 0 Then
            Throw New Exception("No se ha definido el string de Conexión")
        End If
        Try
            oConexion = tCon
            oCommand.Connection = oConexion
            If Not IsNothing(trans) Then
                oCommand.Transaction = trans
            End If
        Catch Ex
            Me.oError = Ex
        End Try
    End Sub
    Public Sub Close()
        oConexion.Close()
        oConexion.Dispose()
    End Sub
#End Region
#Region "Parámetros"
    Public Sub AddParameter(ByVal NombreParametro As String, ByVal Valor As Object)
        oCommand.Parameters.Add(NombreParametro, Valor)
    End Sub
    Public Sub ClearParameter()
        oCommand.Parameters.Clear()
    End Sub
#End Region
#Region "Ejecutar Sql"
    Public Function ExecuteSql(Optional ByRef Msg As String = "") As SqlDataReader
        Dim ex As Exception
        Try
            ' A CommandTimeout of 0 removes the time limit for this and later executions.
            oCommand.CommandTimeout = 0
            Dim rs As SqlDataReader = oCommand.ExecuteReader()
            ' For SELECT statements RecordsAffected is -1; the reader is returned open and the
            ' caller must close it before reusing the connection.
            Me.AffectedRow = rs.RecordsAffected
            Return rs
        Catch ex
            oError = ex
            Msg = ex.Message
        End Try
        Return Nothing
    End Function
    Public Function TimeOut(ByVal valor As Int32) As Object
        Try
            Me.oCommand.CommandTimeout = valor
        Catch ex As Exception
            Me.oError = ex
            Return Nothing
        End Try
        Return Nothing
    End Function
    Public Function ExecuteTrans() As Integer
        Try
            Return oCommand.ExecuteNonQuery()
        Catch ex As Exception
            Me.oError = ex
            ' 0 is returned on failure too, so it cannot be told apart from a statement that
            ' changed no rows without checking oError.
            Return 0
        End Try
    End Function
    Public Function GetDataSet() As DataSet
        Dim ResultAdapter As New SqlDataAdapter()
        Dim Ex As Exception
        Try
            ' Renames the first result table to "Resultado"; on failure the function returns
            ' Nothing.
            ResultAdapter.TableMappings.Add("Table", "Resultado")
            ResultAdapter.SelectCommand = oCommand
            Dim tResultado As New DataSet("Resultado")
            ResultAdapter.Fill(tResultado)
            GetDataSet = tResultado
        Catch Ex
            Me.oError = Ex
        End Try

    End Function
#End Region
#Region "Transacciones"
    Public Sub GetTrans()
        Dim Ex As Exception
        Try
            ' The connection must already be open; the command is enlisted so every later
            ' execution runs inside this transaction.
            Trans = oConexion.BeginTransaction()
            oCommand.Transaction = Trans
        Catch Ex
            Me.oError = Ex
        End Try
    End Sub
    Public Sub CommitTrans()
        Dim Ex As Exception
        Try
            Trans.Commit()
        Catch Ex
            Me.oError = Ex
        End Try
    End Sub
    Public Sub RollbackTrans()
        Dim Ex As Exception
        Try
            Trans.Rollback()
        Catch Ex
            Me.oError = Ex
        End Try
    End Sub
    Public Sub BeginTransaccion(ByVal conexion As SqlConnection)
        ' Unlike GetTrans, this does not attach the transaction to oCommand, and exceptions are
        ' not caught here.
        Trans = conexion.BeginTransaction()
    End Sub
    Public Sub CommitTransaccion()
        Trans.Commit()
        ' Clearing Trans means a second commit or rollback raises a NullReferenceException,
        ' whereas CommitTrans keeps the reference.
        Trans = Nothing
    End Sub
    Public Sub RollbackTransaccion()
        Trans.Rollback()
        Trans = Nothing
    End Sub
#End Region
End Class
