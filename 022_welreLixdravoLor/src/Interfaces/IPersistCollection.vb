' Declares saving and loading for collections, where the Load overload that takes criteria returns
' Object rather than Boolean.
Namespace Interfaces
    Public Interface IPersistCollection
        Function Save() As Boolean
        Function Load() As Boolean
        Function Load(ByVal sCriteria As String) As Object
    End Interface
End Namespace
