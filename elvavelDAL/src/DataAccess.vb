Imports System.Data.SqlClient

''' <summary>
''' Runs SQL text and stored procedures on SQL Server through SqlClient, opening a connection with
''' ConnectionString for each call.
''' </summary>
Public Class DataAccess

    Public Property ConnectionString As String = ""

    ''' <summary>
    ''' Takes the connection string from the settings' "ConnectionString" key ("" when missing).
    ''' </summary>
    Public Sub SetConfig(ByVal oConfig As ElvavelConfig.Settings)
        ' 016's cExportaXml.Init hands on its settings before the program has set them.
        If oConfig Is Nothing Then Return
        ConnectionString = oConfig.GetString("ConnectionString")
    End Sub

    Public Function ExecDataSet(ByVal sSql As String, ByVal eType As CommandType) As DataSet
        Dim oDs As New DataSet
        Using oCnn As New SqlConnection(ConnectionString)
            Using oAdapter As New SqlDataAdapter(GetCommand(oCnn, sSql, eType, Nothing))
                oAdapter.Fill(oDs)
            End Using
        End Using
        Return oDs
    End Function

    ''' <summary>
    ''' The reader keeps its connection open; closing the reader closes it.
    ''' </summary>
    Public Function ExecDataReader(ByVal sSql As String, ByVal eType As CommandType) As SqlDataReader
        Dim oCnn As New SqlConnection(ConnectionString)
        oCnn.Open()
        Try
            Return GetCommand(oCnn, sSql, eType, Nothing).ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            oCnn.Dispose()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the number of rows affected. Output parameters get their values back in oParams.
    ''' </summary>
    Public Function ExecNonQuery(ByVal sSql As String, ByVal eType As CommandType, Optional ByVal oParams As ParameterCollection = Nothing) As Integer
        Using oCnn As New SqlConnection(ConnectionString)
            oCnn.Open()
            Return GetCommand(oCnn, sSql, eType, oParams).ExecuteNonQuery()
        End Using
    End Function

    Private Function GetCommand(ByVal oCnn As SqlConnection, ByVal sSql As String, ByVal eType As CommandType, ByVal oParams As ParameterCollection) As SqlCommand
        Dim oCmd As New SqlCommand(sSql, oCnn)
        oCmd.CommandType = eType
        If oParams IsNot Nothing Then oCmd.Parameters.AddRange(oParams.ToArray())
        Return oCmd
    End Function

End Class
