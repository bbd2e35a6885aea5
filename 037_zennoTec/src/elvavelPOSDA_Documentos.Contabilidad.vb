' Runs lookups against the Documento and DocumentoD tables through a VSQL object opened on
' Documento.ConexionGL inside the current Trans. Each function fills $NAME$ placeholders in a SQL
' template with values from Documento, either doubling single quotes or passing them through
' FuncGeneral.Vb2Sql. It then executes the text and reads the returned SqlDataReader, closing it
' on every path where one comes back. The results cover three lookups: the number of the
' referenced document, the documents whose lines cite the current document as origin, and lot
' stock for a product. The private structure describes one tax entry per product line.
Option Compare Text
Imports brimeMex.brimeMex
Imports System.data
Imports System.data.SqlClient
Imports welreLix
Imports welreLix.ElvavelGeneral
Imports elvavelCommonDataAccess.CommonDataAccess
Imports elvavelBaseDatos
Imports System.Text
Imports System.Data.SqlDbType

Partial Public Class elvavelPOSDA_Documentos
#Region "Estructuras privadas para Contabilidad"
    Private Structure TabImpto_Type
        Dim idx As Integer            'index del producto
        Dim idlp As Long 'nro de item de impuesto en DocumentoImptoD/Linea
        Dim Fijo As Double            'Monto fijo total del impuesto sin redondeo en la moneda local. Coresponde valor a pasar a DocumentoImptoD.MontoDimpto
        Dim Tasa As Double            'Tasa TRIBUTO
        Dim FijoAcum As Double        'Monto fijo acumulado (para productos) sin redondeo en la moneda local Coresponde valor a pasar a DocumentoImptoD.MontoAcumDImpto
        Dim TasaAcum As Double        'Tasa TRIBUTO
        Dim FijoLP As Double          'Monto fijo en la moneda de la lista de precios sin redondeo. Coresponde valor a pasar a DocumentoImptoD.MontoDImptoFijoMO
        Dim MonedaLP As String        'Moneda de la Lista de Precios
    End Structure
