Partial Public Class DBTable

    Function ArmaSelect(ByVal PSelect As String, ByVal PFrom As String, ByVal PWhere As String, ByVal PGroup As String, Optional ByVal I As Boolean = False) As String

        Dim TipoDoctoFilter As Boolean
        Dim sql As String

        If EtiTipoDocto Then
            If NroDoctoIni = NroDoctoFin Then
                TipoDoctoFilter = IIf(Len(NroDoctoIni) = 0, False, True)
            Else
                TipoDoctoFilter = True
            End If
        End If

        sql = " Select "
        If AnalIni <> "" Then
            sql = sql & "$AnalIni$ as Atributo,"
        Else
            sql = sql & "'$AnalIni$ ' as Atributo,"
        End If

        ' ProductoT joins the product code and description with ':', so code A1 with description X
        ' gives 'A1:X'.
        sql = sql & " '$EMPRESA$' as 'Empresa', d.periodolibro AS PeriodoDocto,T.Clase AS ClaseDocto, T.Sistema, \ Dd.TipoDocto, D.Numero, Dd.Linea, D.Fecha As 'Doc.Fecha', Dd.Producto + ':' + Pr.GLOSA AS ProductoT,Pr.UNIDAD AS ProdUnidad  \"
        ' The second InStr result has no "> 0", so VB converts the integer to Boolean and any
        ' nonzero position counts as True. Both tests therefore mean "contains". Those reports get
        ' the raw quantity.
        If (InStr(reportName, "Tipo Documento") > 0 Or InStr(reportName, "Inventario")) Then
            sql = sql & " , dd.cantidad AS 'Cantidad o CntStandard' "
        Else
            ' Otherwise 'NCR (v)' lines give 0 when the line's inventory factor is 0, the document
            ' factormonto is nonzero, and no tipodocumentorel row links the type in either
            ' direction (rows using '*' are ignored). 'Orden de Producción (p)' keeps the raw
            ' quantity. Every other class is signed by t.factormonto.
            sql = sql & " , (case t.clase " & _
                                   " when 'NCR (v)' then " & _
                                    "(case when " & _
                                    "dd.factorinventario=0 and " & _
                                    "d.factormonto <> 0 and " & _
                                    "(select count(*)from tipodocumentorel where empresa=d.empresa and tipodoctodestino=dd.tipodocto  and  tipodoctoorigen<>'*')=0 and " & _
                                    " (select count(*) from tipodocumentorel where empresa = d.empresa and tipodoctoorigen = dd.tipodocto and tipodoctodestino<> '*')=0  " & _
                                    "then 0 " & _
                                    "else dd.cantidad*t.factormonto " & _
                                    "end) " & _
                                   "when 'Orden de Producción (p)' then dd.cantidad " & _
                                   "else dd.cantidad*t.factormonto " & _
                               "end) AS 'Cantidad o CntStandard' "
        End If
        ' $PSELECT$ follows Bodega directly, so its text must begin with a comma, as PsqlSelect
        ' from ArmaSelectTomaInventario does.
        sql = sql & " ,Dd.FechaEntrega, Dd.Bodega $PSELECT$  "
        'fin campos a mostrar en el reporte
        sql = sql & "\  FROM Documento D inner join  DocumentoD Dd on D.Empresa = Dd.empresa and  D.TipoDocto = Dd.tipodocto and D.correlativo = Dd.Correlativo \"
        If NroDoctoIni <> "" Then sql = sql & " and D.numero>='$NroDoctoIni$' "
        If NroDoctoFin <> "" Then sql = sql & " and D.numero<='$NroDoctoFin$' "

        If EtiCliente And CliIni <> "" Then
            sql = sql & "  And d.tipoctacte = 'CLIENTE' and d.idctacte >= '$CliIni$' "
        End If
        If EtiCliente And CliFin <> "" Then
            sql = sql & "  And d.tipoctacte = 'CLIENTE' and d.idctacte <= '$CliFin$' "
        End If
        If EtiCentroCosto And CcostoIni <> "" Then
            sql &= " and  (coalesce(dd.Centrocosto,'') = '' or dd.Centrocosto >= '$CcostoIni$' ) "
        End If
        If EtiCentroCosto And CcostoFin <> "" Then
            sql &= " and  (coalesce(dd.Centrocosto,'') = '' or dd.Centrocosto <= '$CcostoFin$' ) "
        End If
        If EtiProveedor And ProvIni <> "" Then
            sql = sql & "  And d.tipoctacte = 'PROVEEDOR' and d.idctacte >= '$ProvIni$' "
        End If
        If EtiProveedor And ProvFin <> "" Then
            sql = sql & "  And d.tipoctacte = 'PROVEEDOR' and d.idctacte <= '$ProvFin$' "
        End If
        If EtiVendedor And VendIni <> "" Then
            sql = sql & "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor >= '$VendIni$' ) "
        End If
        If EtiVendedor And VendFin <> "" Then
            sql = sql & "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor <= '$VendFin$' ) "
        End If
        If EtiComprador And CompraIni <> "" Then
            sql = sql & "  And  (coalesce(d.Comprador,'') = '' or d.Comprador >= '$CompraIni$')"
        End If
        If EtiComprador And CompraFin <> "" Then
            sql = sql & "  And  (coalesce(d.Comprador,'') = '' or d.Comprador <= '$CompraFin$' )"
        End If
        If EtiLocal And LocalIni <> "" Then
            sql = sql & "  And  (coalesce(d.local,'') = '' or d.Local >= '$LocalIni$' ) "
        End If
        If EtiLocal And LocalFin <> "" Then
            sql = sql & "  And  (coalesce(d.local,'') = '' or d.Local <= '$LocalFin$' ) "
        End If
        If ETizona And ZonaIni <> "" Then
            sql = sql & "  And  (coalesce(d.Zona,'') = '' or d.Zona >= '$ZonaIni$') "
        End If
        If ETizona And ZonaFin <> "" Then
            sql = sql & "  And  (coalesce(d.Zona,'') = '' or d.Zona <= '$ZonaFin$' ) "
        End If
        ' A null delivery date is compared as '', and the date '01-01-1900' is always excluded
        ' once either bound is set.
        If EtiFechaEntrega And FechaEntregaIni <> "" Then
            sql = sql & "  And  (coalesce(dd.fechaentrega,'') >= '$FechaEntregaIni$' and coalesce(dd.fechaentrega,'') <>'01-01-1900') "
        End If
        If EtiFechaEntrega And FechaEntregaFin <> "" Then
            sql = sql & "  And  (coalesce(dd.fechaentrega,'') <= '$FechaEntregaFin$' and coalesce(dd.fechaentrega,'') <>'01-01-1900') "
        End If

        sql = sql & " inner join TipoDocumento T  on T.Empresa = D.Empresa and T.TipoDocto = D.TipoDocto \"
        If EtiSistema And Producto <> "" And Producto <> "Todos" Then sql = sql & " and  T.Sistema='$Sistema$' "
        If ClaseDocto <> "" Then sql = sql & " and T.clase='$ClaseDocto$' "
        If TipoDocto <> "" Then sql = sql & " and T.tipodocto='$TipoDocto$' "
        sql = sql & " inner join PRODUCTO Pr On Dd.Empresa = Pr.EMPRESA And Dd.Producto = Pr.PRODUCTO \"
        If TipoProd <> "" Then sql = sql & " and Pr.tipoproducto='$TipoProd$' "
        If ProdIni <> "" Then sql = sql & " and Pr.producto>='$ProdIni$' "
        ' $PFROM$ comes after the product join, so caller joins may use D, Dd, T and Pr. The Stock
        ' and PRODBODEGAS joins built by ArmaSelectTomaInventario depend on this.
        sql = sql & " $FiltroA$ "
        sql = sql & " $PFROM$ "
        ' Documents with aprobacion 'P' or 'N' are dropped; a null aprobacion counts as '' and
        ' passes.
        sql = sql & "\ where  T.empresa = '$EMPRESA$'  and coalesce(d.aprobacion,'') not in( 'P','N') \"
        If EtiPeriodo Then
            sql = sql & " and d.periodolibro >= '$PeriodoIni$' And d.periodolibro <= '$PeriodoFin$' "
        Else
            sql = sql & " and d.Fecha >= '$FECHAINI$' And d.fecha <= '$FECHAFIN$' "
        End If
        If Not EtiTInv Then
            If EtiTipoDocto And TipoDocto <> "" Then
                sql = sql & " and T.tipodocto = '$TipoDocto$' "
                If TipoDoctoFilter Then
                    If NroDoctoIni <> "" Then sql = sql & " And d.Numero >= '$NroDoctoIni$' "
                    If NroDoctoFin <> "" Then sql = sql & " And d.Numero <= '$NroDoctoFin$' "
                End If
                If Len(TipoDoctoSeg) > 0 Then
                    ' TipoDoctoSeg is inserted as raw text, not as a token, so it must already be
                    ' a comma list of quoted values such as 'A','B'.
                    sql = sql & " And d.tipodocto not in (" & TipoDoctoSeg & ")"
                End If
            Else
                If Len(TipoDoctoSeg) > 0 Then
                    sql = sql & " And d.tipodocto not in (" & TipoDoctoSeg & ")"
                End If
                If (Not EtiClases Or ClaseDocto = "") And Producto <> "Todos" Then sql = sql & " and t.sistema = '$Producto$' "
            End If
        Else
            sql = sql & " AND d.tipodocto in ('TOMA INVENTARIO','AJUSTE T/INVENTARIO', 'MERMA T/INVENTARIO') "
            If Len(TipoDoctoSeg) > 0 Then
                sql = sql & " And d.tipodocto not in (" & TipoDoctoSeg & ")"
            End If
        End If
        sql = sql & " and t.clase not in ('Apertura (i)', 'Cierre (i)') \"
        If Not I Then
            sql = sql & " and d.vigencia <> 'A' "
        End If

        sql = sql & " $Estado$ "
        sql = sql & " $PWHERE$ "
        If ProdFin <> "" Then sql = sql & " and Pr.producto<='$ProdFin$' "
        If ProdFin <> "" Then sql = sql & " and Pr.producto<='$ProdFin$' "
        ' The grouping includes each line's number, quantity and delivery data, so rows stay one
        ' per document line. $AnalIni$ and $PGROUP$ are appended after it, so PGROUP text must
        ' start with a comma.
        sql = sql & "\  Group by d.periodolibro , T.Clase , T.Sistema, Dd.TipoDocto, D.Numero, \  Dd.Linea, D.Fecha, D.IdCtaCte, Dd.Producto, Pr.GLOSA, Pr.UNIDAD, dd.factorinventario, d.empresa, t.factormonto, \  dd.cantidad, d.factormonto, Dd.FechaEntrega, Dd.Bodega \"
        If Me.AnalIni <> "" Then sql = sql & ",$AnalIni$"
        sql = sql & "  $PGROUP$ "
        ArmaSelect = sql
    End Function
    Function ArmaSelectTomaInventario(ByRef PsqlSelect As String, ByRef PsqlFrom As String, ByRef PsqlWhere As String, ByRef PsqlGroupBy As String, ByVal CosteoB As Boolean)
        ' Most columns are zero or '' constants, including names such as precio_costo,
        ' costo_margen and Margen that ArmaSelectAnalisisMargen computes. Stock comes from the
        ' per-user stock table and defaults to 0 when no row joins.
        PsqlSelect = ",'' proveedor, '' kitvirtual, 0 descuento, 0 listaprecio, 0 valorLP " & _
                      " , dd.ubicacion, Coalesce(Stock.Stock, 0) As 'Stock' " & _
                      ",0 Neto,0 DRGlobal " & _
                      " , coalesce($COSTO$,0) as 'Costo'  ,0 FMonto,'' TipoLinea,'' VigDocto, '' ProdStockMin,'' ProdStockMax," & _
                      "''FactorInventario,0 CntRequerida,0 StockP,0 Stock,0 lotecompra  ,0 CntdPendiente,0 FactorInvProy, '' CtacteNombre  " & _
                      ",'' Emitido,0 'T.LargoDocumento',0 'T.LargoSerie','' 'T.SerieDocto' " & _
                      " ,'' local,'' comprador,0 Total,'' anoFecha,'' mesFecha,'' diaFecha,'' vendedor,'' 'Doc.FechaVcto'," & _
                      "'' anoFEntrega,'' mesFEntrega,'' diaFEntrega,'' CentroCosto,'' VigDoctoD,0 Precio,0 SubTotal " & _
                      " ,'' producto,'' glosa,'' idctacte,0 cantidad,0 precio_costo,0 costo_margen,0 Margen,'' porc_Margen," & _
                      "'' razonsocial  ,'' TipoProducto,'' Familia ,'' SubFamilia ,'' Tipo ,'' SubTipo ,'' Procedencia ,'' Bodega ,'' Bodega2 ," & _
                      "'' 'Documento.analisis' ,coalesce(d.AnalisisE1,'') 'Documento.AnalisisE1' " & _
                      " ,coalesce(d.AnalisisE2,'') 'Documento.AnalisisE2' ,coalesce(d.AnalisisE3,'') 'Documento.AnalisisE3' " & _
                      ",coalesce(d.AnalisisE4,'') 'Documento.AnalisisE4' ,coalesce(dd.Analisis1,'') 'Prod.Analisis1' " & _
                      ",coalesce(dd.Analisis2,'') 'Prod.Analisis2' ,coalesce(dd.Analisis3,'') 'Prod.Analisis3' " & _
                      ",coalesce(dd.Analisis4,'') 'Prod.Analisis4'  ,coalesce(dd.Analisis5,'') 'Prod.Analisis5' " & _
                      ",coalesce(dd.Analisis6,'') 'Prod.Analisis6' ,coalesce(dd.Analisis7,'') 'Prod.Analisis7' " & _
                      ",coalesce(dd.Analisis8,'') 'Prod.Analisis8' ,coalesce(dd.Analisis9,'') 'Prod.Analisis9' ," & _
                      "coalesce(dd.Analisis10,'') 'Prod.Analisis10' ,0 precio, 0 descuentoGlobal" & _
                      " ,'' 'Prod.UnidadAlt'  ,'' 'Prod.FactorAlt','' 'Prod.Unidad'  ,'' folioclase,'' fecha,'' nromensaje,'' vigencia," & _
                      "'' razonsocial,'' codlegal,0 numero,'' tipodocto,'' clase,0 total,'' local,'' periodolibro " & _
                      " , coalesce(dd.Analisis11,'') 'Prod.Analisis11', coalesce(dd.Analisis12,'') 'Prod.Analisis12', coalesce(dd.Analisis13,'') 'Prod.Analisis13', coalesce(dd.Analisis14,'') 'Prod.Analisis14', coalesce(dd.Analisis15,'') 'Prod.Analisis15', coalesce(dd.Analisis16,'') 'Prod.Analisis16', coalesce(dd.Analisis17,'') 'Prod.Analisis17', coalesce(dd.Analisis18,'') 'Prod.Analisis18', coalesce(dd.Analisis19,'') 'Prod.Analisis19', coalesce(dd.Analisis20,'') 'Prod.Analisis20', coalesce(d.AnalisisE5,'') 'Documento.AnalisisE5', coalesce(d.AnalisisE6,'') 'Documento.AnalisisE6', coalesce(d.AnalisisE7,'') 'Documento.AnalisisE7', coalesce(d.AnalisisE8,'') 'Documento.AnalisisE8', coalesce(d.AnalisisE9,'') 'Documento.AnalisisE9', coalesce(d.AnalisisE10,'') 'Documento.AnalisisE10', coalesce(d.AnalisisE11,'') 'Documento.AnalisisE11', coalesce(d.AnalisisE12,'') 'Documento.AnalisisE12', coalesce(d.AnalisisE13,'') 'Documento.AnalisisE13', coalesce(d.AnalisisE14,'') 'Documento.AnalisisE14', coalesce(d.AnalisisE15,'') 'Documento.AnalisisE15', coalesce(d.AnalisisE16,'') 'Documento.AnalisisE16', coalesce(d.AnalisisE17,'') 'Documento.AnalisisE17', coalesce(d.AnalisisE18,'') 'Documento.AnalisisE18', coalesce(d.AnalisisE19,'') 'Documento.AnalisisE19', coalesce(d.AnalisisE20,'') 'Documento.AnalisisE20', coalesce(d.AnalisisE21,'') 'Documento.AnalisisE21', coalesce(d.AnalisisE22,'') 'Documento.AnalisisE22', coalesce(d.AnalisisE23,'') 'Documento.AnalisisE23', coalesce(d.AnalisisE24,'') 'Documento.AnalisisE24', coalesce(d.AnalisisE25,'') 'Documento.AnalisisE25', coalesce(d.AnalisisE26,'') 'Documento.AnalisisE26', coalesce(d.AnalisisE27,'') 'Documento.AnalisisE27', coalesce(d.AnalisisE28,'') 'Documento.AnalisisE28', coalesce(d.AnalisisE29,'') 'Documento.AnalisisE29', coalesce(d.AnalisisE30,'') 'Documento.AnalisisE30', coalesce(dd.Analisis21,'') 'Prod.Analisis21', coalesce(dd.Analisis22,'') 'Prod.Analisis22', coalesce(dd.Analisis23,'') 'Prod.Analisis23', coalesce(dd.Analisis24,'') 'Prod.Analisis24', coalesce(dd.Analisis25,'') 'Prod.Analisis25', coalesce(dd.Analisis26,'') 'Prod.Analisis26', coalesce(dd.Analisis27,'') 'Prod.Analisis27', coalesce(dd.Analisis28,'') 'Prod.Analisis28', coalesce(dd.Analisis29,'') 'Prod.Analisis29', coalesce(dd.Analisis30,'') 'Prod.Analisis30'" & _
                     " , max(coalesce(dd.tipodoctoorigen,'')) tipodoctoorigen, max(coalesce(dd.correlativoorigen,0)) correlativoorigen, max(coalesce(dd.secuenciaorigen,0)) secuenciaorigen" & _
                     " , (select numero from documento where" & _
                                                                " empresa ='$EMPRESA$' and " & _
                                                      "tipodocto =max(coalesce(dd.tipodoctoorigen,'')) and " & _
                                                      "correlativo =max(coalesce(dd.correlativoorigen,0)) ) as numeroorigen" & _
                        ", coalesce (dd.AUX_VALOR1,'') 'AUX_VALOR1', coalesce (dd.AUX_VALOR2,'') 'AUX_VALOR2', coalesce (dd.AUX_VALOR3,'') 'AUX_VALOR3', coalesce (dd.AUX_VALOR4,'') 'AUX_VALOR4', coalesce (dd.AUX_VALOR5,'') 'AUX_VALOR5', coalesce (dd.AUX_VALOR6,'') 'AUX_VALOR6', coalesce (dd.AUX_VALOR7,'') 'AUX_VALOR7', coalesce (dd.AUX_VALOR8,'') 'AUX_VALOR8', coalesce (dd.AUX_VALOR9,'') 'AUX_VALOR9', coalesce (dd.AUX_VALOR10,'') 'AUX_VALOR10', coalesce (dd.AUX_VALOR11,'') 'AUX_VALOR11', coalesce (dd.AUX_VALOR12,'') 'AUX_VALOR12', coalesce (dd.AUX_VALOR13,'') 'AUX_VALOR13', coalesce (dd.AUX_VALOR14,'') 'AUX_VALOR14', coalesce (dd.AUX_VALOR15,'') 'AUX_VALOR15', coalesce (dd.AUX_VALOR16,'') 'AUX_VALOR16', coalesce (dd.AUX_VALOR17,'') 'AUX_VALOR17', coalesce (dd.AUX_VALOR18,'') 'AUX_VALOR18', coalesce (dd.AUX_VALOR19,'') 'AUX_VALOR19', coalesce (dd.AUX_VALOR20,'') 'AUX_VALOR20'  "
        ' Virtual kits are excluded. 'TOMA INVENTARIO' documents pass here whatever their
        ' vigencia, while adjustments and shrinkage must not be annulled. ArmaSelect still removes
        ' annulled count documents unless called with I True.
        PsqlWhere = " And isnull(pr.kitVirtual,'') <>  'S'  "
        PsqlWhere &= " and ( (d.tipodocto = 'TOMA INVENTARIO' ) or"
        PsqlWhere &= "(d.tipodocto in ('AJUSTE T/INVENTARIO', 'MERMA T/INVENTARIO') and d.vigencia <> 'A'))"
        PsqlWhere &= " $Estado$ "
        ' The ## prefix makes this a global temporary table named after the current user, and it
        ' must exist before the query runs. The LEFT JOIN keeps products with no stock row.
        PsqlFrom = " left join ##Stock" & Module1.MyAudit.Usuario & " Stock on Dd.Empresa = Stock.Empresa And Dd.Producto = Stock.Producto "
        ' Stock, location, cost and every analysis and AUX column are selected without
        ' aggregation, so each must be grouped here. The list starts with a comma because it is
        ' appended after the fixed grouping.
        PsqlGroupBy = " ,Stock.Stock, dd.ubicacion , $COSTO$, dd.Analisis1, dd.Analisis2, dd.Analisis3, dd.Analisis4, dd.Analisis5, dd.Analisis6, dd.Analisis7, dd.Analisis8, dd.Analisis9, dd.Analisis10, dd.Analisis11, dd.Analisis12, dd.Analisis13, dd.Analisis14, dd.Analisis15, dd.Analisis16, dd.Analisis17, dd.Analisis18, dd.Analisis19, dd.Analisis20, d.AnalisisE1, d.AnalisisE2, d.AnalisisE3, d.AnalisisE4, d.AnalisisE5, d.AnalisisE6, d.AnalisisE7, d.AnalisisE8, d.AnalisisE9, d.AnalisisE10, d.AnalisisE11, d.AnalisisE12, d.AnalisisE13, d.AnalisisE14, d.AnalisisE15, d.AnalisisE16, d.AnalisisE17, d.AnalisisE18, d.AnalisisE19, d.AnalisisE20, d.AnalisisE21, d.AnalisisE22, d.AnalisisE23, d.AnalisisE24, d.AnalisisE25, d.AnalisisE26, d.AnalisisE27, d.AnalisisE28, d.AnalisisE29, d.AnalisisE30, dd.Analisis21, dd.Analisis22, dd.Analisis23, dd.Analisis24, dd.Analisis25, dd.Analisis26, dd.Analisis27, dd.Analisis28, dd.Analisis29, dd.Analisis30, dd.AUX_VALOR1, dd.AUX_VALOR2, dd.AUX_VALOR3, dd.AUX_VALOR4, dd.AUX_VALOR5, dd.AUX_VALOR6, dd.AUX_VALOR7, dd.AUX_VALOR8, dd.AUX_VALOR9, dd.AUX_VALOR10, dd.AUX_VALOR11, dd.AUX_VALOR12, dd.AUX_VALOR13, dd.AUX_VALOR14, dd.AUX_VALOR15, dd.AUX_VALOR16, dd.AUX_VALOR17, dd.AUX_VALOR18, dd.AUX_VALOR19, dd.AUX_VALOR20 "
        ' CosteoB takes cost from the PRODBODEGAS row for the line's warehouse; otherwise the
        ' product's own cost is used. The same replacement is made in both the column and grouping
        ' text so they stay identical. A missing warehouse row gives null, which the COALESCE
        ' turns into 0.
        If CosteoB Then
            PsqlFrom = PsqlFrom & "  LEFT JOIN PRODBODEGAS PB ON PR.EMPRESA = PB.EMPRESA AND PR.PRODUCTO = PB.PRODUCTO AND pb.bodega = dd.bodega "
            PsqlSelect = Replace(PsqlSelect, "$COSTO$", "pb.costo")
            PsqlGroupBy = Replace(PsqlGroupBy, "$COSTO$", "pb.costo")
        Else
            PsqlSelect = Replace(PsqlSelect, "$COSTO$", "pr.costo")
            PsqlGroupBy = Replace(PsqlGroupBy, "$COSTO$", "pr.costo")
        End If
    End Function

End Class
