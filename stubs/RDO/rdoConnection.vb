' Stand-in for RDO's rdoConnection (no COM here). The Flex32 sign-in stand-in fills Connect with
' "SERVER=..;UID=..;PWD=..;DATABASE=.." and the programs build their SqlClient connections from it.

''' <summary>
''' A signed-in connection as the programs read it: its Connect string and query timeout.
''' </summary>
Public Class rdoConnection
    Public Property Connect As String = ""
    ''' <summary>
    ''' Seconds a query may run; RDO's default is 30.
    ''' </summary>
    Public Property QueryTimeout As Integer = 30

    ''' <summary>
    ''' Nothing is held open behind the Connect string, so closing only ends its use.
    ''' </summary>
    Public Sub Close()
    End Sub
End Class
