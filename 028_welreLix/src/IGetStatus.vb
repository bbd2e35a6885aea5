''' <summary>
''' Exposes an error flag and a status text for callers to check.
''' </summary>
Public Interface IGetStatus
    ReadOnly Property ErrorFound() As Boolean
    ReadOnly Property Status() As String
End Interface
