''' <summary>
''' Common contract for objects that report the outcome of their last operation.
''' </summary>
Public Interface IGetStatus

    ' Indica si se detecta un error en la ultima operacion
    ReadOnly Property ErrorFound() As Boolean

    ' Devuelve el mensaje de la ultima operacion o de errores
    ReadOnly Property Status() As String

End Interface
