Option Compare Text

Imports System.Data.SqlClient

Partial Public Class elvavelPOSDA_TipoDocto

    ''' <summary>
    ''' Fills DBTipoDoctosPrevios of each type in TipoDocumento.DBTipoDoctos with the types that its
    ''' documents may be made from (TipoDocumentoRel, origin to destination), "*" (made new) first.
    ''' </summary>
    Public Sub LoadDoctosPrevios()
        Dim sql As New welreLix.VSQL
        Dim Listado As DataSet
        sql.Open(TipoDocumento.ConexionGL, Trans)
        sql.ClearParameter()
        sql.AddParameter("@empresa", TipoDocumento.Empresa)
        sql.tSql = "SELECT TipoDoctoDestino, TipoDoctoOrigen FROM TipoDocumentoRel WHERE Empresa = @empresa ORDER BY TipoDoctoDestino, TipoDoctoOrigen"
        Listado = sql.GetDataSet()
        If IsNothing(Listado) Then Exit Sub
        For Each TipoDocumentoP In TipoDocumento.DBTipoDoctos
            TipoDocumentoP.DBTipoDoctosPrevios = New Collection
            For Each rf As DataRow In Listado.Tables(0).Rows
                If FuncDA.Sql2Vb(rf("TipoDoctoDestino"), 8) = TipoDocumentoP.TipoDocto Then
                    TipoDocumentoP.DBTipoDoctosPrevios.Add(FuncDA.Sql2Vb(rf("TipoDoctoOrigen"), 8))
                End If
            Next
        Next
    End Sub

End Class
