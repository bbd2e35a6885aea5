' Declares one cloning contract that returns Object, so callers must cast the copy.
Namespace Interfaces
    Public Interface IFactObject
        Function Clone() As Object
    End Interface
End Namespace
