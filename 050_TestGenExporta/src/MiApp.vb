' The program's sign-in: the Flex32 session and the connection that its Logon hands back.
Module MiApp
    Public MyAudit As New Flex32.Security
    Public conODBC As RDO.rdoConnection
End Module
