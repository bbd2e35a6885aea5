' Contract for filling a caller-supplied list passed by reference, selected by criterion or query
' text, returning a Boolean result.
Option Strict Off
Option Explicit On

Namespace elvavelBLRRHHCore.Interfaces
    Public Interface IFuncionariosFichasSrv
        Function GetFichasFuncionarios(ByRef oList As System.Collections.IList, Optional ByVal sCriterio As String = "") As Boolean
        Function GetFichasFuncionariosByQuery(ByRef oList As System.Collections.IList, Optional ByVal sHql As String = "") As Boolean
    End Interface
End Namespace
