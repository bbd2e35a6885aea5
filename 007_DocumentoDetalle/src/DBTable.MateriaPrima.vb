' Builds SQL fragments for document-detail queries. Each method fills four ByRef strings: extra
' select columns, joins, where conditions and group-by columns. The caller appends them to a base
' query over the aliases d, dd and pr. The select and group-by fragments begin with a comma and
' the where fragments begin with " and", so each must follow text the caller already has. The
' $EMPRESA$ and $Estado$ placeholders stay in the output for the caller to replace. Neither
' function assigns a return value, so both return Nothing and all results come back through the
' ByRef arguments.
Partial Public Class DBTable

    ''' <summary>
    ''' Fills the fragments for material lines, adding requirement, stock and lot columns. CosteoB
    ''' is a String used as a condition, so VB converts it to Boolean. It must hold "True", "False"
    ''' or a number, or the If raises InvalidCastException. CosteoB decides whether stock limits
    ''' come from a per-warehouse row or from the product.
    ''' </summary>
    Public Function ArmaSelectDoctoMateriaPrima(ByRef PsqlSelect As String, ByRef PsqlFrom As String, ByRef PsqlWhere As String, ByRef PsqlGroupBy As String, ByVal CosteoB As String) As Object
        ' TipoLinea is 'Producto' when Dd.Linea is 1 and 'Insumo' for any other value, including
        ' NULL. $STOCKMINIMO$ and $STOCKMAXIMO$ are resolved in both branches of the If below, so
        ' they never reach the caller.
        PsqlSelect = _
            "," & _
            "'' proveedor, " & _
            "'' kitvirtual,0 descuento,'' listaprecio,0 valorLP,'' ubicacion,0 Neto,0 DRGlobal,0 costo,0 FMonto  " & _
            ", Case Dd.Linea When 1 then 'Producto' Else 'Insumo' end TipoLinea, D.Vigencia AS VigDocto, $STOCKMINIMO$ AS ProdStockMin, $STOCKMAXIMO$ AS ProdStockMax, \ " & _
            "Dd.FactorInventario,"

        ' For Linea 1 this yields 0. For other lines it is the negated quantity when that quantity
        ' is zero or negative, and 0 when it is positive. Example: Cantidad -5 gives 5, and
        ' Cantidad 3 gives 0.
        PsqlSelect = PsqlSelect & _
            " Case Dd.Linea When 1 Then 0 Else Case When (Dd.Cantidad ) > 0 Then 0 Else  -(Dd.Cantidad ) End End  As 'CntRequeridaOP' "

        ' Same rule as CntRequeridaOP, but applied to the quantity still unassigned. Example:
        ' Cantidad -10 and CantidadAsignada -4 give -6, so the column shows 6. A positive
        ' difference gives 0.
        PsqlSelect = PsqlSelect & _
            ", Case Dd.Linea When 1 Then 0 Else Case When (Dd.Cantidad - Dd.CantidadAsignada) > 0 Then 0 Else  -(Dd.Cantidad - Dd.CantidadAsignada) End End  As 'CntRequerida' "
        ' Stock comes from the per-user ##StockP table joined below. Products of type 'INSUMO'
        ' always show 0. A product with no row in that table also shows 0, because the left join
        ' yields NULL and Coalesce turns it into 0.
        PsqlSelect = PsqlSelect & _
            ", case pr.tipoproducto when 'INSUMO' then 0 else Coalesce(StockP.Stock, 0) end As 'StockP' "
        ' Same rule as StockP, reading the ##Stock table instead.
        PsqlSelect = PsqlSelect & _
            ", case pr.tipoproducto when 'INSUMO' then 0 else Coalesce(Stock.Stock, 0) end As 'Stock'"
        ' lotecompra uses loteproduccion unless that is 0, and then falls back to pr.lotecompra.
        ' Example: loteproduccion 0 with lotecompra 50 gives 50, while loteproduccion 12 gives 12.
        ' The origin fields are wrapped in max() and so need no group-by entry. Every plain
        ' d/dd/pr column added here must also be added to PsqlGroupBy, or the grouped query fails.
        ' numeroorigen looks up the origin document by its max() type and correlative and keeps
        ' the literal $EMPRESA$ for the caller to fill.
        PsqlSelect = PsqlSelect & _
                    " , case pr.loteproduccion when 0 then pr.lotecompra else pr.loteproduccion end as  'lotecompra' " & _
                    " \ " & _
                    ",0 CntdPendiente, 0 FactorInvProy, '' CtacteNombre ,'' Emitido, 0 'T.LargoDocumento', 0 'T.LargoSerie', 0 'T.SerieDocto' " & _
                    " ,'' local,'' comprador,0 Total,'' anoFecha,'' mesFecha,'' diaFecha,'' vendedor, '' 'Doc.FechaVcto','' anoFEntrega,'' mesFEntrega,'' diaFEntrega," & _
                    "'' CentroCosto,'' VigDoctoD,0 Precio, 0 SubTotal ,'' producto,'' glosa,'' idctacte,0 cantidad,0 precio_costo," & _
                    "0 costo_margen,0 Margen,0 porc_Margen,'' razonsocial " & _
                    " ,'' TipoProducto,'' Familia,'' SubFamilia,'' Tipo,'' SubTipo,'' Procedencia,'' Bodega,'' Bodega2,'' 'Documento.analisis'," & _
            "coalesce(d.AnalisisE1,'') 'Documento.AnalisisE1' " & _
            " ,coalesce(d.AnalisisE2,'') 'Documento.AnalisisE2' ," & _
            "coalesce(d.AnalisisE3,'') 'Documento.AnalisisE3' ," & _
            "coalesce(d.AnalisisE4,'') 'Documento.AnalisisE4' ," & _
            "coalesce(dd.Analisis1,'') 'Prod.Analisis1' ," & _
            "coalesce(dd.Analisis2,'') 'Prod.Analisis2' ," & _
            "coalesce(dd.Analisis3,'') 'Prod.Analisis3' ," & _
            "coalesce(dd.Analisis4,'') 'Prod.Analisis4' " & _
            " ,coalesce(dd.Analisis5,'') 'Prod.Analisis5' ," & _
            "coalesce(dd.Analisis6,'') 'Prod.Analisis6' ," & _
            "coalesce(dd.Analisis7,'') 'Prod.Analisis7' ," & _
            "coalesce(dd.Analisis8,'') 'Prod.Analisis8' ," & _
            "coalesce(dd.Analisis9,'') 'Prod.Analisis9' ," & _
            "coalesce(dd.Analisis10,'') 'Prod.Analisis10' ,0 precio,0 descuentoGlobal," & _
            "'' 'Prod.UnidadAlt' " & _
            " ,'' 'Prod.FactorAlt','' 'Prod.Unidad' " & _
            " ,'' folioclase,'' fecha,0 nromensaje,'' vigencia,'' razonsocial,'' codlegal,'' numero,'' tipodocto,'' clase,0 total,'' local,'' periodolibro " & _
            " , coalesce(dd.Analisis11,'') 'Prod.Analisis11', coalesce(dd.Analisis12,'') 'Prod.Analisis12', coalesce(dd.Analisis13,'') 'Prod.Analisis13', coalesce(dd.Analisis14,'') 'Prod.Analisis14', coalesce(dd.Analisis15,'') 'Prod.Analisis15', coalesce(dd.Analisis16,'') 'Prod.Analisis16', coalesce(dd.Analisis17,'') 'Prod.Analisis17', coalesce(dd.Analisis18,'') 'Prod.Analisis18', coalesce(dd.Analisis19,'') 'Prod.Analisis19', coalesce(dd.Analisis20,'') 'Prod.Analisis20', " & _
                "coalesce(d.AnalisisE5,'') 'Documento.AnalisisE5', coalesce(d.AnalisisE6,'') 'Documento.AnalisisE6', coalesce(d.AnalisisE7,'') 'Documento.AnalisisE7', coalesce(d.AnalisisE8,'') 'Documento.AnalisisE8', coalesce(d.AnalisisE9,'') 'Documento.AnalisisE9', coalesce(d.AnalisisE10,'') 'Documento.AnalisisE10', " & _
                "coalesce(d.AnalisisE11,'') 'Documento.AnalisisE11', coalesce(d.AnalisisE12,'') 'Documento.AnalisisE12', coalesce(d.AnalisisE13,'') 'Documento.AnalisisE13', coalesce(d.AnalisisE14,'') 'Documento.AnalisisE14', coalesce(d.AnalisisE15,'') 'Documento.AnalisisE15', coalesce(d.AnalisisE16,'') 'Documento.AnalisisE16', coalesce(d.AnalisisE17,'') 'Documento.AnalisisE17', coalesce(d.AnalisisE18,'') 'Documento.AnalisisE18', coalesce(d.AnalisisE19,'') 'Documento.AnalisisE19', coalesce(d.AnalisisE20,'') 'Documento.AnalisisE20', " & _
                "coalesce(d.AnalisisE21,'') 'Documento.AnalisisE21', coalesce(d.AnalisisE22,'') 'Documento.AnalisisE22', coalesce(d.AnalisisE23,'') 'Documento.AnalisisE23', coalesce(d.AnalisisE24,'') 'Documento.AnalisisE24', coalesce(d.AnalisisE25,'') 'Documento.AnalisisE25', coalesce(d.AnalisisE26,'') 'Documento.AnalisisE26', coalesce(d.AnalisisE27,'') 'Documento.AnalisisE27', coalesce(d.AnalisisE28,'') 'Documento.AnalisisE28', coalesce(d.AnalisisE29,'') 'Documento.AnalisisE29', coalesce(d.AnalisisE30,'') 'Documento.AnalisisE30', " & _
                "coalesce(dd.Analisis21,'') 'Prod.Analisis21', coalesce(dd.Analisis22,'') 'Prod.Analisis22', coalesce(dd.Analisis23,'') 'Prod.Analisis23', coalesce(dd.Analisis24,'') 'Prod.Analisis24', coalesce(dd.Analisis25,'') 'Prod.Analisis25', coalesce(dd.Analisis26,'') 'Prod.Analisis26', coalesce(dd.Analisis27,'') 'Prod.Analisis27', coalesce(dd.Analisis28,'') 'Prod.Analisis28', coalesce(dd.Analisis29,'') 'Prod.Analisis29', coalesce(dd.Analisis30,'') 'Prod.Analisis30' , " & _
                "max(coalesce(dd.tipodoctoorigen,'')) tipodoctoorigen, max(coalesce(dd.correlativoorigen,0)) correlativoorigen, max(coalesce(dd.secuenciaorigen,0)) secuenciaorigen , " & _
                "(select numero from documento where empresa ='$EMPRESA$' and tipodocto =max(coalesce(dd.tipodoctoorigen,'')) and correlativo =max(coalesce(dd.correlativoorigen,0)) ) as numeroorigen, coalesce (dd.AUX_VALOR1,'') 'AUX_VALOR1', coalesce (dd.AUX_VALOR2,'') 'AUX_VALOR2', coalesce (dd.AUX_VALOR3,'') 'AUX_VALOR3', coalesce (dd.AUX_VALOR4,'') 'AUX_VALOR4', coalesce (dd.AUX_VALOR5,'') 'AUX_VALOR5', coalesce (dd.AUX_VALOR6,'') 'AUX_VALOR6', coalesce (dd.AUX_VALOR7,'') 'AUX_VALOR7', coalesce (dd.AUX_VALOR8,'') 'AUX_VALOR8', coalesce (dd.AUX_VALOR9,'') 'AUX_VALOR9', coalesce (dd.AUX_VALOR10,'') 'AUX_VALOR10', coalesce (dd.AUX_VALOR11,'') 'AUX_VALOR11', coalesce (dd.AUX_VALOR12,'') 'AUX_VALOR12', coalesce (dd.AUX_VALOR13,'') 'AUX_VALOR13', coalesce (dd.AUX_VALOR14,'') 'AUX_VALOR14', coalesce (dd.AUX_VALOR15,'') 'AUX_VALOR15', coalesce (dd.AUX_VALOR16,'') 'AUX_VALOR16', coalesce (dd.AUX_VALOR17,'') 'AUX_VALOR17', coalesce (dd.AUX_VALOR18,'') 'AUX_VALOR18', coalesce (dd.AUX_VALOR19,'') 'AUX_VALOR19', coalesce (dd.AUX_VALOR20,'') 'AUX_VALOR20' "

        ' Both stock tables are global temporary tables whose names end with MyAudit.Usuario, so
        ' different users read different tables. They must already exist when the query runs.
        ' Matching is by Empresa and Producto, so more than one row per product in a table would
        ' repeat the detail line.
        PsqlFrom = _
        " left join ##StockP" & MyAudit.Usuario & " StockP on " & _
        "  Dd.Empresa = StockP.Empresa And " & _
        "Dd.Producto = StockP.Producto " & _
        " left join ##Stock" & MyAudit.Usuario & " Stock on " & _
        "  Dd.Empresa = Stock.Empresa And " & _
        "Dd.Producto = Stock.Producto "

        ' $COSTO$ is replaced in the If below with the stock-limit columns that the resolved
        ' select expressions reference. This keeps select and group by consistent in both
        ' branches.
        PsqlGroupBy = ", d.vigencia $COSTO$,Dd.FactorInventario, StockP.Stock, Stock.Stock," & _
        "Dd.CantidadAsignada , pr.lotecompra, pr.loteproduccion, " & _
        " dd.analisis1, dd.analisis2, dd.analisis3, dd.analisis4, dd.analisis5, dd.analisis6, dd.analisis7, dd.analisis8, dd.analisis9, dd.analisis10," & _
        " dd.analisis11, dd.analisis12, dd.analisis13, dd.analisis14, dd.analisis15, dd.analisis16, dd.analisis17, dd.analisis18, dd.analisis19, dd.analisis20,pr.tipoproducto" & _
        ", d.AnalisisE1, d.AnalisisE2, d.AnalisisE3, d.AnalisisE4, d.AnalisisE5, d.AnalisisE6, d.AnalisisE7, d.AnalisisE8, d.AnalisisE9, d.AnalisisE10, d.AnalisisE11, d.AnalisisE12, d.AnalisisE13, d.AnalisisE14, d.AnalisisE15, d.AnalisisE16, d.AnalisisE17, d.AnalisisE18, d.AnalisisE19, d.AnalisisE20" & _
        ", d.AnalisisE21, d.AnalisisE22, d.AnalisisE23, d.AnalisisE24, d.AnalisisE25, d.AnalisisE26, d.AnalisisE27, d.AnalisisE28, d.AnalisisE29, d.AnalisisE30, dd.Analisis21, dd.Analisis22, dd.Analisis23, dd.Analisis24, dd.Analisis25, dd.Analisis26, dd.Analisis27, dd.Analisis28, dd.Analisis29, dd.Analisis30, dd.AUX_VALOR1, dd.AUX_VALOR2, dd.AUX_VALOR3, dd.AUX_VALOR4, dd.AUX_VALOR5, dd.AUX_VALOR6, dd.AUX_VALOR7, dd.AUX_VALOR8, dd.AUX_VALOR9, dd.AUX_VALOR10, dd.AUX_VALOR11, dd.AUX_VALOR12, dd.AUX_VALOR13, dd.AUX_VALOR14, dd.AUX_VALOR15, dd.AUX_VALOR16, dd.AUX_VALOR17, dd.AUX_VALOR18, dd.AUX_VALOR19, dd.AUX_VALOR20 "

        'si el usuario tienen costeo por bodega
        If CosteoB Then
            ' The PRODBODEGAS row is matched on the line's own bodega, which makes the limits
            ' warehouse-specific. The left join keeps lines that have no such row.
            PsqlFrom = PsqlFrom & _
        "  LEFT JOIN PRODBODEGAS PB ON PR.EMPRESA = PB.EMPRESA" & _
            " AND PR.PRODUCTO = PB.PRODUCTO AND pb.bodega = dd.bodega  " & _
            "\"

            ' A per-warehouse minimum that is NULL or 0 falls back to the product minimum.
            ' Example: pb.stockminimo NULL with Pr.STOCKMINIMO 5 gives 5, and pb.stockminimo 8
            ' gives 8.
            PsqlSelect = Replace(PsqlSelect, "$STOCKMINIMO$", " (case when coalesce(pb.stockminimo,0) =0 then Pr.STOCKMiniMO else pb.stockMinimo end) ")

            ' Same fallback for the maximum.
            PsqlSelect = Replace(PsqlSelect, "$STOCKMAXIMO$", " (case when coalesce(pb.stockmaximo,0) =0 then Pr.STOCKMaxiMO else pb.stockMaximo end) ")

            ' All four columns are grouped because the case expressions above read both pb and pr.
            PsqlGroupBy = Replace(PsqlGroupBy, "$COSTO$", ",pb.stockminimo, pb.stockmaximo, pr.stockminimo, pr.stockmaximo ")


        Else
            ' Without per-warehouse costing, only the product limits are used, and a NULL limit
            ' shows as 0. PRODBODEGAS is not joined in this branch.
            PsqlSelect = Replace(PsqlSelect, "$STOCKMINIMO$", " coalesce(Pr.STOCKMINIMO,0) ")
            PsqlSelect = Replace(PsqlSelect, "$STOCKMAXIMO$", " coalesce(Pr.STOCKMAXIMO,0) ")
            ' Only the product columns are grouped, which matches the select expressions of this
            ' branch.
            PsqlGroupBy = Replace(PsqlGroupBy, "$COSTO$", ",pr.stockminimo, pr.stockmaximo")
        End If
        ' Lines whose quantity is fully assigned are excluded.
        PsqlWhere = " and dd.cantidad<> Dd.CantidadAsignada "
        ' $Estado$ is left in the text for the caller to replace.
        PsqlWhere = PsqlWhere & " $Estado$ "
    End Function

    ''' <summary>
    ''' Fills the fragments for pending lines, taking the customer name from ctacte. It reads the
    ''' BoCerrado member of DBTable to choose between closed and open documents. Requirement, stock
    ''' and lot columns are filled with constants under the same names the other method uses.
    ''' </summary>
    Public Function ArmaSelectProdPendientes(ByRef PsqlSelect As String, ByRef PsqlFrom As String, ByRef PsqlWhere As String, ByRef PsqlGroupBy As String) As Object
        ' TipoLinea, the stock limits and FactorInventario are returned as empty strings here, not
        ' computed.
        PsqlSelect = _
            "," & _
            "'' proveedor, " & _
            "'' kitvirtual, 0 descuento,0 listaprecio,0 valorLP,'' ubicacion,0 Neto,0 DRGlobal,0 costo,0 FMonto,'' TipoLinea,D.Vigencia AS VigDocto,'' ProdStockMin,'' ProdStockMax,'' FactorInventario,"
        ' The requirement and stock columns are likewise constants, so no stock tables or
        ' PRODBODEGAS join are needed.
        PsqlSelect = PsqlSelect & _
            "'' CntRequerida,0 StockP,0 Stock,'' lotecompra "
        ' CntdPendiente is the unassigned quantity, for example Cantidad 10 minus CantidadAsignada
        ' 4 gives 6. CtacteNombre joins the account id and razon social with ':'. Under SQL
        ' Server's default null concatenation setting, the name is NULL when no ctacte row
        ' matches.
        PsqlSelect = PsqlSelect & " ,Dd.Cantidad - Dd.CantidadAsignada AS CntdPendiente, Dd.FechaEntrega,Dd.FactorInvProyectado AS FactorInvProy , D.IdCtaCte + ':' + P.RazonSocial AS CtacteNombre,'' Emitido," & _
                    "'' 'T.LargoDocumento','' 'T.LargoSerie','' 'T.SerieDocto' ,'' local,'' comprador,'' Total,'' anoFecha,'' mesFecha,'' diaFecha,'' vendedor,'' 'Doc.FechaVcto','' anoFEntrega,'' mesFEntrega,'' diaFEntrega,'' CentroCosto,'' VigDoctoD,0 Precio,0 SubTotal" & _
                    ",'' producto,'' glosa,'' idctacte,0 cantidad,0 precio_costo,0 costo_margen,0 Margen,'' porc_Margen,'' razonsocial " & _
                    ",'' TipoProducto,'' Familia,'' SubFamilia,'' Tipo,'' SubTipo,'' Procedencia,'' Bodega,'' Bodega2,'' 'Documento.analisis'," & _
            "coalesce(d.AnalisisE1,'') 'Documento.AnalisisE1' " & _
            " ,coalesce(d.AnalisisE2,'') 'Documento.AnalisisE2' ," & _
            "coalesce(d.AnalisisE3,'') 'Documento.AnalisisE3' ," & _
            "coalesce(d.AnalisisE4,'') 'Documento.AnalisisE4' ," & _
            "coalesce(dd.Analisis1,'') 'Prod.Analisis1' ," & _
            "coalesce(dd.Analisis2,'') 'Prod.Analisis2' ," & _
            "coalesce(dd.Analisis3,'') 'Prod.Analisis3' ," & _
            "coalesce(dd.Analisis4,'') 'Prod.Analisis4' " & _
            " ,coalesce(dd.Analisis5,'') 'Prod.Analisis5' ," & _
            "coalesce(dd.Analisis6,'') 'Prod.Analisis6' ," & _
            "coalesce(dd.Analisis7,'') 'Prod.Analisis7' ," & _
            "coalesce(dd.Analisis8,'') 'Prod.Analisis8' ," & _
            "coalesce(dd.Analisis9,'') 'Prod.Analisis9' ," & _
            "coalesce(dd.Analisis10,'') 'Prod.Analisis10' ,0 precio,0 descuentoGlobal," & _
            "'' 'Prod.UnidadAlt' ," & _
            "'' 'Prod.FactorAlt','' 'Prod.Unidad' ," & _
            "'' folioclase,'' fecha,0 nromensaje,'' vigencia,'' razonsocial,'' codlegal,0 numero,'' tipodocto,'' clase,0 total,'' local,'' periodolibro " & _
            " , coalesce(dd.Analisis11,'') 'Prod.Analisis11', coalesce(dd.Analisis12,'') 'Prod.Analisis12', coalesce(dd.Analisis13,'') 'Prod.Analisis13', coalesce(dd.Analisis14,'') 'Prod.Analisis14', coalesce(dd.Analisis15,'') 'Prod.Analisis15', coalesce(dd.Analisis16,'') 'Prod.Analisis16', coalesce(dd.Analisis17,'') 'Prod.Analisis17', coalesce(dd.Analisis18,'') 'Prod.Analisis18', coalesce(dd.Analisis19,'') 'Prod.Analisis19', coalesce(dd.Analisis20,'') 'Prod.Analisis20', " & _
                "coalesce(d.AnalisisE5,'') 'Documento.AnalisisE5', coalesce(d.AnalisisE6,'') 'Documento.AnalisisE6', coalesce(d.AnalisisE7,'') 'Documento.AnalisisE7', coalesce(d.AnalisisE8,'') 'Documento.AnalisisE8', coalesce(d.AnalisisE9,'') 'Documento.AnalisisE9', coalesce(d.AnalisisE10,'') 'Documento.AnalisisE10', " & _
                "coalesce(d.AnalisisE11,'') 'Documento.AnalisisE11', coalesce(d.AnalisisE12,'') 'Documento.AnalisisE12', coalesce(d.AnalisisE13,'') 'Documento.AnalisisE13', coalesce(d.AnalisisE14,'') 'Documento.AnalisisE14', coalesce(d.AnalisisE15,'') 'Documento.AnalisisE15', coalesce(d.AnalisisE16,'') 'Documento.AnalisisE16', coalesce(d.AnalisisE17,'') 'Documento.AnalisisE17', coalesce(d.AnalisisE18,'') 'Documento.AnalisisE18', coalesce(d.AnalisisE19,'') 'Documento.AnalisisE19', coalesce(d.AnalisisE20,'') 'Documento.AnalisisE20', " & _
                "coalesce(d.AnalisisE21,'') 'Documento.AnalisisE21', coalesce(d.AnalisisE22,'') 'Documento.AnalisisE22', coalesce(d.AnalisisE23,'') 'Documento.AnalisisE23', coalesce(d.AnalisisE24,'') 'Documento.AnalisisE24', coalesce(d.AnalisisE25,'') 'Documento.AnalisisE25', coalesce(d.AnalisisE26,'') 'Documento.AnalisisE26', coalesce(d.AnalisisE27,'') 'Documento.AnalisisE27', coalesce(d.AnalisisE28,'') 'Documento.AnalisisE28', coalesce(d.AnalisisE29,'') 'Documento.AnalisisE29', coalesce(d.AnalisisE30,'') 'Documento.AnalisisE30', " & _
                "coalesce(dd.Analisis21,'') 'Prod.Analisis21', coalesce(dd.Analisis22,'') 'Prod.Analisis22', coalesce(dd.Analisis23,'') 'Prod.Analisis23', coalesce(dd.Analisis24,'') 'Prod.Analisis24', coalesce(dd.Analisis25,'') 'Prod.Analisis25', coalesce(dd.Analisis26,'') 'Prod.Analisis26', coalesce(dd.Analisis27,'') 'Prod.Analisis27', coalesce(dd.Analisis28,'') 'Prod.Analisis28', coalesce(dd.Analisis29,'') 'Prod.Analisis29', coalesce(dd.Analisis30,'') 'Prod.Analisis30' , " & _
                "max(coalesce(dd.tipodoctoorigen,'')) tipodoctoorigen, max(coalesce(dd.correlativoorigen,0)) correlativoorigen, max(coalesce(dd.secuenciaorigen,0)) secuenciaorigen , " & _
                "(select numero from documento where empresa ='$EMPRESA$' and tipodocto =max(coalesce(dd.tipodoctoorigen,'')) and correlativo =max(coalesce(dd.correlativoorigen,0)) ) as numeroorigen, coalesce (dd.AUX_VALOR1,'') 'AUX_VALOR1', coalesce (dd.AUX_VALOR2,'') 'AUX_VALOR2', coalesce (dd.AUX_VALOR3,'') 'AUX_VALOR3', coalesce (dd.AUX_VALOR4,'') 'AUX_VALOR4', coalesce (dd.AUX_VALOR5,'') 'AUX_VALOR5', coalesce (dd.AUX_VALOR6,'') 'AUX_VALOR6', coalesce (dd.AUX_VALOR7,'') 'AUX_VALOR7', coalesce (dd.AUX_VALOR8,'') 'AUX_VALOR8', coalesce (dd.AUX_VALOR9,'') 'AUX_VALOR9', coalesce (dd.AUX_VALOR10,'') 'AUX_VALOR10', coalesce (dd.AUX_VALOR11,'') 'AUX_VALOR11', coalesce (dd.AUX_VALOR12,'') 'AUX_VALOR12', coalesce (dd.AUX_VALOR13,'') 'AUX_VALOR13', coalesce (dd.AUX_VALOR14,'') 'AUX_VALOR14', coalesce (dd.AUX_VALOR15,'') 'AUX_VALOR15', coalesce (dd.AUX_VALOR16,'') 'AUX_VALOR16', coalesce (dd.AUX_VALOR17,'') 'AUX_VALOR17', coalesce (dd.AUX_VALOR18,'') 'AUX_VALOR18', coalesce (dd.AUX_VALOR19,'') 'AUX_VALOR19', coalesce (dd.AUX_VALOR20,'') 'AUX_VALOR20'  "

        ' The account is matched on company, account type and id. The left join keeps documents
        ' that have no ctacte row.
        PsqlFrom = " left join ctacte p on " & _
                    " D.Empresa = P.Empresa And " & _
                    "D.TipoCtaCte = P.TipoCtaCte And D.IdCtaCte = P.CtaCte "

        ' Only lines with a nonzero projected inventory factor are kept.
        PsqlWhere = " and  Dd.FactorInvProyectado <> 0 "
        ' When BoCerrado is True, documents with Vigencia 'N' are selected. Otherwise documents
        ' with Vigencia 'S' are selected. Either way a line must still have a nonzero unassigned
        ' quantity.
        If BoCerrado = True Then
            PsqlWhere = PsqlWhere & " and (Dd.Cantidad - Dd.CantidadAsignada) <> 0 and D.Vigencia = 'N'   "
        Else
            PsqlWhere = PsqlWhere & " and (Dd.Cantidad - Dd.CantidadAsignada) <> 0 and D.Vigencia = 'S'   "
        End If
        ' As in the other method, $Estado$ is left for the caller.
        PsqlWhere = PsqlWhere & " $Estado$ "
        ' Every non-aggregated column of this select that reads d, dd or p is listed here,
        ' including d.vigencia and p.razonsocial. Adding a column to PsqlSelect requires adding it
        ' here too.
        PsqlGroupBy = " , Dd.FechaEntrega,Dd.FactorInvProyectado,Dd.CantidadAsignada, d.vigencia ,p.razonsocial , dd.analisis1, " & _
        "dd.analisis2, dd.analisis3, dd.analisis4, dd.analisis5, dd.analisis6, dd.analisis7, dd.analisis8, dd.analisis9, dd.analisis10," & _
        " dd.analisis11, dd.analisis12, dd.analisis13, dd.analisis14, dd.analisis15, dd.analisis16, dd.analisis17, dd.analisis18, dd.analisis19, dd.analisis20," & _
        " d.AnalisisE1, d.AnalisisE2, d.AnalisisE3, d.AnalisisE4, d.AnalisisE5, d.AnalisisE6, d.AnalisisE7," & _
        " d.AnalisisE8, d.AnalisisE9, d.AnalisisE10, d.AnalisisE11, d.AnalisisE12, d.AnalisisE13, d.AnalisisE14, d.AnalisisE15," & _
        " d.AnalisisE16, d.AnalisisE17, d.AnalisisE18, d.AnalisisE19, d.AnalisisE20, d.AnalisisE21, d.AnalisisE22, d.AnalisisE23," & _
        " d.AnalisisE24, d.AnalisisE25, d.AnalisisE26, d.AnalisisE27, d.AnalisisE28, d.AnalisisE29, d.AnalisisE30, dd.Analisis21," & _
        " dd.Analisis22, dd.Analisis23, dd.Analisis24, dd.Analisis25, dd.Analisis26, dd.Analisis27, dd.Analisis28, dd.Analisis29, dd.Analisis30" & _
        ", dd.AUX_VALOR1, dd.AUX_VALOR2, dd.AUX_VALOR3, dd.AUX_VALOR4, dd.AUX_VALOR5, dd.AUX_VALOR6, dd.AUX_VALOR7, dd.AUX_VALOR8, dd.AUX_VALOR9, dd.AUX_VALOR10" & _
        ", dd.AUX_VALOR11, dd.AUX_VALOR12, dd.AUX_VALOR13, dd.AUX_VALOR14, dd.AUX_VALOR15, dd.AUX_VALOR16, dd.AUX_VALOR17, dd.AUX_VALOR18, dd.AUX_VALOR19, dd.AUX_VALOR20 "

    End Function

End Class
