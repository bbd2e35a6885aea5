Option Compare Text

Imports System.Data.SqlClient
Imports System.Text

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Reads the lines of the document (Secuencia 0 and up, by Linea) with the product data, the
    ''' price list values when the type uses price lists, the origin line and the extra columns of
    ''' the type, in the columns that CargarColeccionProductos reads, into ReturnDS.
    ''' </summary>
    Public Function LoadProductos(ByVal ListaPrecio As Boolean, ByVal TD_ProdFields As String, ByVal TD_AuxFields As String, ByVal TD_ProdFieldsGr As String) As Char
        Dim Vsql As New welreLix.VSQL
        Dim ds As DataSet
        Dim tSql As String
        Dim sb As New StringBuilder

        Vsql.Open(Documento.ConexionGL, Trans)
        Vsql.ClearParameter()

        tSql = "SELECT d.*, p.Glosa Descripcion, p.Unidad Prod_Unidad, p.Decimales Prod_Decimales, p.CostoEstandar Prod_CostoEstandar, " &
               "p.Costo Prod_Costo, p.PrecioVenta Prod_PrecioVenta, p.UnidadAlt Prod_UnidadAlt, p.FactorAlt Prod_FactorAlt, " &
               "p.DecimalesAlt Prod_DecimalesAlt, p.Serie Prod_Serie, p.Lote Prod_Lote, p.FechaVcto Prod_FechaVcto, p.ValidaStock Prod_ValidaStock, " &
               "p.Factor1, p.Factor2, p.Factor3, p.Factor4, p.Factor5, p.Factor6, p.Factor7, p.Factor8, p.Factor9, p.Factor10, " &
               "p.Factor11, p.Factor12, p.Factor13, p.Factor14, p.Factor15, p.Factor16, p.Factor17, p.Factor18, p.Factor19, p.Factor20, p.KitVirtual, $LPFIELD$ $AUXFIELD$ " &
               "coalesce(o.Numero,'') NumeroOrigen, coalesce(od.Linea,0) LineaOrigen, coalesce(od.Serie,'') SerieOrigen, coalesce(od.Lote,'') LoteOrigen, od.FechaVcto FechaVctoOrigen, " &
               "coalesce(od.Cantidad - od.CantidadAsignada,0) SaldoOrigen " &
               "FROM $DOCUMENTOD$ d INNER JOIN Producto p ON p.Empresa = d.Empresa and p.Producto = d.Producto " &
               "LEFT JOIN $DOCUMENTO$ o ON o.Empresa = d.Empresa and o.TipoDocto = d.TipoDoctoOrigen and o.Correlativo = d.CorrelativoOrigen " &
               "LEFT JOIN $DOCUMENTOD$ od ON od.Empresa = d.Empresa and od.TipoDocto = d.TipoDoctoOrigen and od.Correlativo = d.CorrelativoOrigen and od.Secuencia = d.SecuenciaOrigen $LPFROM$ " &
               "WHERE d.Empresa = @empresa and d.TipoDocto = @tipodocto and d.Correlativo = @correlativo and d.Secuencia >= 0 " &
               "ORDER BY d.Linea "

        If ListaPrecio Then
            tSql = Replace(tSql, "$LPFIELD$", "coalesce(lp.Valor,0) LPPrecio, coalesce(lp.Moneda,'') LPMoneda, coalesce(lp.PorcMaxDesc,0) LPMaxDesc, coalesce(lp.PorcMaxDesc1,0) LPMaxDesc1, " &
                           "coalesce(lp.PorcMaxDesc2,0) LPMaxDesc2, coalesce(lp.PorcMaxDesc3,0) LPMaxDesc3, coalesce(lp.PorcMaxDesc4,0) LPMaxDesc4, coalesce(lp.PorcMaxDesc5,0) LPMaxDesc5, " &
                           "coalesce(lp.Intervalo,0) Intervalo, coalesce(lp.PorcentajeInt,0) PorcentajeInt, coalesce(lp.Cantidad,0) CantidadVol, coalesce(lp.Tipo,'') TipoVol, coalesce(lp.ValorC,0) ValorCVol, ")
            tSql = Replace(tSql, "$LPFROM$", "LEFT JOIN ListaPrecioD lp ON lp.Empresa = d.Empresa and lp.Producto = d.Producto and lp.IdLisPrecio = @idlisprecio and lp.FechaVigencia = d.FechaVigenciaLP ")
            Vsql.AddParameter("@idlisprecio", Documento.ListaPrecioID)
        Else
            tSql = Replace(tSql, "$LPFIELD$", "0 LPPrecio, '' LPMoneda, 0 LPMaxDesc, 0 LPMaxDesc1, 0 LPMaxDesc2, 0 LPMaxDesc3, 0 LPMaxDesc4, 0 LPMaxDesc5, " &
                           "0 Intervalo, 0 PorcentajeInt, 0 CantidadVol, '' TipoVol, 0 ValorCVol, ")
            tSql = Replace(tSql, "$LPFROM$", "")
        End If
        tSql = Replace(tSql, "$AUXFIELD$", TD_ProdFields & TD_AuxFields)
        tSql = Replace(tSql, "$DOCUMENTOD$", FuncGeneral.DocumentoD(Documento.EsSap))
        tSql = Replace(tSql, "$DOCUMENTO$", FuncGeneral.Documento(Documento.EsSap))
        Vsql.AddParameter("@empresa", Documento.Empresa)
        Vsql.AddParameter("@tipodocto", Documento.TipoDocto)
        Vsql.AddParameter("@correlativo", Documento.Correlativo)

        sb.Append(tSql)
        Vsql.tSql = sb.ToString
        ds = Vsql.GetDataSet

        ReturnDS = ds
        If IsNothing(ds) Then Return ReturnErr
        If ds.Tables(0).Rows.Count = 0 Then Return ReturnVac
        Return ReturnOk
    End Function

    ''' <summary>
    ''' Fills the formulas of the document from the rows that LoadFormulas read, each row into the
    ''' formula of the same Nombre, and marks them as stored. Formulas with no row keep their values.
    ''' </summary>
    Public Sub CargarColeccionFormulas(ByVal ds As DataSet, ByRef ColFormulas As Collection)
        Dim dr As DataRow
        For Each dr In ds.Tables(0).Rows
            For Each Formula In ColFormulas
                If Formula.Nombre = FuncGeneral.Sql2Vb(dr("Nombre"), 8) Then
                    Formula.Orden = FuncGeneral.Sql2Vb(dr("Orden"), 20)
                    Formula.Factor = FuncGeneral.Sql2Vb(dr("Factor"), 20)
                    Formula.Monto = FuncGeneral.Sql2Vb(dr("Monto"), 5)
                    Formula.MontoIngreso = FuncGeneral.Sql2Vb(dr("MontoIngreso"), 5)
                    Formula.MontoBimoneda = FuncGeneral.Sql2Vb(dr("MontoBimoneda"), 5)
                    Formula.Ajuste = FuncGeneral.Sql2Vb(dr("Ajuste"), 5)
                    Formula.AjusteIngreso = FuncGeneral.Sql2Vb(dr("AjusteIngreso"), 5)
                    Formula.Texto = FuncGeneral.Sql2Vb(dr("Texto"), 8)
                    Formula.Porcentaje = FuncGeneral.Sql2Vb(dr("Porcentaje"), 5)
                    Formula.BNuevo = False
                    PosReadFormulas(Formula)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Deletes the document, its lines, payments and formulas inside Trans. The caller then reverses
    ''' what the lines had taken from their origin documents.
    ''' </summary>
    Public Function BorrarDocumento(ByRef MsgErr As String) As Char
        Dim Vsql As New welreLix.VSQL
        Dim dr As SqlDataReader
        Vsql.Open(Documento.ConexionGL, Trans)
        For Each tabla As String In {FuncGeneral.DocumentoV(Documento.EsSap), FuncGeneral.DocumentoP(Documento.EsSap), FuncGeneral.DocumentoD(Documento.EsSap), FuncGeneral.Documento(Documento.EsSap)}
            Vsql.ClearParameter()
            Vsql.AddParameter("@empresa", Documento.Empresa)
            Vsql.AddParameter("@tipodocto", Documento.TipoDocto)
            Vsql.AddParameter("@correlativo", Documento.Correlativo)
            Vsql.tSql = "DELETE FROM " & tabla & " WHERE Empresa = @empresa and TipoDocto = @tipodocto and Correlativo = @correlativo"
            dr = Vsql.ExecuteSql(MsgErr)
            If IsNothing(dr) Then Return ReturnErr
            dr.Close()
        Next
        Return ReturnOk
    End Function

    ''' <summary>
    ''' The documents of the company of one type, with the dates and numbers in the ranges given (a
    ''' 1900-01-01 date or an empty number leaves that end open), for the document list.
    ''' </summary>
    Public Function LoadDocumentos(ByVal TipoDocto As String, ByVal FechaIni As Date, ByVal FechaFin As Date, ByVal NumeroIni As String, ByVal NumeroFin As String) As Char
        Dim Vsql As New welreLix.VSQL
        Dim ds As DataSet
        Dim tSql As String
        Vsql.Open(Documento.ConexionGL, Trans)
        Vsql.ClearParameter()
        tSql = "SELECT TipoDocto, Numero, IdCtaCte, Fecha, FechaVcto, Total, Aprobacion, Vigencia, Emitido, PeriodoLibro, Correlativo, Caja, Vendedor, Moneda, TotalIngreso " &
               "FROM " & FuncGeneral.Documento(Documento.EsSap) & " WHERE Empresa = @empresa and TipoDocto = @tipodocto"
        Vsql.AddParameter("@empresa", Documento.Empresa)
        Vsql.AddParameter("@tipodocto", TipoDocto)
        If FechaIni <> DateSerial(1900, 1, 1) Then
            tSql &= " and Fecha >= @fechaini"
            Vsql.AddParameter("@fechaini", FechaIni)
        End If
        If FechaFin <> DateSerial(1900, 1, 1) Then
            tSql &= " and Fecha <= @fechafin"
            Vsql.AddParameter("@fechafin", FechaFin)
        End If
        If NumeroIni <> "" Then
            tSql &= " and Numero >= @numeroini"
            Vsql.AddParameter("@numeroini", NumeroIni)
        End If
        If NumeroFin <> "" Then
            tSql &= " and Numero <= @numerofin"
            Vsql.AddParameter("@numerofin", NumeroFin)
        End If
        Vsql.tSql = tSql & " ORDER BY Fecha, Numero"
        ds = Vsql.GetDataSet
        ReturnDS = ds
        If IsNothing(ds) Then Return ReturnErr
        If ds.Tables(0).Rows.Count = 0 Then Return ReturnVac
        Return ReturnOk
    End Function

    ''' <summary>
    ''' "(d.TipoDocto = @tN and d.Correlativo = @cN) or ..." for the documents selected in DTSelec
    ''' (columns tipodocto and Correlativo), with its parameters added to Vsql.
    ''' </summary>
    Private Function DoctosSeleccionados(ByVal DTSelec As DataTable, ByVal Vsql As welreLix.VSQL) As String
        Dim lista As New List(Of String)
        Dim i As Integer
        For Each dr As DataRow In DTSelec.Rows
            i += 1
            lista.Add("(d.TipoDocto = @t" & i & " and d.Correlativo = @c" & i & ")")
            Vsql.AddParameter("@t" & i, dr("tipodocto").ToString)
            Vsql.AddParameter("@c" & i, CLng(dr("Correlativo")))
        Next
        If lista.Count = 0 Then Return "1 = 0"
        Return "(" & String.Join(" or ", lista) & ")"
    End Function

    ''' <summary>
    ''' How many lines the documents selected in DTSelec have, pending or not.
    ''' </summary>
    Public Function BuscaCantLineaDoctoOrigen(ByVal DTSelec As DataTable) As Integer
        Dim Vsql As New welreLix.VSQL
        Dim ds As DataSet
        Vsql.Open(Documento.ConexionGL, Trans)
        Vsql.ClearParameter()
        Vsql.AddParameter("@empresa", Documento.Empresa)
        Vsql.tSql = "SELECT COUNT(*) FROM " & FuncGeneral.DocumentoD(Documento.EsSap) & " d WHERE d.Empresa = @empresa and d.Secuencia >= 0 and " & DoctosSeleccionados(DTSelec, Vsql)
        ds = Vsql.GetDataSet
        If IsNothing(ds) Then Return 0
        Return CInt(ds.Tables(0).Rows(0)(0))
    End Function

    ''' <summary>
    ''' The pending lines (quantity not yet assigned) of the documents selected in DTSelec whose
    ''' product type the document type TipoDocto accepts, with their origin data, the product and
    ''' the price list values, in the columns that CargarColeccionProductosSelecPendientes reads.
    ''' </summary>
    Public Function LoadProductosSelecPendientes(ByVal DTSelec As DataTable, ByVal ListaPrecio As Boolean, ByVal TipoDocto As String) As Char
        Dim Vsql As New welreLix.VSQL
        Dim ds As DataSet
        Dim tSql As String
        Vsql.Open(Documento.ConexionGL, Trans)
        Vsql.ClearParameter()
        tSql = "SELECT d.*, h.Paridad, h.Numero NumeroOrigen, d.Cantidad - d.CantidadAsignada SaldoOrigen, d.Serie SerieOrigen, d.Lote LoteOrigen, " &
               "p.Glosa Descripcion, p.FechaVcto BFechaVcto, p.Unidad Prod_Unidad, p.Decimales Prod_Decimales, p.CostoEstandar Prod_CostoEstandar, p.Costo Prod_Costo, " &
               "p.PrecioVenta Prod_PrecioVenta, p.UnidadAlt Prod_UnidadAlt, p.FactorAlt Prod_FactorAlt, p.DecimalesAlt Prod_DecimalesAlt, p.Serie Prod_Serie, " &
               "p.Lote Prod_Lote, p.FechaVcto Prod_FechaVcto, p.ValidaStock Prod_ValidaStock, " &
               "p.Factor1, p.Factor2, p.Factor3, p.Factor4, p.Factor5, p.Factor6, p.Factor7, p.Factor8, p.Factor9, p.Factor10, " &
               "p.Factor11, p.Factor12, p.Factor13, p.Factor14, p.Factor15, p.Factor16, p.Factor17, p.Factor18, p.Factor19, p.Factor20, p.KitVirtual, $LPFIELD$ " &
               "FROM $DOCUMENTOD$ d INNER JOIN $DOCUMENTO$ h ON h.Empresa = d.Empresa and h.TipoDocto = d.TipoDocto and h.Correlativo = d.Correlativo " &
               "INNER JOIN Producto p ON p.Empresa = d.Empresa and p.Producto = d.Producto " &
               "INNER JOIN TipoDocumentoProd x ON x.Empresa = d.Empresa and x.TipoProducto = p.TipoProducto and x.TipoDocto = @destino $LPFROM$ " &
               "WHERE d.Empresa = @empresa and d.Secuencia >= 0 and d.Cantidad > d.CantidadAsignada and $SELECCION$ " &
               "ORDER BY d.TipoDocto, d.Correlativo, d.Linea"
        If ListaPrecio Then
            tSql = Replace(tSql, "$LPFIELD$", "coalesce(lp.Valor,0) LPPrecio, coalesce(lp.Moneda,'') LPMoneda, coalesce(lp.PorcMaxDesc,0) LPMaxDesc, coalesce(lp.PorcMaxDesc1,0) LPMaxDesc1, " &
                           "coalesce(lp.PorcMaxDesc2,0) LPMaxDesc2, coalesce(lp.PorcMaxDesc3,0) LPMaxDesc3, coalesce(lp.PorcMaxDesc4,0) LPMaxDesc4, coalesce(lp.PorcMaxDesc5,0) LPMaxDesc5, " &
                           "coalesce(lp.Intervalo,0) Intervalo, coalesce(lp.PorcentajeInt,0) PorcentajeInt, coalesce(lp.Cantidad,0) CantidadVol, coalesce(lp.Tipo,'') TipoVol, " &
                           "coalesce(lp.ValorC,0) ValorCVol, coalesce(lp.Tipo,'') TipoTramo, coalesce(lp.TipoTramoDif,'') TipoTramoDif")
            tSql = Replace(tSql, "$LPFROM$", "LEFT JOIN ListaPrecioD lp ON lp.Empresa = d.Empresa and lp.Producto = d.Producto and lp.IdLisPrecio = @idlisprecio " &
                           "and lp.FechaVigencia = (SELECT MAX(v.FechaVigencia) FROM ListaPrecioD v WHERE v.Empresa = lp.Empresa and v.IdLisPrecio = lp.IdLisPrecio " &
                           "and v.Producto = lp.Producto and v.FechaVigencia <= @fecha)")
            Vsql.AddParameter("@idlisprecio", Documento.ListaPrecioID)
            Vsql.AddParameter("@fecha", Documento.Fecha)
        Else
            tSql = Replace(tSql, "$LPFIELD$", "0 LPPrecio, '' LPMoneda, 0 LPMaxDesc, 0 LPMaxDesc1, 0 LPMaxDesc2, 0 LPMaxDesc3, 0 LPMaxDesc4, 0 LPMaxDesc5, " &
                           "0 Intervalo, 0 PorcentajeInt, 0 CantidadVol, '' TipoVol, 0 ValorCVol, '' TipoTramo, '' TipoTramoDif")
            tSql = Replace(tSql, "$LPFROM$", "")
        End If
        tSql = Replace(tSql, "$DOCUMENTOD$", FuncGeneral.DocumentoD(Documento.EsSap))
        tSql = Replace(tSql, "$DOCUMENTO$", FuncGeneral.Documento(Documento.EsSap))
        Vsql.AddParameter("@empresa", Documento.Empresa)
        Vsql.AddParameter("@destino", TipoDocto)
        Vsql.tSql = Replace(tSql, "$SELECCION$", DoctosSeleccionados(DTSelec, Vsql))
        ds = Vsql.GetDataSet
        ReturnDS = ds
        If IsNothing(ds) Then Return ReturnErr
        If ds.Tables(0).Rows.Count = 0 Then Return ReturnVac
        Return ReturnOk
    End Function

    ''' <summary>
    ''' Carries a line's change of quantity to the origin line it was taken from: a saved line takes
    ''' what it grew (Cantidad less Save_Cantidad), a deleted one gives its saved quantity back, and
    ''' Anula (an annulled document made valid again) takes it again. The origin document goes
    ''' into Previos once, as (1) type, (2) correlativo, (3) Row and (4) IsDelete, for
    ''' SavePreviosEncabezado.
    ''' </summary>
    Public Function SavePrevios(ByVal Linea As brimeMex.brimeMex.IDocumentoD, ByRef Previos As Collection, ByVal IsDelete As Boolean, ByVal Row As Long, ByRef MsgErr As String, ByVal Anula As Boolean, ByVal Canje As Boolean) As Boolean
        Dim Vsql As New welreLix.VSQL
        Dim dr As SqlDataReader
        Dim Cantidad As Double
        Dim Clave As String
        If IsDelete Then
            Cantidad = IIf(Anula, Linea.Save_Cantidad, -Linea.Save_Cantidad)
        Else
            Cantidad = Linea.Cantidad - Linea.Save_Cantidad
        End If
        Vsql.Open(Documento.ConexionGL, Trans)
        Vsql.ClearParameter()
        Vsql.AddParameter("@cantidad", Cantidad)
        Vsql.AddParameter("@empresa", Documento.Empresa)
        Vsql.AddParameter("@tipodocto", Linea.TipodoctoOrigen)
        Vsql.AddParameter("@correlativo", Linea.CorrelativoOrigen)
        Vsql.AddParameter("@secuencia", Linea.SecuenciaOrigen)
        Vsql.tSql = "UPDATE " & FuncGeneral.DocumentoD(Documento.EsSap) & " SET CantidadAsignada = CantidadAsignada + @cantidad " &
                    "WHERE Empresa = @empresa and TipoDocto = @tipodocto and Correlativo = @correlativo and Secuencia = @secuencia"
        dr = Vsql.ExecuteSql(MsgErr)
        If IsNothing(dr) Then Return False
        dr.Close()
        Clave = Linea.TipodoctoOrigen & "/" & Linea.CorrelativoOrigen
        If Not Previos.Contains(Clave) Then
            Previos.Add(New Object() {Documento.Empresa, Linea.TipodoctoOrigen, Linea.CorrelativoOrigen, Row, IsDelete}, Clave)
        End If
        Return True
    End Function

    ''' <summary>
    ''' The documents of type TipodoctoMarc that still have pending lines (of the product types in
    ''' the comma list TipoProductosPrevios, when given) for the account of the document, with the
    ''' numbers in range and, with tresmeses, from the three months before the document date, into
    ''' VecDoc. False when there is none.
    ''' </summary>
    Public Function PreviosGet(ByRef VecDoc As Object, ByVal TipoDocto As String, ByVal Correlativo As Long, ByVal TipodoctoMarc As String, ByVal TipoProductosPrevios As String, ByVal NumeroIni As String, ByVal NumeroFin As String, ByVal tresmeses As Boolean) As Boolean
        Dim Vsql As New welreLix.VSQL
        Dim ds As DataSet
        Dim tSql As String
        Dim i As Integer
        Vsql.Open(Documento.ConexionGL, Trans)
        Vsql.ClearParameter()
        tSql = "SELECT h.TipoDocto, h.Numero, h.Correlativo, h.Fecha, h.IdCtaCte, h.Moneda, h.Total FROM " & FuncGeneral.Documento(Documento.EsSap) & " h " &
               "WHERE h.Empresa = @empresa and h.TipoDocto = @tipodocto and h.Vigencia = 'S' and h.Aprobacion = 'S' " &
               "and exists (SELECT 1 FROM " & FuncGeneral.DocumentoD(Documento.EsSap) & " d INNER JOIN Producto p ON p.Empresa = d.Empresa and p.Producto = d.Producto " &
               "WHERE d.Empresa = h.Empresa and d.TipoDocto = h.TipoDocto and d.Correlativo = h.Correlativo and d.Secuencia >= 0 and d.Cantidad > d.CantidadAsignada $TIPOPROD$)"
        Vsql.AddParameter("@empresa", Documento.Empresa)
        Vsql.AddParameter("@tipodocto", TipodoctoMarc)
        If TipoProductosPrevios <> "" Then
            Dim tipos As New List(Of String)
            For Each tp As String In Split(TipoProductosPrevios, ",")
                i += 1
                tipos.Add("@tp" & i)
                Vsql.AddParameter("@tp" & i, Trim(Replace(tp, "'", "")))
            Next
            tSql = Replace(tSql, "$TIPOPROD$", "and p.TipoProducto in (" & String.Join(", ", tipos) & ")")
        Else
            tSql = Replace(tSql, "$TIPOPROD$", "")
        End If
        If Documento.IdCtacte <> "" Then
            tSql &= " and h.IdCtaCte = @ctacte"
            Vsql.AddParameter("@ctacte", Documento.IdCtacte)
        End If
        If NumeroIni <> "" Then
            tSql &= " and h.Numero >= @numeroini"
            Vsql.AddParameter("@numeroini", NumeroIni)
        End If
        If NumeroFin <> "" Then
            tSql &= " and h.Numero <= @numerofin"
            Vsql.AddParameter("@numerofin", NumeroFin)
        End If
        If tresmeses Then
            tSql &= " and h.Fecha >= @desde"
            Vsql.AddParameter("@desde", DateAdd(DateInterval.Month, -3, Documento.Fecha))
        End If
        Vsql.tSql = tSql & " ORDER BY h.Fecha, h.Numero"
        ds = Vsql.GetDataSet
        If IsNothing(ds) Then Return False
        VecDoc = ds.Tables(0)
        Return ds.Tables(0).Rows.Count > 0
    End Function

    ''' <summary>
    ''' Brings the editable formulas of an origin document (the rows of LoadFormulasPrevio) into the
    ''' document's formulas of the same Nombre: a document that had no lines takes the amounts,
    ''' percentages and texts; one that already had lines adds the amounts, unless it already held
    ''' lines of this origin (Detalleswf), whose formulas it then already counts.
    ''' </summary>
    Public Sub CargarColeccionFormulasPrevios(ByVal ds As DataSet, ByVal Detalleswf As Boolean, ByVal NumProductos As Long)
        Dim dr As DataRow
        For Each dr In ds.Tables(0).Rows
            For Each Formula In Documento.Formulas
                If Formula.Nombre = FuncGeneral.Sql2Vb(dr("Nombre"), 8) Then
                    If NumProductos = 0 Then
                        If Formula.EditableP Then
                            Formula.Monto = FuncGeneral.Sql2Vb(dr("Monto"), 5)
                            Formula.MontoIngreso = FuncGeneral.Sql2Vb(dr("MontoIngreso"), 5)
                        End If
                        If Formula.PorcentajeEditableP Then Formula.Porcentaje = FuncGeneral.Sql2Vb(dr("Porcentaje"), 5)
                        Formula.Texto = FuncGeneral.Sql2Vb(dr("Texto"), 8)
                    ElseIf Not Detalleswf And Formula.EditableP Then
                        Formula.Monto = Formula.Monto + FuncGeneral.Sql2Vb(dr("Monto"), 5)
                        Formula.MontoIngreso = Formula.MontoIngreso + FuncGeneral.Sql2Vb(dr("MontoIngreso"), 5)
                    End If
                    Exit For
                End If
            Next
        Next
    End Sub

End Class
