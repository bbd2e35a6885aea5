' Reads data from an origin document of the current company into the current one: its currency and
' parity, its scheduled payments filtered by payment code, and its formula values together with
' the header currency. Each loader opens VSQL on Documento.ConexionGL inside Me.Trans, fills a SQL
' template by replacing $…$ placeholders with values formatted by FuncGeneral.Vb2Sql, and runs it
' as a DataSet. Comma lists of codes or names are turned into quoted IN lists by ListaSql. Results
' come back as ReturnOk, ReturnVac or ReturnErr, and the payment and formula loaders leave their
' rows in ReturnDS.
Option Compare Text

Imports welreLix.ElvavelGeneral
Imports welreLix
Imports brimeMex.brimeMex
Imports System.Data.SqlClient
Imports System
Imports System.Text
Imports System.Collections.Generic
Imports elvavelCommonDataAccess

Partial Public Class elvavelPOSDA_Documentos


    ''' <summary>
    ''' Splits a comma list, trims each item, removes one pair of surrounding single quotes and
    ''' undoubles inner quotes, then re-quotes each value through Vb2Sql type 8. Input "'A', B"
    ''' therefore gives two quoted entries, one for A and one for B. A null list is split as an
    ''' empty string and still yields one entry.
    ''' </summary>
    Private Function ListaSql(lista As String) As String
        Dim partes As New List(Of String)
        For Each item As String In If(lista, "").Split(","c)
            Dim valor As String = item.Trim()
            ' Requiring at least two characters keeps a lone quote from being cut to a negative
            ' length.
            If valor.Length >= 2 AndAlso valor.StartsWith("'") AndAlso valor.EndsWith("'") Then
                valor = valor.Substring(1, valor.Length - 2).Replace("''", "'")
            End If
            partes.Add("'" & Me.FuncGeneral.Vb2Sql(valor, 8) & "'")
        Next
        Return String.Join(",", partes)
    End Function

    ''' <summary>
    ''' Copies Moneda and Paridad of the origin document into Me.Documento. ReturnErr comes back
    ''' only when no DataSet is returned. If there are no rows, Documento is left unchanged and
    ''' ReturnOk is still returned. If there are several rows, the last one wins.
    ''' </summary>
    Public Function LoadDocumentoPrevioMoneda(tipodocto As String, numero As String, correlativo As String) As Char
        Dim vsql As New VSQL
        Dim dr As DataRow
        Dim ds As New DataSet
        Dim dt As DataTable
        Dim reader As SqlClient.SqlDataReader
        Dim myQuery As String
        Dim Where As String
        Dim sql As New StringBuilder


        vsql.Open(Documento.ConexionGL, Me.Trans)
        vsql.ClearParameter()


        sql.Remove(0, sql.Length)


        myQuery = "SELECT " & vbCrLf & _
" paridad, moneda  " & vbCrLf & _
" FROM Documento " & vbCrLf & _
" WHERE Empresa = '$Empresa$' and TipoDocto = '$TipoDoctoOrigen$' and Correlativo = $CorrelativoOrigen$ "

        Where = myQuery
        Where = Replace(Where, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8))
        Where = Replace(Where, "$TipoDoctoOrigen$", Me.FuncGeneral.Vb2Sql(tipodocto, 8))
        ' The correlative uses format 5 and sits unquoted in the template, while the text keys use
        ' format 8 inside quotes.
        Where = Replace(Where, "$CorrelativoOrigen$", Me.FuncGeneral.Vb2Sql(correlativo, 5))


        sql.Append(Where)
        vsql.tSql = sql.ToString

        ds = vsql.GetDataSet

        If Not IsNothing(ds) Then
            If ds.Tables(0).Rows.Count > 0 Then
            Else

            End If
        Else
            Return Me.ReturnErr
        End If
        ' A null DataSet has already returned above, so Tables(0) is reached only with a result.
        If ds.Tables(0).Rows.Count > 0 Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then

                For Each dr In dt.Rows


                    Me.Documento.Moneda = CType(Me.FuncGeneral.Sql2Vb(dr.Item("Moneda"), 8), String)
                    Me.Documento.Paridad = CType(Me.FuncGeneral.Sql2Vb(dr.Item("Paridad"), 8), Double)



                Next

            End If

        End If

        Return Me.ReturnOk


    End Function

    ''' <summary>
    ''' Tipo is a comma list of payment codes, quoted or not. Only TipoPago 'S' rows with a listed
    ''' code are returned, in Linea order.
    ''' </summary>
    Public Function LoadDocumentoPrevioPagos(tipodocto As String, numero As String, correlativo As String, Tipo As String) As Char
        Dim vsql As New VSQL
        Dim ds As New DataSet
        Dim myQuery As String
        Dim Where As String
        Dim sql As New StringBuilder


        vsql.Open(Documento.ConexionGL, Me.Trans)
        vsql.ClearParameter()

        sql.Remove(0, sql.Length)

        myQuery = "SELECT CodigoPago, FechaVcto, Monto " & vbCrLf & _
"FROM DocumentoP " & vbCrLf & _
"WHERE Empresa = '$Empresa$' and TipoDocto = '$TipoDoctoOrigen$' and Correlativo = $CorrelativoOrigen$ AND TipoPago='S' and codigopago in ($CodigoPago$) " & vbCrLf & _
"ORDER BY Linea"

        Where = myQuery
        Where = Replace(Where, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8))
        Where = Replace(Where, "$TipoDoctoOrigen$", Me.FuncGeneral.Vb2Sql(tipodocto, 8))
        Where = Replace(Where, "$CorrelativoOrigen$", Me.FuncGeneral.Vb2Sql(correlativo, 5))
        Where = Replace(Where, "$CodigoPago$", ListaSql(Tipo))

        sql.Append(Where)
        vsql.tSql = sql.ToString

        ds = vsql.GetDataSet


        If Not IsNothing(ds) Then
            If ds.Tables(0).Rows.Count > 0 Then
                Me.ReturnDS = ds
                Return Me.ReturnOk
            Else
                ' The empty DataSet is still exposed, so callers receiving ReturnVac get a table
                ' with no rows instead of a stale result.
                Me.ReturnDS = ds
                Return Me.ReturnVac
            End If
        Else
            Return Me.ReturnErr
        End If


    End Function

    ''' <summary>
    ''' Joins DocumentoV with its Documento header, so each formula row carries the origin currency
    ''' and parity.
    ''' </summary>
    Public Function LoadFormulasPrevio(FormulasEdit As String, tipodoctop As String, correlativop As String) As Char

        Dim vsql As New VSQL
        Dim ds As New DataSet
        Dim myQuery As String
        Dim Where As String
        Dim sql As New StringBuilder

        vsql.Open(Documento.ConexionGL, Me.Trans)
        vsql.ClearParameter()

        sql.Remove(0, sql.Length)

        myQuery = "SELECT a.Nombre, a.Monto, a.MontoIngreso,a.Texto, a.Porcentaje, b.Moneda, b.Paridad " & vbCrLf & _
 "FROM DocumentoV a, Documento B" & vbCrLf & _
 "WHERE a.Empresa='$Empresa$' and a.TipoDocto='$TipoDoctoOrigen$' and a.Correlativo=$CorrelativoOrigen$ AND Nombre in ($FormulasEdit$) " & _
 "And a.Empresa = B.Empresa and a.Tipodocto = b.Tipodocto and a.Correlativo = b.Correlativo "


        Where = myQuery
        ' Mid drops the first character before splitting; for example, ",F1,F2" becomes "F1,F2".
        Where = Replace(Where, "$FormulasEdit$", ListaSql(Mid(FormulasEdit, 2)))
        Where = Replace(Where, "$Empresa$", Me.FuncGeneral.Vb2Sql(Me.Documento.Empresa, 8))
        Where = Replace(Where, "$TipoDoctoOrigen$", Me.FuncGeneral.Vb2Sql(tipodoctop, 8))
        Where = Replace(Where, "$CorrelativoOrigen$", Me.FuncGeneral.Vb2Sql(correlativop, 5))

        sql.Append(Where)
        vsql.tSql = sql.ToString

        ds = vsql.GetDataSet

        If Not IsNothing(ds) Then
            If ds.Tables(0).Rows.Count > 0 Then
                Me.ReturnDS = ds
                Return Me.ReturnOk
            Else
                Me.ReturnDS = ds
                Return Me.ReturnVac
            End If
        Else
            ' Unlike the payments loader, an error here clears ReturnDS, so an earlier result
            ' cannot be read by mistake.
            Me.ReturnDS = Nothing
            Return Me.ReturnErr
        End If


    End Function
End Class
