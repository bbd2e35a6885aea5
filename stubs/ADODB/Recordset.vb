' Stand-in for ADODB.Recordset (no COM here): the rows that Connection.Execute read, held as a
' DataTable. Mono's OleDbDataAdapter.Fill(DataTable, recordset) is not implemented, so callers copy
' the rows with DataTable.Merge(recordset).
Imports System.Data

Public Class Recordset
    Inherits DataTable

    Public Property State As ObjectStateEnum = ObjectStateEnum.adStateOpen

    ''' <summary>
    ''' Lets the rows go; a closed recordset holds none.
    ''' </summary>
    Public Sub Close()
        Clear()
        State = ObjectStateEnum.adStateClosed
    End Sub
End Class
