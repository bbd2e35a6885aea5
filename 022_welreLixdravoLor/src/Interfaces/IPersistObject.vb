' Adds Save and Load without parameters to the cloning contract, and each one reports success as a
' Boolean.
Namespace Interfaces
    Public Interface IPersistObject
        Inherits IFactObject
        Function Save() As Boolean
        Function Load() As Boolean

    End Interface
End Namespace
