' Stand-in for ADODB.Connection (no COM here): opens the ODBC-style connect string that the callers
' hand it ("SERVER=..;UID=..;PWD=..;DATABASE=.." with DRIVER, APP, WSID...) as a SqlClient connection
' and runs each Execute on it.
Imports System.Data
Imports System.Data.SqlClient

Public Class Connection
    Private cn As SqlConnection

    ''' <summary>
    ''' Seconds a command may run; 0 waits with no limit.
    ''' </summary>
    Public Property CommandTimeout As Integer = 30

    Public ReadOnly Property State As ObjectStateEnum
        Get
            Return If(cn IsNot Nothing AndAlso cn.State = ConnectionState.Open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
        End Get
    End Property

    Public Sub Open(ByVal ConnectionString As String)
        Dim b As New SqlConnectionStringBuilder
        For Each par As String In Split(ConnectionString, ";")
            Dim i As Integer = InStr(par, "=")
            If i = 0 Then Continue For
            Select Case UCase(Trim(Left(par, i - 1)))
                Case "SERVER" : b.DataSource = Mid(par, i + 1)
                Case "UID" : b.UserID = Mid(par, i + 1)
                Case "PWD" : b.Password = Mid(par, i + 1)
                Case "DATABASE" : b.InitialCatalog = Mid(par, i + 1)
                Case "APP" : b.ApplicationName = Mid(par, i + 1)
                Case "WSID" : b.WorkstationID = Mid(par, i + 1)
            End Select
        Next
        cn = New SqlConnection(b.ConnectionString)
        cn.Open()
    End Sub

    ''' <summary>
    ''' Runs the batch and returns its first result set, read to the end.
    ''' </summary>
    Public Function Execute(ByVal CommandText As String) As Recordset
        Dim rs As New Recordset
        Using cmd As New SqlCommand(CommandText, cn)
            cmd.CommandTimeout = CommandTimeout
            Using da As New SqlDataAdapter(cmd)
                da.Fill(rs)
            End Using
        End Using
        Return rs
    End Function

    Public Sub Close()
        If cn IsNot Nothing Then cn.Close()
    End Sub
End Class

Public Enum ObjectStateEnum
    adStateClosed = 0
    adStateOpen = 1
End Enum