#End Region
#Region "Funciones para Contabilidad"

    ''' <summary>
    ''' Looks up the document keyed by Documento.Empresa, RefTipoDocto and RefCorrelativo and
    ''' returns its Numero from the first row only. It returns an empty string when no reader comes
    ''' back or no row matches.
    ''' </summary>
    Public Function ObtenerNumeroRef() As String
        Dim sSql As String
        Dim dr As SqlDataReader
        Dim vsql As New VSQL
        Dim sqlBuilder As New System.Text.StringBuilder
        vsql.Open(Documento.ConexionGL, Trans)
        vsql.ClearParameter()
        sqlBuilder.Remove(0, sqlBuilder.Length)
        sSql = "Select Numero from Documento Where Empresa = '$Empresa$' and Tipodocto = '$TipoDoc$' " & _
                " And Correlativo = $Corr$"

        ' Doubling quotes keeps the value inside its SQL literal, so an empresa value of O'Neil is
        ' written as O''Neil.
        sSql = Replace(sSql, "$Empresa$", Replace(Documento.Empresa, "'", "''"))
        sSql = Replace(sSql, "$TipoDoc$", FuncGeneral.Vb2Sql(Documento.RefTipoDocto, elvavelDatatype.dt_char))
        sSql = Replace(sSql, "$Corr$", FuncGeneral.Vb2Sql(Documento.RefCorrelativo, elvavelDatatype.dt_char))
        sqlBuilder.Append(sSql)
        vsql.tSql = sqlBuilder.ToString
        dr = vsql.ExecuteSql("")
        If Not IsNothing(dr) Then
            If dr.Read Then
                ObtenerNumeroRef = CStr(FuncGeneral.Sql2Vb(dr.Item("numero"), elvavelDatatype.dt_char))
                dr.Close()
                Return ObtenerNumeroRef
            Else
                dr.Close()
                Return ""
            End If
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' COL is ByRef and is replaced by a new Collection before the query, so whatever the caller
    ''' passed in is dropped. It returns "True" for zero or more rows and "False" only when no
    ''' reader comes back, in which case COL stays empty.
    ''' </summary>
    Public Function ObtenerDoctoPost(ByRef COL As Collection) As String
        Dim sSql As String
        Dim dr As SqlDataReader
        Dim s As String
        Dim vsql As New VSQL
        Dim sqlBuilder As New System.Text.StringBuilder
        vsql.Open(Documento.ConexionGL, Trans)
        vsql.ClearParameter()
        sqlBuilder.Remove(0, sqlBuilder.Length)
        COL = New Collection

        ' Selects distinct header keys of documents having at least one line whose TipoDoctoOrigen
        ' and CorrelativoOrigen point at the current document. The results are ordered by
        ' Correlativo, TipoDocto and Numero.
        sSql = "SELECT distinct h.Correlativo, h.TipoDocto, h.Numero " & _
               "FROM Documento h, DocumentoD d " & _
               "WHERE d.Empresa='$EMPRESA$' and " & _
               "d.TipoDoctoOrigen='$TIPODOCTO$' and d.CorrelativoOrigen=$CORRELATIVO$ " & _
               "and d.Empresa=h.Empresa and d.TipoDocto=h.TipoDocto and d.Correlativo=h.Correlativo " & _
               "ORDER BY 1,2,3 "

        sSql = Replace(sSql, "$EMPRESA$", Replace(Documento.Empresa, "'", "''"))
        sSql = Replace(sSql, "$TIPODOCTO$", FuncGeneral.Vb2Sql(Documento.TipoDocto, elvavelDatatype.dt_char))
        sSql = Replace(sSql, "$CORRELATIVO$", FuncGeneral.Vb2Sql(Documento.Correlativo, elvavelDatatype.dt_entero))
        sqlBuilder.Append(sSql)
        vsql.tSql = sqlBuilder.ToString
        Dim d As Boolean
        d = False
        dr = vsql.ExecuteSql("")
        If Not IsNothing(dr) Then
            If dr.Read Then
                ' The first row was already read by the If above. Each pass formats the current
                ' row and then advances, and d ends the loop once Read returns False. A row yields
                ' a string such as "Tipodocto=FAC;Correlativo=12;numero=0001".
                Do While Not (d)
                    s = "Tipodocto=" & FuncGeneral.Sql2Vb(dr.Item("TIPODOCTO"), elvavelDatatype.dt_char)
                    s = s & ";Correlativo=" & FuncGeneral.Sql2Vb(dr.Item("CORRELATIVO"), elvavelDatatype.dt_entero)
                    s = s & ";numero=" & FuncGeneral.Sql2Vb(dr.Item("NUMERO"), elvavelDatatype.dt_char)
                    COL.Add(s)
                    If Not dr.Read Then d = True
                Loop
                dr.Close()
                Return CStr(True)
            Else
                dr.Close()
                Return CStr(True)
            End If
        Else
            Return CStr(False)
        End If
    End Function
    ''' <summary>
    ''' Sums stock per series, lot, expiry date, warehouse and location for sProducto, using only
    ''' lines dated on or after Documento.FechaApertura. Lines of the current document are left out
    ''' of the sum.
    ''' </summary>
    Public Function ObtenerLotes(ByVal factorI As Integer, ByVal sProducto As String, Optional ByVal PrecedenteAL As Boolean = False) As String
        Dim sSql As String
        Dim dr As SqlDataReader
        Dim s As String
        Dim vsql As New VSQL
        Dim sqlBuilder As New System.Text.StringBuilder
        vsql.Open(Documento.ConexionGL, Trans)
        vsql.ClearParameter()
        sqlBuilder.Remove(0, sqlBuilder.Length)

        ' With factorI = 0 only booked movement counts (Cantidad*FactorInventario), and this query
        ' has no ORDER BY.
        If factorI = 0 Then
            sSql = "SELECT Serie, Lote, FechaVcto, " & _
                "Sum(Cantidad*FactorInventario) Stock, Bodega, Ubicacion " & _
                "FROM DocumentoD WHERE Empresa='$EMPRESA$' and Producto='$PRODUCTO$' $TieneLote$ " & _
                " $WHEREBODEGA$ $BodDestino$ and FactorInventario<>0 and Vigente not in ('A','P') " & _
                "and fecha>='$FECHAAPERTURA$'" & _
                "and not (TipoDocto='$TIPODOCTO$' and Correlativo=$CORRELATIVO$) " & _
                "GROUP BY Serie, Lote, FechaVcto, Bodega, Ubicacion " & _
                "HAVING Sum(Cantidad * FactorInventario) > 0 "
        Else
            ' A nonzero factorI also adds the unassigned remainder times FactorInvProyectado. For
            ' example, Cantidad 10, CantidadAsignada 4, FactorInventario 0 and FactorInvProyectado
            ' -1 contribute -6 to the group. Results are ordered by earliest expiry first.
            sSql = "SELECT Serie, Lote, FechaVcto, " & _
                "Sum(Cantidad*FactorInventario+(Cantidad-CantidadAsignada)*FactorInvProyectado) Stock, Bodega, Ubicacion " & _
                "FROM DocumentoD WHERE Empresa='$EMPRESA$' and Producto='$PRODUCTO$' $WHEREBODEGA$ $WHEREUBIC$ " & _
                "$BodDestino$ and (FactorInventario <> 0 " & _
                "or (FactorInvProyectado<>0 and Cantidad>CantidadAsignada)) " & _
                "and Vigente not in ('A','P') and fecha>='$FECHAAPERTURA$' " & _
                "and not (TipoDocto='$TIPODOCTO$' and Correlativo=$CORRELATIVO$) " & _
                "GROUP BY Serie, Lote, FechaVcto, Bodega, Ubicacion " & _
                "HAVING Sum(Cantidad*FactorInventario+(Cantidad-CantidadAsignada)*FactorInvProyectado) > 0 " & _
                "ORDER BY FechaVcto, Serie, Lote"

        End If

        sSql = Replace(sSql, "$EMPRESA$", Replace(Documento.Empresa, "'", "''"))
        sSql = Replace(sSql, "$PRODUCTO$", Replace(sProducto, "'", "''"))
        ' The date is written with FuncGeneral.FormatoFecha and lands inside the quotes of the
        ' fecha>= comparison.
        sSql = Replace(sSql, "$FECHAAPERTURA$", Documento.FechaApertura.ToString(FuncGeneral.FormatoFecha))
        sSql = Replace(sSql, "$TIPODOCTO$", Replace(Documento.TipoDocto, "'", "''"))
        sSql = Replace(sSql, "$CORRELATIVO$", Documento.Correlativo.ToString)
        ' These four placeholders are replaced with nothing, so the query adds no extra filter by
        ' lot, warehouse, location or destination.
        sSql = Replace(sSql, "$TieneLote$", "")
        sSql = Replace(sSql, "$WHEREBODEGA$", "")
        sSql = Replace(sSql, "$WHEREUBIC$", "")
        sSql = Replace(sSql, "$BodDestino$", "")

        sqlBuilder.Append(sSql)
        vsql.tSql = sqlBuilder.ToString
        dr = vsql.ExecuteSql("")
        If Not IsNothing(dr) Then
            ' Only the first row is read; its Serie, Lote and Bodega are formatted into s. The
            ' function returns "True" whether or not a row is found, and "False" only when no
            ' reader comes back.
            If dr.Read Then
                s = "Serie=" & FuncGeneral.Sql2Vb(dr.Item("SERIE"), elvavelDatatype.dt_char)
                s = s & ";Lote=" & FuncGeneral.Sql2Vb(dr.Item("LOTE"), elvavelDatatype.dt_char)
                s = s & ";Bodega=" & FuncGeneral.Sql2Vb(dr.Item("BODEGA"), elvavelDatatype.dt_char)
                dr.Close()
                Return CStr(True)
            Else
                dr.Close()
                Return CStr(True)
            End If
        Else
            Return CStr(False)
        End If
    End Function


#End Region
End Class
