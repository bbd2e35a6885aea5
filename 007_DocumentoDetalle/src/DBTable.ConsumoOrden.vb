' Builds the SQL text for a production-order consumption report and connects Crystal Reports
' subreports to a database. ArmaSelectConsumoOrdenP produces one SELECT. The caller's settings
' (TipoDocto, the number ranges and the Eti* switches with their Ini/Fin bounds) decide which
' optional filters are appended. Placeholders such as $EMPRESA$, $FECHAINI$ and $PeriodoFin$ stay
' in the returned text as literal tokens. Stock data is read from per-user temporary tables whose
' names come from NombreTablaTemporal. Logon passes one ConnectionInfo to ApplyLogon for each
' subreport and stops at the first table that fails.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Math
Imports System.Array
Imports System.Text.RegularExpressions

Partial Public Class DBTable


#Region "ConsumoOrden"
    ''' <summary>
    ''' Concatenates the query without executing it or substituting any $...$ token, so whatever
    ''' runs it must replace those tokens first. Every non-aggregated select column also appears in
    ''' the GROUP BY at the end, and a new plain column needs the same addition there.
    ''' </summary>
    Public Function ArmaSelectConsumoOrdenP() As String
        Dim strsql As String
        ' The company column is the $EMPRESA$ token as a string literal, not a table column, so it
        ' shows whatever value replaces the token.
        strsql = " SELECT dd.centrocosto AS atributo,'$EMPRESA$' AS 'Empresa', d.periodolibro AS periododocto, t.clase AS clasedocto,"
        ' For 'NCR (c)' and 'NCR (v)' classes the amount is multiplied by t.factormonto, and also
        ' by -1 when the system is 'compras'. For example, drglobal 100 with factormonto 1 under
        ' 'compras' gives -100. Other classes keep the raw value.
        strsql = strsql + "t.sistema, dd.tipodocto, d.numero, dd.linea,d.fecha AS 'Doc.Fecha', dd.producto + ':' + pr.glosa AS productot,pr.unidad AS produnidad, dd.fechaentrega, dd.bodega,d.LOCAL, d.comprador,( dd.drglobal * CASE  WHEN ( t.clase = 'NCR (c)' OR t.clase = 'NCR (v)' ) THEN t.factormonto * ( CASE WHEN t.sistema = 'compras' THEN -1 ELSE 1  END ) ELSE 1 END ) AS 'DRGlobal', dd.total,"
        ' Year, month and day are split into separate columns here and below for the document
        ' date, delivery date and due date.
        strsql = strsql + "{ fn YEAR(D.Fecha) } AS anofecha,"
        strsql = strsql + "{ fn MONTH(D.Fecha) }            AS mesfecha,"
        strsql = strsql + "Day(d.fecha) AS diafecha, d.listaprecio, d.vendedor, d.fechavcto AS 'Doc.FechaVcto',"

        strsql = strsql + "{ fn YEAR(Dd.FechaEntrega) } AS anofentrega,"
        strsql = strsql + "{ fn MONTH(Dd.FechaEntrega) } AS mesfentrega, "
        strsql = strsql + "Day(dd.fechaentrega) AS diafentrega, d.idctacte + ':' + p.razonsocial AS ctactenombre,dd.precio, dd.subtotal, Coalesce(d.analisise1, '') 'Documento.AnalisisE1', Coalesce(d.analisise2, '') 'Documento.AnalisisE2', Coalesce(d.analisise3, '') 'Documento.AnalisisE3',"
        strsql = strsql + "Coalesce(d.analisise4, '') 'Documento.AnalisisE4', "
        strsql = strsql + "Coalesce(dd.analisis1, '') 'Prod.Analisis1',"
        strsql = strsql + "Coalesce(dd.analisis2, '') 'Prod.Analisis2', Coalesce(dd.analisis3, '') 'Prod.Analisis3', "
        strsql = strsql + "Coalesce(dd.analisis4, '') 'Prod.Analisis4',"
        strsql = strsql + "Coalesce(dd.analisis5, '') 'Prod.Analisis5', Coalesce(dd.analisis6, '') 'Prod.Analisis6', Coalesce(dd.analisis7, '') 'Prod.Analisis7', Coalesce(dd.analisis8, '') 'Prod.Analisis8', Coalesce(dd.analisis9, '') 'Prod.Analisis9', Coalesce(dd.analisis10, '')'Prod.Analisis10',0 descuentoglobal,"
        strsql = strsql + "'' 'Prod.UnidadAlt','' 'Prod.FactorAlt','' 'Prod.Unidad', '' folioclase, '' fecha, 0 nromensaje, '' vigencia,"
        strsql = strsql + " '' razonsocial, '' codlegal, '' clase,'' periodolibro, "
        strsql = strsql + "Coalesce(dd.analisis11, '') 'Prod.Analisis11', Coalesce(dd.analisis12, '') 'Prod.Analisis12',Coalesce(dd.analisis13, '')'Prod.Analisis13', Coalesce(dd.analisis14, '') 'Prod.Analisis14', Coalesce(dd.analisis15, '') 'Prod.Analisis15',"
        strsql = strsql + "Coalesce(dd.analisis16, '')'Prod.Analisis16', Coalesce(dd.analisis17, '') 'Prod.Analisis17', Coalesce(dd.analisis18, '') 'Prod.Analisis18', Coalesce(dd.analisis19, '')'Prod.Analisis19', Coalesce(dd.analisis20, '') 'Prod.Analisis20', "
        strsql = strsql + "Coalesce(d.analisise5, '') 'Documento.AnalisisE5', Coalesce(d.analisise6, '') 'Documento.AnalisisE6',Coalesce(d.analisise7, '') 'Documento.AnalisisE7', Coalesce(d.analisise8, '') 'Documento.AnalisisE8',Coalesce(d.analisise9, '') 'Documento.AnalisisE9',Coalesce(d.analisise10, '')'Documento.AnalisisE10',Coalesce(d.analisise11, '') 'Documento.AnalisisE11', Coalesce(d.analisise12, '')'Documento.AnalisisE12',"
        strsql = strsql + "Coalesce(d.analisise13, '')'Documento.AnalisisE13',Coalesce(d.analisise14, '')'Documento.AnalisisE14',"
        strsql = strsql + "Coalesce(d.analisise15, '')'Documento.AnalisisE15',Coalesce(d.analisise16, '')'Documento.AnalisisE16',Coalesce(d.analisise17, '')'Documento.AnalisisE17',Coalesce(d.analisise18, '')'Documento.AnalisisE18',Coalesce(d.analisise19, '')'Documento.AnalisisE19',Coalesce(d.analisise20, '')'Documento.AnalisisE20',Coalesce(d.analisise21, '')'Documento.AnalisisE21',Coalesce(d.analisise22, '')'Documento.AnalisisE22',Coalesce(d.analisise23, '')'Documento.AnalisisE23',Coalesce(d.analisise24, '')'Documento.AnalisisE24',Coalesce(d.analisise25, '')'Documento.AnalisisE25',Coalesce(d.analisise26, '')'Documento.AnalisisE26',Coalesce(d.analisise27, '')'Documento.AnalisisE27',Coalesce(d.analisise28, '')'Documento.AnalisisE28',Coalesce(d.analisise29, '')'Documento.AnalisisE29',Coalesce(d.analisise30, '')'Documento.AnalisisE30',Coalesce(dd.analisis21, '')'Prod.Analisis21',"
        strsql = strsql + "Coalesce(dd.analisis22, '')'Prod.Analisis22',Coalesce(dd.analisis23, '')'Prod.Analisis23', Coalesce(dd.analisis24, '')'Prod.Analisis24',Coalesce(dd.analisis25, '')'Prod.Analisis25',Coalesce(dd.analisis26, '')'Prod.Analisis26', "
        strsql = strsql + "Coalesce(dd.analisis27, '')'Prod.Analisis27',Coalesce(dd.analisis28, '')'Prod.Analisis28',"
        strsql = strsql + "Coalesce(dd.analisis29, '')      'Prod.Analisis29',Coalesce(dd.analisis30, '')'Prod.Analisis30',t.prodfechaentrega AS tdfechaentrega,t.esprevio AS tdesprevio,"
        strsql = strsql + "CASE dd.linea WHEN 1 THEN 'Producto' ELSE 'Insumos' END tipolinea, dd.proceso,p.tipoctacte AS ctactetipo,pr.familia AS familia,pr.subfamilia AS subfamilia,pr.tipo AS prodtipo,"
        strsql = strsql + " pr.subtipo AS prodsubtipo,pr.vigente AS prodvigente,pr.procedencia AS prodprocedencia, pr.unidadalt AS produnidadalt, pr.factoralt AS prodfactoralt,pr.precioventa AS prodpreciovta, pr.stockminimo AS prodstockmin,pr.stockmaximo AS prodstockmax, pr.costoestandar AS prodcostostd,"
        strsql = strsql + "( CASE t.clase WHEN 'NCR (v)' "
        ' An 'Orden de Producción (p)' line reports dd.cantidad unscaled. Other classes multiply
        ' by t.factormonto, except that a 'NCR (v)' line with no inventory factor, a nonzero
        ' amount factor and no tipodocumentorel link in either direction gets 0.
        strsql = strsql + "THEN ( CASE WHEN dd.factorinventario = 0 AND d.factormonto <> 0 AND (SELECT Count(*) FROM   tipodocumentorel WHERE  empresa = d.empresa AND tipodoctodestino = dd.tipodocto AND tipodoctoorigen <> '*') = 0 AND (SELECT Count(*) FROM tipodocumentorel WHERE  empresa = d.empresa AND tipodoctoorigen = dd.tipodocto AND tipodoctodestino <> '*') = 0 THEN 0 ELSE dd.cantidad * t.factormonto END ) WHEN 'Orden de Producción (p)' THEN dd.cantidad ELSE dd.cantidad * t.factormonto END ) AS 'Cantidad o CntStandard',dd.cantidadasignada AS 'CntAsignada o CntReal',dd.cantidad - dd.cantidadasignada AS cntdpendiente, dd.fechavcto,{ fn YEAR(Dd.FechaVcto) } "
        strsql = strsql + "AS anofvcto,{ fn MONTH(Dd.FechaVcto) }AS mesfvcto, Day(dd.fechavcto) AS diafvcto,dd.cantidad * dd.factorinventario AS cntd_signo,dd.factorinvproyectado AS factorinvproy,dd.serie AS serie, d.factormontoproyectado AS fmontoproy,dd.impuesto AS impto,( dd.neto * CASE WHEN ( t.clase = 'NCR (c)' OR t.clase = 'NCR(v)' ) THEN t.factormonto * ( CASE WHEN t.sistema = 'compras' THEN -1 ELSE 1 END ) ELSE 1 END ) AS 'Neto',  "
        strsql = strsql + " CASE WHEN t.clase = 'NCR (v)' "
        strsql = strsql + "THEN ( CASE WHEN dd.factorinventario = 0 AND d.factormonto <> 0 AND (SELECT Count(*) FROM tipodocumentorel WHERE  empresa = d.empresa AND tipodoctodestino = dd.tipodocto AND tipodoctoorigen <> '*') = 0 AND (SELECT Count(*) FROM tipodocumentorel WHERE  empresa = d.empresa AND tipodoctoorigen = dd.tipodocto AND tipodoctodestino <> '*') = 0 THEN 0 ELSE dd.costo * t.factormonto END ) "
        ' Outside the 'NCR (v)' case, a factormonto of 0 is treated as 1 so the cost is not
        ' zeroed. Costo 50 gives 50 when the factor is 0 and 100 when it is 2.
        strsql = strsql + "ELSE dd.costo * (CASE WHEN t.factormonto= 0 THEN 1 ELSE t.factormonto END)  END  AS 'costo'"
        strsql = strsql + " ,dd.unidadingreso AS unidading,dd.cantidadingreso AS cntding, dd.precioingreso AS precioing,dd.subtotalingreso AS subtotaling, dd.impuestoingreso AS imptoing,dd.netoingreso AS netoing, dd.drglobalingreso AS drglobaling,dd.totalingreso AS totaling, p.vigencia AS ctactevigencia,"
        strsql = strsql + " CASE pr.tipoproducto WHEN 'INSUMO' THEN CASE WHEN Isnull(ci.costo, 0) > 0 AND dd.cantidad <> 0  THEN ( dd.cantidad * dd.cantidadasignada / dd.cantidad ) * ci.costo ELSE dd.cantidad * dd.precio END ELSE dd.cantidad * dd.precio END AS 'CostoStandard', dd.cantidadasignada * dd.costo AS 'CostoReal',dd.cantidad * ddl1.cantidadasignada / ddl1.cantidad AS 'CntTeorica', CASE pr.tipoproducto WHEN 'INSUMO' THEN CASE WHEN Isnull(ci.costo, 0) > 0 THEN ddl1.cantidadasignada * ci.costo ELSE ddl1.cantidadasignada * dd.precio END ELSE ddl1.cantidadasignada * dd.precio END AS 'CostoTeorico', CASE dd.linea WHEN 1 THEN 0 ELSE CASE WHEN ( dd.cantidad - dd.cantidadasignada ) > 0 THEN 0 ELSE -( dd.cantidad - dd.cantidadasignada ) END END AS 'CntRequerida',"
        ' Rows from dd1 are classified by year*100+month against $PeriodoFin$. Month 3 of year Y
        ' becomes Y*100+3; anything below the token counts as earlier (Ant) and the rest as the
        ' period (Per). Quantities are signed by factorinventario.
        strsql = strsql + "Sum(CASE WHEN { fn YEAR(Dd1.Fecha) } * 100 + { fn MONTH(Dd1.Fecha) } < '$PeriodoFin$' THEN dd1.cantidad * dd1.factorinventario ELSE 0 END) AS 'CntRealAnt', Sum(CASE WHEN { fn YEAR(Dd1.Fecha) } * 100 + { fn MONTH(Dd1.Fecha) } >= '$PeriodoFin$'THEN dd1.cantidad * dd1.factorinventario ELSE 0 END) AS 'CntRealPer', "
        ' Waste is summed only from the two MERMA PRODUCCION document types, using the unsigned
        ' quantity, with the same before/within period split.
        strsql = strsql + "Sum(CASE WHEN ( { fn YEAR(Dd1.Fecha) } * 100 + { fn MONTH(Dd1.Fecha) } < '$PeriodoFin$' ) AND dd1.tipodocto IN ( 'MERMA PRODUCCION', 'MERMA PRODUCCION TRAS' ) THEN dd1.cantidad ELSE 0 END) AS 'CntMermaAnt', "
        strsql = strsql + "Sum(CASE WHEN ( { fn YEAR(Dd1.Fecha) } * 100 + { fn MONTH(Dd1.Fecha) } >= '$PeriodoFin$' ) AND dd1.tipodocto IN ( 'MERMA PRODUCCION', 'MERMA PRODUCCION TRAS' ) THEN dd1.cantidad ELSE 0 END) AS 'CntMermaPer', "
        ' Products missing from the stock tables show 0. The plazo buckets count days from now to
        ' the delivery date when there is a projected factor, and to the document date when there
        ' is only an inventory factor. Forty-five days ahead falls in '60 Dias', a negative value
        ' gives 'Atrasado', and a line with neither factor gets NULL.
        strsql = strsql + "Coalesce(stock.stock, 0) AS 'Stock',Coalesce(stockp.stock, 0) AS 'StockP', plazo = CASE WHEN dd.factorinvproyectado <> 0 THEN CASE WHEN Convert(INT, dd.fechaentrega-Getdate()) < 0 THEN 'Atrasado'"
        strsql = strsql + "WHEN Convert(INT, dd.fechaentrega-Getdate()) <= 30 THEN '30 Dias' WHEN Convert(INT, dd.fechaentrega-Getdate()) <= 60 THEN '60 Dias' "
        strsql = strsql + " WHEN Convert(INT, dd.fechaentrega-Getdate()) > 60 THEN '60+ Dias'"
        strsql = strsql + "END ELSE CASE WHEN dd.factorinventario <> 0 THEN CASE WHEN Convert(INT, d.fecha-Getdate()) < 0 THEN 'Atrasado' "
        strsql = strsql + "WHEN Convert(INT, d.fecha-Getdate()) <= 30 THEN '30 Dias' WHEN Convert(INT, d.fecha-Getdate()) <= 60 THEN '60 Dias'"
        strsql = strsql + "WHEN Convert(INT, d.fecha-Getdate()) > 60 THEN '60+ Dias' END END END,"
        strsql = strsql + "d.emitido AS emitido, t.largonumero AS 'T.LargoDocumento', t.largoserie AS 'T.LargoSerie', t.seriedocto AS 'T.SerieDocto',"
        ' The customer-product quantity converts dd.cantidad by the relation's factor. It is 0
        ' when no relation row matched, because the division then yields NULL.
        strsql = strsql + "ccp.productoctacte AS 'Relctacteprod.productoctacte',Coalesce(( dd.cantidad / ccp.factor ), 0) AS 'RelCtaCteProd.cantidad', ccp.unidad AS 'Relctacteprod.unidad', dd.cup AS 'documentod.cup', d.zona AS 'Doc.Zona', p.zona AS 'Ctacte.Zona', p.condpago AS 'Ctacte.CondPago', Coalesce(dp.codigopago, '')AS 'Doc.CondPago',Isnull(dd.unimeddynamic, 0) AS 'Dd.UniMedDynamic', d.bodega2 AS 'documento.Bodega2', d.analisis AS 'Documento.analisis', pr.kitvirtual, dd.porcentajedr, "
        strsql = strsql + "dd.aux_valor1, dd.aux_valor2, dd.aux_valor3, dd.aux_valor4,"        'DOCUMENTOD
        strsql = strsql + "dd.aux_valor5,dd.aux_valor6,dd.aux_valor7,dd.aux_valor8,dd.aux_valor9,dd.aux_valor10, dd.aux_valor11, dd.aux_valor12, dd.aux_valor13, dd.aux_valor14, dd.aux_valor15, dd.aux_valor16, dd.aux_valor17, dd.aux_valor18, dd.aux_valor19, dd.aux_valor20, dd.cup "
        ' tipodocumento and producto are cross-listed here and tied to the document by conditions
        ' in the WHERE clause, while the other tables use explicit joins.
        strsql = strsql + "FROM  tipodocumento t,producto pr, documento d  LEFT JOIN DocumentoP dp ON  d.empresa = dp.empresa AND d.tipodocto = dp.tipodocto AND d.correlativo = dp.correlativo AND dp.linea = 1  LEFT JOIN ctacte p ON d.empresa = p.empresa AND d.tipoctacte = p.tipoctacte AND d.idctacte = p.ctacte  INNER JOIN documentod dd ON d.empresa = dd.empresa AND d.tipodocto = dd.tipodocto AND d.correlativo = dd.correlativo "
        strsql = strsql + " LEFT JOIN relctacteprod ccp ON dd.Producto = ccp.PRODUCTO AND dd.Empresa = ccp.Empresa AND d.IdCtaCte = ccp.CtaCte "
        strsql = strsql + " LEFT JOIN DocumentoD ddl1 ON ( dd.empresa = ddl1.empresa AND dd.tipodocto = ddl1.tipodocto AND dd.correlativo = ddl1.correlativo AND ddl1.linea = 1 AND ddl1.cantidad <> 0 )  "
        ' dd1 gathers the later lines that name this line as their origin. One line can match
        ' several of them, and the GROUP BY folds those matches back into one row while the SUMs
        ' add them up.
        strsql = strsql + " LEFT JOIN documentod dd1 ON dd.Empresa = dd1.Empresa AND dd.tipodocto = dd1.tipodoctoorigen AND dd.correlativo = dd1.correlativoorigen AND dd.secuencia = dd1.secuenciaorigen "
        ' The stock tables are looked up under names carrying the current user's suffix, so each
        ' user reads their own copies.
        strsql = strsql + " LEFT JOIN " + NombreTablaTemporal("##Stock") + " stock"
        strsql = strsql + " ON dd.Empresa = stock.Empresa AND dd.Producto = stock.producto "
        strsql = strsql + " LEFT JOIN " + NombreTablaTemporal("##StockP") + "  stockp ON dd.Empresa = stockp.empresa AND dd.Producto = stockp.Producto "
        ' CI holds per-period insumo costs from gen_tabcod, under the tipo whose name is stored as
        ' 'COSTOINSUMOS' in 'CONFIG.TABDOC' for the same company. valor2 is the cost, descripcion
        ' the product and valor1 the book period. Without that setting nothing matches, and costs
        ' fall back to the line price.
        strsql = strsql + " LEFT JOIN (SELECT empresa, tipo, codigo, descripcion, valor1, valor2 'Costo'	FROM   gen_tabcod g	WHERE  tipo = (SELECT texto FROM   gen_tabcod WHERE  codigo = 'COSTOINSUMOS' AND tipo = 'CONFIG.TABDOC' AND empresa = g.empresa))CI ON d.Empresa = ci.EMPRESA "
        strsql = strsql + " AND dd.Producto = ci.DESCRIPCION  AND d.PeriodoLibro = ci.VALOR1   "
        ' The date range and company filters always apply; the conditions appended below only
        ' narrow them further.
        strsql = strsql + " WHERE  d.fecha >= '$FECHAINI$' AND d.fecha <= '$FECHAFIN$' AND t.empresa = '$EMPRESA$'"

        ' An empty TipoDocto means all document types.
        If TipoDocto <> "" Then
            strsql = strsql + "AND d.tipodocto = '$TipoDocto$' "
        End If
        ' One bound alone gives an open-ended range on the number, both give a closed one, and
        ' neither adds no condition.
        If NroDoctoIni <> "" And NroDoctoFin = "" Then
            strsql = strsql + "AND d.numero >= '$NroDoctoIni$'"
        ElseIf NroDoctoIni = "" And NroDoctoFin <> "" Then
            strsql = strsql + "AND d.numero <= '$NroDoctoFin$'"
        ElseIf NroDoctoIni <> "" And NroDoctoFin <> "" Then
            strsql = strsql + "AND d.numero >= '$NroDoctoIni$' AND d.numero <= '$NroDoctoFin$' "
        End If
        ' Each customer bound is added separately; with both set, tipoctacte = 'CLIENTE' simply
        ' appears twice.
        If EtiCliente = True And CliIni <> "" Then
            strsql = strsql + "  And d.tipoctacte = 'CLIENTE' and d.idctacte >= '$CliIni$' "
        End If
        If EtiCliente = True And CliFin <> "" Then
            strsql = strsql + "  And d.tipoctacte = 'CLIENTE' and d.idctacte <= '$CliFin$' "
        End If

        ' Lines with an empty or NULL cost center pass the range test. The seller, buyer, local
        ' and zone ranges below keep empty values in the same way.
        If EtiCentroCosto = True And CcostoIni <> "" Then
            strsql = strsql + " and  (coalesce(dd.Centrocosto,'') = '' or dd.Centrocosto >= '$CcostoIni$' ) "
        End If
        If EtiCentroCosto = True And CcostoFin <> "" Then
            strsql = strsql + " and  (coalesce(dd.Centrocosto,'') = '' or dd.Centrocosto <= '$CcostoFin$' ) "
        End If
        If EtiProveedor = True And ProvIni <> "" Then
            strsql = strsql + "  And d.tipoctacte = 'PROVEEDOR' and d.idctacte >= '$ProvIni$' "
        End If
        If EtiProveedor = True And ProvFin <> "" Then
            strsql = strsql + "  And d.tipoctacte = 'PROVEEDOR' and d.idctacte <= '$ProvFin$' "
        End If
        If EtiVendedor = True And VendIni <> "" Then
            strsql = strsql + "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor >= '$VendIni$' ) "
        End If
        If EtiVendedor = True And VendFin <> "" Then
            strsql = strsql + "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor <= '$VendFin$' ) "
        End If
        If EtiComprador = True And CompraIni <> "" Then
            strsql = strsql + "  And  (coalesce(d.Comprador,'') = '' or d.Comprador >= '$CompraIni$')"
        End If
        If EtiComprador = True And CompraFin <> "" Then
            strsql = strsql + "  And  (coalesce(d.Comprador,'') = '' or d.Comprador <= '$CompraFin$' )"
        End If
        If EtiLocal = True And LocalIni <> "" Then
            strsql = strsql + "  And  (coalesce(d.local,'') = '' or d.Local >= '$LocalIni$' ) "
        End If
        If EtiLocal = True And LocalFin <> "" Then
            strsql = strsql + "  And  (coalesce(d.local,'') = '' or d.Local <= '$LocalFin$' ) "
        End If
        If ETizona = True And ZonaIni <> "" Then
            strsql = strsql + "  And  (coalesce(d.Zona,'') = '' or d.Zona >= '$ZonaIni$') "
        End If
        If ETizona = True And ZonaFin <> "" Then
            strsql = strsql + "  And  (coalesce(d.Zona,'') = '' or d.Zona <= '$ZonaFin$' ) "
        End If

        ' Fixed conditions: only production orders, active documents (vigencia not 'A'), either
        ' the default customer-product relation or none, and the two excluded document types.
        strsql = strsql + " AND d.tipodocto NOT IN ( 'BOLETA VENTA 1', 'FACTURA DE COMPRA2' ) AND t.clase = 'Orden de Producción (p)' AND ( ccp.predeterminado LIKE 'SI%' OR ccp.predeterminado IS NULL ) AND t.clase NOT IN ( 'Apertura (i)', 'Cierre (i)' )  AND d.vigencia <> 'A' AND t.empresa = d.empresa AND t.tipodocto = d.tipodocto "
        strsql = strsql + " AND dd.empresa = pr.empresa AND dd.producto = pr.producto  "
        strsql = strsql + " AND t.empresa = d.empresa "
        strsql = strsql + " AND t.tipodocto = d.tipodocto "
        ' Grouping at line level means every selected column that is not a SUM must be listed
        ' here. Without that, SQL Server rejects the query.
        strsql = strsql + " GROUP  BY d.periodolibro, d.fecha, d.vendedor, d.comprador, d.listaprecio, d.comprador, t.clase, t.sistema, t.prodfechaentrega, t.esprevio, dd.tipodocto, d.numero, dd.linea, dd.proceso, d.LOCAL, d.vigencia, d.fechavcto, d.idctacte, p.razonsocial, p.tipoctacte, dd.producto, pr.glosa, pr.tipoproducto,pr.familia, pr.subfamilia, pr.tipo, pr.subtipo, pr.vigente, pr.procedencia, pr.unidad, pr.unidadalt, pr.factoralt, pr.precioventa, pr.stockminimo, pr.stockmaximo, pr.costoestandar, dd.cantidad, dd.cantidadasignada, dd.fechaentrega, dd.fechavcto, dd.centrocosto, dd.bodega, dd.factorinventario, dd.factorinvproyectado,dd.vigente, dd.serie, d.factormonto, d.factormontoproyectado, dd.precio, dd.subtotal, dd.impuesto, dd.neto, dd.drglobal, dd.costo, dd.total, dd.precioajustado, dd.unidadingreso, dd.cantidadingreso, dd.subtotalingreso, dd.netoingreso, dd.precioingreso, dd.impuestoingreso, dd.drglobalingreso, dd.totalingreso,p.vigencia, dd.correlativo, ddl1.cantidadasignada, ddl1.cantidad, stock.stock, stockp.stock, d.emitido, t.largonumero, t.largoserie, t.seriedocto, d.empresa, ccp.productoctacte, ccp.unidad, dd.cup, ccp.factor, t.factormonto, d.zona, p.zona, p.condpago, dp.codigopago, dd.unimeddynamic, d.bodega2, d.analisis,d.analisise1, d.analisise2, d.analisise3, d.analisise4, d.analisise5, d.analisise6, d.analisise7, d.analisise8, d.analisise9, d.analisise10, d.analisise11, d.analisise12, d.analisise13, d.analisise14, d.analisise15, d.analisise16, d.analisise17, d.analisise18, d.analisise19, d.analisise20, d.analisise21, d.analisise22, d.analisise23, d.analisise24, d.analisise25, d.analisise26, d.analisise27, d.analisise28, d.analisise29, d.analisise30, dd.analisis1, dd.analisis2, dd.analisis3, dd.analisis4, dd.analisis5, dd.analisis6, dd.analisis7, dd.analisis8, dd.analisis9, dd.analisis10, dd.empresa, pr.kitvirtual,dd.porcentajedr, dd.aux_valor1, dd.aux_valor2, dd.aux_valor3, dd.aux_valor4, dd.aux_valor5, dd.aux_valor6, dd.aux_valor7, dd.aux_valor8, dd.aux_valor9, dd.aux_valor10, dd.aux_valor11, dd.aux_valor12, dd.aux_valor13, dd.aux_valor14, dd.aux_valor15, dd.aux_valor16, dd.aux_valor17, dd.aux_valor18, dd.aux_valor19,dd.aux_valor20, dd.analisis11, dd.analisis12, dd.analisis13, dd.analisis14, dd.analisis15, dd.analisis16, dd.analisis17, dd.analisis18, dd.analisis19, dd.analisis20, dd.analisis21, dd.analisis22, dd.analisis23, dd.analisis24, dd.analisis25, dd.analisis26, dd.analisis27, dd.analisis28, dd.analisis29, dd.analisis30,ci.costo,dd.costo,dd.cantidad"
        ' The assembled SQL is returned through the function name.
        ArmaSelectConsumoOrdenP = strsql
    End Function

    ''' <summary>
    ''' Brackets the prefix plus MyAudit.Usuario as one identifier and doubles any ']' so it cannot
    ''' close the bracket early. For example, prefix "##Stock" with user "u]1" becomes
    ''' "[##Stocku]]1]".
    ''' </summary>
    Private Function NombreTablaTemporal(ByVal prefijo As String) As String
        Return "[" + (prefijo + MyAudit.Usuario).Replace("]", "]]") + "]"
    End Function
