' Exposes read-only error and status reporting, plus ResetStatus, which returns a Boolean.
Namespace Interfaces
    Public Interface PublicStatusObject
        ReadOnly Property ErrorFound() As Boolean
        ReadOnly Property Status As String
        Function ResetStatus() As Boolean
    End Interface
End Namespace
