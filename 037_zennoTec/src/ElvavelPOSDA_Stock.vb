' Searches product stock by product code, description and warehouse, and returns the matching rows
' through ReturnDS with a status character. The query is built only when stock.EsSap is set. Each
' non-empty filter is added as a LIKE condition in place of its placeholder, and empty filters
' drop out.
Option Compare Text
Imports brimeMex.brimeMex
Imports System.Text
Imports System.Data.SqlClient
Imports welreLix

Public Class elvavelPOSDA_Stock


    Public stock As IStock
    Public ReturnDS As DataSet
    Private Trans As SqlTransaction
    Private FuncDA As New ElvavelGeneral
    ' retorno de funciones.
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"


    Public Function LoadStock(ByVal Producto As String, ByVal descripcion As String, ByVal bodega As String) As Char
        Dim SQL As New VSQL
        Dim Parms As New StringBuilder
        Dim tSql As String
        Dim ds As New DataSet
        SQL.Open(stock.ConexionGL, Trans)
        SQL.ClearParameter()
        Parms.Remove(0, Parms.Length)

        ' The grid table is cleared here, but the query result goes to ReturnDS, not into this
        ' table.
        stock.DtGrStocks.Clear()

        If stock.EsSap Then
            ' Buscar por Producto Empresa
            tSql = "  select PRODUCTO, DESCPRODUCTO DESCRIPCION, STOCK from StockProducto1 where 1=1 $Producto$  $Descripcion$ $Bodega$ "
        Else
            ' When EsSap is not set the text stays empty, so the placeholder replacements below
            ' have nothing to act on.
            tSql = ""
        End If

        If Producto <> "" Then
            ' Matches by prefix with single quotes doubled. For example, AB'C becomes " and
            ' producto like 'AB''C%'".
            tSql = Replace(tSql, "$Producto$", " and producto like '" & Replace(Producto, "'", "''") & "%'")
        Else
            tSql = Replace(tSql, "$Producto$", "")
        End If

        If descripcion <> "" Then
            tSql = Replace(tSql, "$Descripcion$", " and DESCPRODUCTO like '" & Replace(descripcion, "'", "''") & "%'")
        Else
            tSql = Replace(tSql, "$Descripcion$", "")
        End If

        If bodega <> "" Then
            ' Adds no trailing %, so the warehouse must match in full unless the value itself
            ' contains wildcards.
            tSql = Replace(tSql, "$Bodega$", " and bodega like '" & Replace(bodega, "'", "''") & "'")
        Else
            tSql = Replace(tSql, "$Bodega$", "")
        End If

        Parms.Append(tSql)
        SQL.tSql = Parms.ToString
        ds = SQL.GetDataSet
        ' Same status codes as the other readers: "1" rows found, "0" empty, "2" no DataSet.
        If Not IsNothing(ds) Then
            If ds.Tables(0).Rows.Count > 0 Then
                ReturnDS = ds
                Return ReturnOk
            Else
                ReturnDS = ds
                Return ReturnVac
            End If
        End If
        ReturnDS = Nothing
        Return ReturnErr

    End Function

End Class