#End Region

    ''' <summary>
    ''' Gathers the server, database and credentials into a single ConnectionInfo shared by every
    ''' subreport. Returns False as soon as any subreport table fails, leaving later subreports
    ''' untouched.
    ''' </summary>
    Public Function Logon(ByVal cr As ReportDocument, ByVal server As String, ByVal db As String, ByVal id As String, ByVal pass As String) As Boolean
        Dim ci As New ConnectionInfo()
        ci.ServerName = server
        ci.DatabaseName = db
        ci.UserID = id
        ci.Password = pass

        ' Only report objects of kind SubreportObject are handled in this loop; each one is opened
        ' by name to reach its own table collection.
        For Each ro As ReportObject In cr.ReportDefinition.ReportObjects
            If ro.Kind = ReportObjectKind.SubreportObject Then
                Dim rObjSub As SubreportObject = DirectCast(ro, SubreportObject)
                If Not ApplyLogon(cr.OpenSubreport(rObjSub.SubreportName), ci) Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Applies the connection to each table in order and returns False at the first table that
    ''' fails the connectivity test or throws. The function has no declared return type, so its
    ''' result is a boxed Boolean.
    ''' </summary>
    Private Function ApplyLogon(ByVal cr As ReportDocument, ByVal ci As ConnectionInfo)
        For Each t As CrystalDecisions.CrystalReports.Engine.Table In cr.Database.Tables
            Dim li As TableLogOnInfo = t.LogOnInfo
            ' The table's current TableLogOnInfo is kept and only its ConnectionInfo replaced,
            ' then the changed object is applied back to the table.
            li.ConnectionInfo = ci
            t.ApplyLogOnInfo(li)
            Try
                ' On success the location keeps only the text after the last '.', so
                ' "db.dbo.Tabla" becomes "Tabla"; with no dot, LastIndexOf gives -1 and the whole
                ' name stays.
                If t.TestConnectivity() Then
                    t.Location = t.Location.Substring(t.Location.LastIndexOf(".") + 1)
                Else
                    ' After a failed test the logon info is applied once more and the method
                    ' reports failure without checking the remaining tables.
                    t.ApplyLogOnInfo(li)
                    Return False
                End If
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Return False
            End Try
        Next

        Return True
    End Function

End Class
