Imports System
Imports ADODB
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic


Partial Public Class DBTable
#Region "Globals Variables"

#End Region


#Region "Metodo que Arma Select Documento Valorizado "
    ''' <summary>
    ''' Builds the valued document query and writes the finished text back into PsqlSelect. Tokens
    ''' such as $AnalIni$, $EMPRESA$, $FECHAINI$, $FECHAFIN$, $Periodo$, $FiltroA$ and $Estado$ stay
    ''' in the text, so the SQL cannot run until every token is replaced. TipoProd and TipoDoctoSeg
    ''' are written straight into the text instead.
    ''' </summary>
    Public Function ArmaSelectDoctoValorizado2(ByRef PsqlSelect As String) As String

        Dim PsqlWhere As String
        PsqlSelect = "Select "
        ' AnalIni names the column the report groups by. For four known columns the value is
        ' wrapped in coalesce, so a NULL attribute falls into a labelled bucket instead of a NULL
        ' group. Any other non-empty value is used as written.
        If AnalIni <> "" Then
            If AnalIni = "p.ctacte" Then
                PsqlSelect = PsqlSelect & "coalesce($AnalIni$,'Sin Cliente') as Atributo,"
            Else
                If AnalIni = "Dd.CentroCosto" Then
                    PsqlSelect = PsqlSelect & "coalesce($AnalIni$,'Sin CentroCosto') as Atributo,"
                Else
                    If AnalIni = "D.vendedor" Then
                        PsqlSelect = PsqlSelect & "coalesce($AnalIni$,'Sin Vendedor') as Atributo,"
                    Else
                        If AnalIni = "D.local" Then
                            PsqlSelect = PsqlSelect & "coalesce($AnalIni$,'Sin Local') as Atributo,"
                        Else
                            PsqlSelect = PsqlSelect & "$AnalIni$ as Atributo,"
                        End If
                    End If
                End If
            End If
        Else
            ' With no attribute column the token sits inside quotes, so it becomes a constant
            ' string padded with spaces. Every row then gets the same attribute, which is why the
            ' GROUP BY leaves it out.
            PsqlSelect = PsqlSelect & "' $AnalIni$ ' as Atributo,"
        End If
        PsqlSelect = PsqlSelect & " '$EMPRESA$' as 'Empresa', d.periodolibro AS PeriodoDocto, T.Clase AS ClaseDocto, T.Sistema, T.ProdFechaEntrega AS TDFechaentrega, T.EsPrevio AS TDEsprevio, Dd.TipoDocto, D.Numero, '' Linea, "
        PsqlSelect = PsqlSelect & " '' TipoLinea, Dd.Proceso, d.Listaprecio, d.Vendedor, d.Comprador,D.Local, D.Vigencia AS VigDocto, D.FechaVcto As 'Doc.FechaVcto', D.Fecha As 'Doc.Fecha', { fn YEAR(D.Fecha) } AS anoFecha, { fn MONTH(D.Fecha) } AS mesFecha, day(D.Fecha) AS diaFecha,"
        ' The account name uses the same fallback label as the attribute. A document without an
        ' account, or one whose CtaCte row is missing from the LEFT JOIN, then shows that label.
        ' In the plain branch, concatenating with NULL yields NULL.
        If AnalIni = "p.ctacte" Then
            PsqlSelect = PsqlSelect + " coalesce(D.IdCtaCte + ':' + P.RazonSocial,'Sin Cliente') AS CtacteNombre, "
        Else
            If AnalIni = "Dd.CentroCosto" Then
                PsqlSelect = PsqlSelect + " coalesce(D.IdCtaCte + ':' + P.RazonSocial,'Sin CentroCosto') AS CtacteNombre, "
            Else
                If AnalIni = "D.vendedor" Then
                    PsqlSelect = PsqlSelect + " coalesce(D.IdCtaCte + ':' + P.RazonSocial,'Sin Vendedor') AS CtacteNombre, "
                Else
                    If AnalIni = "D.local" Then
                        PsqlSelect = PsqlSelect + " coalesce(D.IdCtaCte + ':' + P.RazonSocial,'Sin Local') AS CtacteNombre, "
                    Else
                        PsqlSelect = PsqlSelect & " D.IdCtaCte + ':' + P.RazonSocial AS CtacteNombre, "
                    End If
                End If
            End If
        End If
        PsqlSelect = PsqlSelect & " P.TipoCtaCte AS CtaCteTipo, Dd.Producto + ':' + Pr.GLOSA AS ProductoT, Pr.TIPOPRODUCTO AS TipoProducto, Pr.FAMILIA AS Familia, Pr.SUBFAMILIA AS SubFamilia, Pr.TIPO AS ProdTipo,"
        PsqlSelect = PsqlSelect & " Pr.SUBTIPO AS ProdSubTipo, Pr.VIGENTE AS ProdVigente, Pr.PROCEDENCIA AS ProdProcedencia, Pr.UNIDAD AS ProdUnidad, Pr.UNIDADALT AS ProdUnidadAlt, Pr.FACTORALT AS ProdFactorAlt, Pr.PRECIOVENTA AS ProdPrecioVta,"
        PsqlSelect = PsqlSelect & " Pr.STOCKMINIMO AS ProdStockMin, Pr.STOCKMAXIMO AS ProdStockMax, Pr.COSTOESTANDAR AS ProdCostoStd"
        ' Quantity depends on the type's class. A sales credit note that moves no inventory, has a
        ' non-zero document factor and whose type has no relation in either direction shows 0.
        ' Production orders show the raw sum. A return shows the raw sum only for a sales type
        ' whose associated type is fiscal and whose amount factor is 0; otherwise that CASE has no
        ' ELSE and gives NULL. Anything else is the sum times the factor: lines of 5 and 3 with
        ' factor -1 give -8.
        PsqlSelect = PsqlSelect & " , (case t.clase  when 'NCR (v)' then (case when dd.factorinventario=0 and d.factormonto <> 0 and (select count(*)from tipodocumentorel where empresa=d.empresa and tipodoctodestino=dd.tipodocto  and  tipodoctoorigen<>'*')=0 and  (select count(*) from tipodocumentorel where empresa = d.empresa and tipodoctoorigen = dd.tipodocto and tipodoctodestino<> '*')=0  then 0 else sum(dd.cantidad)*t.factormonto end) when 'Orden de Producción (p)' then sum(dd.cantidad) when 'Devolucion (v)' then (case when t.sistema = 'Ventas' and isnull(t2.DoctoFiscal,'N') =  'S' and t.factormonto = 0 then sum(dd.cantidad) end) else sum(dd.cantidad)*t.factormonto end) AS 'Cantidad o CntStandard' "
        PsqlSelect = PsqlSelect & " , Dd.CantidadAsignada AS 'CntAsignada o CntReal',"
        ' Dd.Cantidad is also a GROUP BY key, so a group holds lines of one quantity only. Two
        ' lines of 4 units that match on every key give a sum of 8. Each extra joined Dd1 row also
        ' adds 4.
        PsqlSelect = PsqlSelect & " sum(Dd.Cantidad) - Dd.CantidadAsignada AS CntdPendiente, Dd.FechaEntrega, { fn YEAR(Dd.FechaEntrega) } AS anoFEntrega, { fn MONTH(Dd.FechaEntrega) } AS mesFEntrega, day(Dd.FechaEntrega) AS diaFEntrega, Dd.FechaVcto,"
        PsqlSelect = PsqlSelect & " { fn YEAR(Dd.FechaVcto) } AS anoFVcto, { fn MONTH(Dd.FechaVcto) } AS mesFVcto, day(Dd.FechaVcto) AS diaFVcto, Dd.CentroCosto, Dd.Bodega, Dd.FactorInventario, sum(Dd.Cantidad) * Dd.FactorInventario AS Cntd_Signo,"
        PsqlSelect = PsqlSelect & " Dd.FactorInvProyectado AS FactorInvProy, Dd.Vigente AS VigDoctoD, Dd.Serie AS serie, D.FactorMonto AS FMonto, D.FactorMontoProyectado AS FMontoProy, Dd.Precio, sum(Dd.SubTotal) SubTotal, Dd.Impuesto AS Impto  "
        ' On credit notes the summed net takes the type's amount factor, and purchases get one
        ' more sign flip. For example, a factor of -1 gives -1 on a sales note and -1 * -1 = 1 on
        ' a purchase note.
        PsqlSelect = PsqlSelect & " , (sum(dd.neto) * case when (t.clase = 'NCR (c)' or t.clase = 'NCR (v)') then t.factormonto * (case when t.sistema = 'compras' then -1 else 1 end ) else 1 end) as 'Neto' "
        ' DRGlobal is not summed, because Dd.DRGlobal is a grouping key. The same sign rule as
        ' Neto applies.
        PsqlSelect = PsqlSelect & " , (dd.drglobal * case when (t.clase = 'NCR (c)' or t.clase = 'NCR (v)') then t.factormonto * (case when t.sistema = 'compras' then -1 else 1 end ) else 1 end) as 'DRGlobal', "
        ' Virtual kits use line cost times line quantity with no type factor. The other branches
        ' use the NCR (v) zero rule from the quantity column and the fiscal-return exception.
        ' Everything else multiplies by t.factormonto, so a type factor of 0 gives cost 0.
        PsqlSelect = PsqlSelect & "  case when pr.kitvirtual = 'S' then dd.costo*dd.cantidad  else  "
        PsqlSelect = PsqlSelect & " case when t.clase ='NCR (v)' then (case when dd.factorinventario=0 and d.factormonto <> 0 and (select count(*)from tipodocumentorel where empresa=d.empresa and tipodoctodestino=dd.tipodocto  and  tipodoctoorigen<>'*')=0 and (select count(*) from tipodocumentorel where empresa = d.empresa and  tipodoctoorigen = dd.tipodocto and tipodoctodestino<> '*')=0    then 0 else dd.costo*t.factormonto end) when  t.clase = 'Devolucion (v)' and t.sistema = 'Ventas' and isnull(t2.DoctoFiscal,'N') =  'S' and t.factormonto = 0 then dd.costo else dd.costo*t.factormonto end end AS 'costo'"
        PsqlSelect = PsqlSelect & " , sum(Dd.Total) Total"
        PsqlSelect = PsqlSelect & " , dd.PrecioAjustado AS PrecioAj, Dd.UnidadIngreso AS UnidadIng, sum(Dd.CantidadIngreso) AS CntdIng, Dd.PrecioIngreso AS PrecioIng, sum(Dd.SubTotalIngreso) AS SubTotalIng, Dd.ImpuestoIngreso AS ImptoIng, sum(Dd.NetoIngreso) AS NetoIng,"
        ' For inputs with a positive cost from the CI table, the summed quantity is scaled by
        ' assigned/quantity before pricing. A sum of 10, assigned 6 and cost 2 gives (10*6/10)*2 =
        ' 12. All other products use quantity times line price.
        PsqlSelect = PsqlSelect & " Dd.DRGlobalIngreso AS DRGlobalIng, sum(Dd.TotalIngreso) AS TotalIng, P.Vigencia AS CtaCteVigencia, case pr.tipoproducto when 'INSUMO' then case when isnull(ci.costo,0) > 0 then (sum(Dd.Cantidad)*Dd.CantidadAsignada/sum(Dd.Cantidad))* ci.costo else sum(Dd.Cantidad)*Dd.Precio end else sum(Dd.Cantidad)*Dd.Precio end as 'CostoStandard', Dd.CantidadAsignada*Dd.Costo AS 'CostoReal',"
        PsqlSelect = PsqlSelect & " sum(Dd.Cantidad)*DdL1.CantidadAsignada/DdL1.Cantidad As 'CntTeorica', case pr.tipoproducto when 'INSUMO' then case when isnull(ci.costo,0) > 0 then DdL1.CantidadAsignada * ci.costo else DdL1.CantidadAsignada*Dd.Precio end   else  DdL1.CantidadAsignada*Dd.Precio end  as 'CostoTeorico',"
        ' The column is kept as an empty string so the result carries the same field names as the
        ' production-order query.
        PsqlSelect = PsqlSelect & " ''  As 'CntRequerida',"
        ' The first character of Producto is dropped before comparing. Any one character followed
        ' by Produccion therefore turns on the movement columns. An empty Producto gives a length
        ' of -1, which Right rejects with an ArgumentException.
        If Right(Producto, Len(Producto) - 1) = "Produccion" Then
            ' Year*100 + month forms a yyyymm number. "Ant" sums signed Dd1 movements before
            ' $Periodo$ and "Per" sums those from that period on. The quoted token is compared
            ' with an integer, so SQL Server converts it and it must hold digits only.
            PsqlSelect = PsqlSelect & " Sum(Case When { fn YEAR(Dd1.Fecha) } * 100 + { fn MONTH(Dd1.Fecha) } < '$Periodo$' Then Dd1.Cantidad*Dd1.FactorInventario Else 0 End)  As 'CntRealAnt',"
            PsqlSelect = PsqlSelect & " Sum(Case When { fn YEAR(Dd1.Fecha) } * 100 + { fn MONTH(Dd1.Fecha) } >= '$Periodo$' Then Dd1.Cantidad*Dd1.FactorInventario Else 0 End)  As 'CntRealPer',"
            ' These waste columns sum the unsigned quantity of every derived row in the period,
            ' with no filter by document type.
            PsqlSelect = PsqlSelect & " Sum(Case When ({ fn YEAR(Dd1.Fecha) } * 100 + { fn MONTH(Dd1.Fecha) } < '$Periodo$')  Then Dd1.Cantidad Else 0 End)  As 'CntMermaAnt',"
            PsqlSelect = PsqlSelect & " Sum(Case When ({ fn YEAR(Dd1.Fecha) } * 100 + { fn MONTH(Dd1.Fecha) } >= '$Periodo$') Then Dd1.Cantidad Else 0 End)  As 'CntMermaPer',"
        Else
            ' The same four columns are returned as NULL, so the result shape does not depend on
            ' Producto.
            PsqlSelect = PsqlSelect & "Null as 'CntRealAnt', Null as 'CntRealPer', Null As 'CntMermaAnt', Null as 'CntMermaPer',"
        End If
        PsqlSelect = PsqlSelect & " Coalesce(Stock.Stock, 0) As 'Stock', Coalesce(StockP.Stock, 0) As 'StockP',"
        ' Lateness buckets are days from today: below 0 is late, then up to 30, up to 60, then
        ' over 60. Projected lines use the delivery date and inventory lines use the document
        ' date. A delivery 45 days ahead lands in '60 Dias', and a line with neither factor gets
        ' NULL.
        PsqlSelect = PsqlSelect & " Plazo = CASE  When Dd.FactorInvProyectado<>0 Then case WHEN Convert(Int, Dd.FechaEntrega-getdate()) < 0  THEN 'Atrasado' WHEN Convert(Int, Dd.FechaEntrega-getdate()) <= 30 THEN '30 Dias'"
        PsqlSelect = PsqlSelect & " WHEN Convert(Int, Dd.FechaEntrega-getdate()) <= 60 THEN '60 Dias' WHEN Convert(Int, Dd.FechaEntrega-getdate()) >  60 THEN '60+ Dias' end"
        PsqlSelect = PsqlSelect & " Else case  When Dd.FactorInventario<>0 Then case WHEN Convert(Int, D.Fecha-getdate()) < 0  THEN 'Atrasado' WHEN Convert(Int, D.Fecha-getdate()) <= 30 THEN '30 Dias' WHEN Convert(Int, D.Fecha-getdate()) <= 60 THEN '60 Dias'"
        PsqlSelect = PsqlSelect & " WHEN Convert(Int, D.Fecha-getdate()) >  60 THEN '60+ Dias' end end END , "
        PsqlSelect = PsqlSelect & " D.emitido as Emitido, T.LARGONUMERO AS 'T.LargoDocumento', T.LargoSerie as 'T.LargoSerie', T.SerieDocto as 'T.SerieDocto' "
        ' Dividing the summed quantity by the relation factor converts it to the account's unit.
        ' With no relation row the division is NULL and coalesce turns it into 0.
        PsqlSelect = PsqlSelect & ", ccp.productoctacte as 'Relctacteprod.productoctacte', coalesce((sum(Dd.cantidad)/ccp.factor),0) as 'RelCtaCteProd.cantidad', ccp.unidad as 'Relctacteprod.unidad'" & "," & "Dd.cup as 'documentod.cup'" & ", " & "D.Zona as 'Doc.Zona'" & ", " & "P.Zona as 'Ctacte.Zona'" & ", " & "P.CondPago as 'Ctacte.CondPago' ," & " Coalesce(Dp.CodigoPago, '') as 'Doc.CondPago', isnull(sum(dd.UniMedDynamic),0) as 'Dd.UniMedDynamic' " & " " & _
        ", d.Bodega2 as 'documento.Bodega2', d.analisis as 'Documento.analisis', coalesce(d.AnalisisE1,'') 'Documento.AnalisisE1' " & " ,coalesce(d.AnalisisE2,'') 'Documento.AnalisisE2'" & " ,coalesce(d.AnalisisE3,'') 'Documento.AnalisisE3'" & " ,coalesce(d.AnalisisE4,'') 'Documento.AnalisisE4'" & " ,coalesce(dd.Analisis1,'') 'Prod.Analisis1'" & " ,coalesce(dd.Analisis2,'') 'Prod.Analisis2'" & " ,coalesce(dd.Analisis3,'') 'Prod.Analisis3'" & " ,coalesce(dd.Analisis4,'') 'Prod.Analisis4' " & " ,coalesce(dd.Analisis5,'') 'Prod.Analisis5'" & " ,coalesce(dd.Analisis6,'') 'Prod.Analisis6'" & " ,coalesce(dd.Analisis7,'') 'Prod.Analisis7'" & " ,coalesce(dd.Analisis8,'') 'Prod.Analisis8'" & " ,coalesce(dd.Analisis9,'') 'Prod.Analisis9'" & " ,coalesce(dd.Analisis10,'') 'Prod.Analisis10' , pr.kitvirtual , dd.PorcentajeDR"
        PsqlSelect = PsqlSelect & _
        ", dd.aux_Valor1, dd.aux_Valor2, dd.aux_Valor3, dd.aux_Valor4, dd.aux_Valor5, dd.aux_Valor6, dd.aux_Valor7, dd.aux_Valor8, dd.aux_Valor9, dd.aux_Valor10,dd.aux_Valor11, dd.aux_Valor12, dd.aux_Valor13, dd.aux_Valor14, dd.aux_Valor15, dd.aux_Valor16, dd.aux_Valor17, dd.aux_Valor18, dd.aux_Valor19,dd.aux_Valor20" & ", dd.cup,  isnull(t2.DoctoFiscal,'N') as DoctoFiscal "
        PsqlSelect = PsqlSelect & _
        ", coalesce(dd.Analisis11,'') 'Prod.Analisis11', coalesce(dd.Analisis12,'') 'Prod.Analisis12', coalesce(dd.Analisis13,'') 'Prod.Analisis13', coalesce(dd.Analisis14,'') 'Prod.Analisis14', coalesce(dd.Analisis15,'') 'Prod.Analisis15', coalesce(dd.Analisis16,'') 'Prod.Analisis16', coalesce(dd.Analisis17,'') 'Prod.Analisis17', coalesce(dd.Analisis18,'') 'Prod.Analisis18', coalesce(dd.Analisis19,'') 'Prod.Analisis19', coalesce(dd.Analisis20,'') 'Prod.Analisis20', coalesce(d.AnalisisE5,'') 'Documento.AnalisisE5', coalesce(d.AnalisisE6,'') 'Documento.AnalisisE6', coalesce(d.AnalisisE7,'') 'Documento.AnalisisE7', coalesce(d.AnalisisE8,'') 'Documento.AnalisisE8', coalesce(d.AnalisisE9,'') 'Documento.AnalisisE9', coalesce(d.AnalisisE10,'') 'Documento.AnalisisE10', coalesce(d.AnalisisE11,'') 'Documento.AnalisisE11', coalesce(d.AnalisisE12,'') 'Documento.AnalisisE12', coalesce(d.AnalisisE13,'') 'Documento.AnalisisE13', coalesce(d.AnalisisE14,'') 'Documento.AnalisisE14', coalesce(d.AnalisisE15,'') 'Documento.AnalisisE15', coalesce(d.AnalisisE16,'') 'Documento.AnalisisE16', coalesce(d.AnalisisE17,'') 'Documento.AnalisisE17', coalesce(d.AnalisisE18,'') 'Documento.AnalisisE18', coalesce(d.AnalisisE19,'') 'Documento.AnalisisE19', coalesce(d.AnalisisE20,'') 'Documento.AnalisisE20', coalesce(d.AnalisisE21,'') 'Documento.AnalisisE21', coalesce(d.AnalisisE22,'') 'Documento.AnalisisE22', coalesce(d.AnalisisE23,'') 'Documento.AnalisisE23', coalesce(d.AnalisisE24,'') 'Documento.AnalisisE24', coalesce(d.AnalisisE25,'') 'Documento.AnalisisE25', coalesce(d.AnalisisE26,'') 'Documento.AnalisisE26', coalesce(d.AnalisisE27,'') 'Documento.AnalisisE27', coalesce(d.AnalisisE28,'') 'Documento.AnalisisE28', coalesce(d.AnalisisE29,'') 'Documento.AnalisisE29', coalesce(d.AnalisisE30,'') 'Documento.AnalisisE30', coalesce(dd.Analisis21,'') 'Prod.Analisis21', coalesce(dd.Analisis22,'') 'Prod.Analisis22', coalesce(dd.Analisis23,'') 'Prod.Analisis23', coalesce(dd.Analisis24,'') 'Prod.Analisis24', coalesce(dd.Analisis25,'') 'Prod.Analisis25', coalesce(dd.Analisis26,'') 'Prod.Analisis26', coalesce(dd.Analisis27,'') 'Prod.Analisis27', coalesce(dd.Analisis28,'') 'Prod.Analisis28', coalesce(dd.Analisis29,'') 'Prod.Analisis29', coalesce(dd.Analisis30,'') 'Prod.Analisis30' "
        ' Origin fields are aggregated with max, so each group reports one origin. Lines without
        ' an origin give '' and 0.
        PsqlSelect = PsqlSelect & _
        ", max(coalesce(dd.tipodoctoorigen,'')) tipodoctoorigen, max(coalesce(dd.correlativoorigen,0)) correlativoorigen, max(coalesce(dd.secuenciaorigen,0)) secuenciaorigen "
        ' The origin document number is looked up inside $EMPRESA$ by the chosen type and
        ' correlative. It is NULL when no document matches, for example for the '' and 0 defaults.
        PsqlSelect = PsqlSelect & _
        ", (select numero from documento where empresa ='$EMPRESA$' and tipodocto =max(coalesce(dd.tipodoctoorigen,'')) and correlativo =max(coalesce(dd.correlativoorigen,0)) ) as numeroorigen "

        PsqlSelect = PsqlSelect & " FROM Documento D " & " LEFT JOIN DocumentoP Dp on d.Empresa=dp.Empresa and d.TipoDocto=dp.TipoDocto and d.Correlativo=dp.Correlativo and dp.Linea=1" & " INNER JOIN DocumentoD Dd on D.Empresa = Dd.empresa  AND D.TipoDocto = Dd.tipodocto  AND D.correlativo = Dd.Correlativo" & " AND DD.LINEA > 0 "
        ' Product is LEFT JOINed, but WHERE requires Dd to match Pr. Lines whose product row is
        ' missing are therefore dropped as with an inner join.
        PsqlSelect = PsqlSelect & " LEFT JOIN PRODUCTO Pr on dd.Empresa=pr.EMPRESA and dd.Producto=pr.PRODUCTO " & " LEFT JOIN CtaCte P ON D.Empresa=p.Empresa and d.TipoCtaCte=p.TipoCtaCte and d.IdCtaCte=p.CtaCte "
        ' Each line can have many derived Dd1 rows. These rows are collapsed by the GROUP BY and
        ' summed by the movement aggregates.
        PsqlSelect = PsqlSelect & " Left join RelCtaCteProd ccp on dd.Producto=ccp.PRODUCTO and dd.Empresa=ccp.Empresa and d.IdCtaCte=ccp.CtaCte " & " Left join DocumentoD DdL1 on (dd.Empresa=DdL1.Empresa and dd.TipoDocto=DdL1.TipoDocto and dd.Correlativo=DdL1.Correlativo and DdL1.Linea=1 and DdL1.Cantidad<>0) " & "  Left join DocumentoD Dd1 on dd.Empresa=dd1.Empresa and dd.TipoDocto=Dd1.TipoDoctoOrigen and dd.Correlativo=Dd1.CorrelativoOrigen and dd.Secuencia=dd1.SecuenciaOrigen "
        ' The user name is appended to the ## prefix as is. Both stock tables must exist before
        ' the query runs, and a product absent from them shows stock 0.
        PsqlSelect = PsqlSelect & " Left join ##Stock" & MyAudit.Usuario & " Stock on dd.Empresa=Stock.Empresa and dd.Producto=Stock.Producto "
        PsqlSelect = PsqlSelect & " Left Join ##StockP" & MyAudit.Usuario & " StockP on dd.Empresa=StockP.Empresa and dd.Producto=StockP.Producto "
        ' The cost table is the gen_tabcod type named by the COSTOINSUMOS setting, matched by
        ' product (descripcion) and period (valor1). T2 is the type's associated document type.
        ' Its DoctoFiscal defaults to 'N' when it is missing.
        PsqlSelect = PsqlSelect & " Left Join (SELECT empresa,tipo, Codigo,descripcion, valor1, valor2 'Costo'" & "   FROM   gen_tabcod g WHERE  tipo = (SELECT texto FROM   gen_tabcod " & " WHERE  codigo = 'COSTOINSUMOS' AND tipo = 'CONFIG.TABDOC' AND empresa = g.empresa))CI on D.Empresa=CI.EMPRESA AND Dd.Producto=CI.DESCRIPCION AND D.PeriodoLibro=CI.VALOR1 " & " Inner Join TipoDocumento T ON T.Empresa = D.Empresa " & "   AND T.TipoDocto = D.TipoDocto " & " left join TipoDocumento T2 ON D.Empresa=t2.Empresa and T.TipodoctoAsociado=t2.TipoDocto "
        ' PsqlWhere starts as a copy of the whole SELECT and FROM text. From here on it holds the
        ' complete statement, which is copied back to PsqlSelect at the end.
        PsqlWhere = PsqlSelect & " where d.Fecha >= '$FECHAINI$' And d.fecha <= '$FECHAFIN$' and T.empresa = '$EMPRESA$' "
        ' Each period bound is checked on its own field: Periodo for the lower token and Periodof
        ' for the upper token. An empty field adds no condition.
        If EtiPeriodo = True Then
            If Periodo <> "" Then
                PsqlWhere = PsqlWhere & " and d.periodolibro >= '$PeriodoIni$' "
            End If
            If Periodof <> "" Then
                PsqlWhere = PsqlWhere & " and d.periodolibro <= '$PeriodoFin$' "
            End If
        End If
        ' Inventory mode keeps only the three stock-count types. It ignores type, number and
        ' system filters, and still applies the excluded types.
        If EtiTInv = False Then
            If EtiTipoDocto = True And TipoDocto <> "" Then
                PsqlWhere = PsqlWhere & " and d.tipodocto = '$TipoDocto$' "
                If NroDoctoIni <> "" Then
                    PsqlWhere = PsqlWhere & " and D.numero >='$NroDoctoIni$' "
                End If
                If NroDoctoFin <> "" Then
                    PsqlWhere = PsqlWhere & " and D.numero <='$NroDoctoFin$' "
                End If
                ' TipoDoctoSeg is placed inside NOT IN (...) as written, so it must already be a
                ' comma-separated list of quoted values.
                If Len(TipoDoctoSeg) > 0 Then
                    PsqlWhere = PsqlWhere & " And d.tipodocto not in (" & TipoDoctoSeg & ")"
                End If
            Else
                If Len(TipoDoctoSeg) > 0 Then
                    PsqlWhere = PsqlWhere & " And d.tipodocto not in (" & TipoDoctoSeg & ")"
                End If
                If (EtiClases = False Or ClaseDocto = "") And (Producto <> "Todos") Then
                    PsqlWhere = PsqlWhere & " and t.sistema = '$Producto$' "
                End If
            End If
        Else
            PsqlWhere = PsqlWhere & " AND d.tipodocto in ('TOMA INVENTARIO','AJUSTE T/INVENTARIO', 'MERMA T/INVENTARIO') "
            If Len(TipoDoctoSeg) > 0 Then
                PsqlWhere = PsqlWhere & " And d.tipodocto not in (" & TipoDoctoSeg & ")"
            End If
        End If

        ' The product range needs both bounds. TipoProd is applied with or without the range, and
        ' any quote in it is doubled.
        If EtiProducto = True Then
            If ProdIni <> "" And ProdFin <> "" Then
                PsqlWhere = PsqlWhere & " And dd.Producto >= '$ProdIni$' and dd.Producto <= '$ProdFin$' "
                If TipoProd <> "" Then
                    PsqlWhere = PsqlWhere & " And Pr.Tipoproducto = '" & Replace(TipoProd, "'", "''") & "' "
                End If
            Else
                If TipoProd <> "" And EtiProducto Then
                    PsqlWhere = PsqlWhere & " And Pr.Tipoproducto = '" & Replace(TipoProd, "'", "''") & "' "
                End If
            End If
        End If
        ' A non-empty CliProv replaces both range filters with one account match. SQL Server
        ' ignores trailing spaces in equality, so the space after the token does not stop the
        ' match.
        If CliProv = "" Then
            If EtiProveedor = True Then
                If ProvIni <> "" And ProvFin <> "" Then
                    PsqlWhere = PsqlWhere & "  And d.tipoctacte = 'PROVEEDOR' and d.idctacte >= '$ProvIni$' and d.idctacte <= '$ProvFin$' "
                End If
            End If
            If EtiCliente = True Then
                If CliIni <> "" And CliFin <> "" Then
                    ' Documents with no account type also pass the customer filter, but the id
                    ' range still applies to them.
                    PsqlWhere = PsqlWhere & " And (d.tipoctacte = 'CLIENTE' or coalesce(d.tipoctacte,'')='')"
                    PsqlWhere = PsqlWhere & " and ((d.idctacte >= '$CliIni$' and d.idctacte <= '$CliFin$')) "
                End If
            End If
        Else
            PsqlWhere = PsqlWhere & "  And d.idctacte = '$CliProv$ '"
        End If
        ' AND binds tighter than OR, so a line with no cost centre passes, and otherwise both
        ' bounds apply. Unlike single bounds, an empty bound here adds no condition at all.
        ' Salesperson, buyer, branch and zone below follow the same rule.
        If EtiCentroCosto = True Then
            If CcostoIni <> "" And CcostoFin <> "" Then
                PsqlWhere = PsqlWhere & " and  (coalesce(dd.Centrocosto,'') = '' or dd.Centrocosto >= '$CcostoIni$' and dd.Centrocosto <= '$CcostoFin$' ) "
            End If
        End If
        If EtiVendedor = True Then
            If VendIni <> "" And VendFin <> "" Then
                PsqlWhere = PsqlWhere & "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor >= '$VendIni$' and d.Vendedor <= '$VendFin$' ) "
            End If
        End If
        If EtiComprador = True Then
            If CompraIni <> "" And CompraFin <> "" Then
                PsqlWhere = PsqlWhere & "  And  (coalesce(d.Comprador,'') = '' or d.Comprador >= '$CompraIni$' and d.Comprador <= '$CompraFin$' )"
            End If
        End If
        If EtiLocal = True Then
            If LocalIni <> "" And LocalFin <> "" Then
                PsqlWhere = PsqlWhere & "  And  (coalesce(d.local,'') = '' or d.Local >= '$LocalIni$' and d.Local <= '$LocalFin$' ) "
            End If
        End If
        If ETizona = True Then
            If ZonaIni <> "" And ZonaFin <> "" Then
                PsqlWhere = PsqlWhere & "  And  (coalesce(d.Zona,'') = '' or d.Zona >= '$ZonaIni$' and d.Zona <= '$ZonaFin$' ) "
            End If
        End If
        If EtiClases = True And (ClaseDocto <> "") Then
            PsqlWhere = PsqlWhere & " and t.Clase = '$ClaseDocto$' "
        End If
        ' A line is kept when it has no customer-product relation or its relation is marked SI, so
        ' other relations add no extra rows.
        PsqlWhere = PsqlWhere & "and (ccp.predeterminado like 'SI%' or ccp.predeterminado is null) "
        PsqlWhere = PsqlWhere & "and t.clase not in ('Apertura (i)', 'Cierre (i)') and d.vigencia <> 'A' "
        PsqlWhere = PsqlWhere & " AND Dd.Empresa = Pr.EMPRESA And Dd.Producto = Pr.PRODUCTO AND DD.LINEA >0 "
        ' The text before this ends in a complete condition, so $FiltroA$ and $Estado$ must be
        ' replaced by text that starts with AND, or by nothing.
        PsqlWhere = PsqlWhere & " $FiltroA$ "
        PsqlWhere = PsqlWhere & "  "
        PsqlWhere = PsqlWhere & " AND d.vigencia <> 'A'  and d.factormonto<>0"
        PsqlWhere = PsqlWhere & " $Estado$ "
        PsqlWhere = PsqlWhere & "Group by "
        ' The attribute column is grouped only when it is a real column. In the empty case it is a
        ' constant and needs no grouping.
        If AnalIni <> "" Then
            PsqlWhere = PsqlWhere + "$AnalIni$,"
        End If
        ' Every non-aggregated column in the SELECT must be listed here. A new selected column has
        ' to be added here too, or SQL Server rejects the query.
        PsqlWhere = PsqlWhere & " D.periodolibro, D.Fecha, d.vendedor,d.comprador,d.listaprecio,D.COMPRADOR, T.Clase, T.Sistema, T.ProdFechaEntrega, T.EsPrevio, Dd.TipoDocto, D.Numero, Dd.Proceso, D.Local, D.Vigencia, D.FechaVcto, D.IdCtaCte, P.RazonSocial, P.TipoCtaCte, Dd.Producto, Pr.Glosa, Pr.TipoProducto,"
        PsqlWhere = PsqlWhere & " Pr.Familia, Pr.SubFamilia, Pr.Tipo, Pr.SubTipo, Pr.Vigente, Pr.Procedencia, Pr.Unidad, Pr.UnidadAlt, Pr.FactorAlt, Pr.PrecioVenta, Pr.StockMinimo, Pr.StockMaximo, Pr.CostoEstandar, Dd.CantidadAsignada, Dd.FechaEntrega, Dd.FechaVcto,"
        PsqlWhere = PsqlWhere & " Dd.CentroCosto, Dd.Bodega, Dd.FactorInventario, Dd.FactorInvProyectado, Dd.Vigente, Dd.Serie, D.FactorMonto, D.FactorMontoProyectado, Dd.Precio, Dd.Impuesto, Dd.DRGlobal, Dd.Costo, Dd.PrecioAjustado,"
        PsqlWhere = PsqlWhere & " Dd.UnidadIngreso , Dd.PrecioIngreso, Dd.ImpuestoIngreso, Dd.DRGlobalIngreso, P.Vigencia, Dd.Correlativo, DdL1.CantidadAsignada, DdL1.Cantidad, Stock.Stock, StockP.Stock,"
        PsqlWhere = PsqlWhere & " D.emitido, T.LARGONUMERO, T.LargoSerie , T.SerieDocto ,d.empresa "
        PsqlWhere = PsqlWhere & " ,ccp.productoctacte, ccp.unidad, Dd.cup, ccp.factor , t.factormonto, D.Zona,P.Zona,P.CondPago, Dp.CodigoPago ,d.Bodega2 , d.analisis,d.AnalisisE1,d.AnalisisE2,d.AnalisisE3, d.AnalisisE4,dd.analisis1,dd.analisis2,dd.analisis3, dd.analisis4, dd.analisis5, dd.analisis6, dd.analisis7, dd.analisis8, dd.analisis9,dd.analisis10, dd.empresa, pr.kitvirtual , dd.PorcentajeDR"
        PsqlWhere = PsqlWhere & " , dd.aux_Valor1, dd.aux_Valor2, dd.aux_Valor3, dd.aux_Valor4, dd.aux_Valor5, dd.aux_Valor6, dd.aux_Valor7, dd.aux_Valor8, dd.aux_Valor9, dd.aux_Valor10,dd.aux_Valor11, dd.aux_Valor12, dd.aux_Valor13, dd.aux_Valor14, dd.aux_Valor15, dd.aux_Valor16, dd.aux_Valor17, dd.aux_Valor18, dd.aux_Valor19,dd.aux_Valor20 , CI.costo, t2.DoctoFiscal "
        ' Dd.Costo and Dd.Cantidad close the key list. Lines only merge when their cost and
        ' quantity match as well.
        PsqlWhere = PsqlWhere & _
        ",d.AnalisisE5, d.AnalisisE6, d.AnalisisE7, d.AnalisisE8, d.AnalisisE9, d.AnalisisE10, d.AnalisisE11, d.AnalisisE12, d.AnalisisE13, d.AnalisisE14, d.AnalisisE15, d.AnalisisE16, d.AnalisisE17, d.AnalisisE18, d.AnalisisE19, d.AnalisisE20, d.AnalisisE21, d.AnalisisE22, d.AnalisisE23, d.AnalisisE24, d.AnalisisE25, d.AnalisisE26, d.AnalisisE27, d.AnalisisE28, d.AnalisisE29, d.AnalisisE30, dd.Analisis11, dd.Analisis12, dd.Analisis13, dd.Analisis14, dd.Analisis15, dd.Analisis16, dd.Analisis17, dd.Analisis18, dd.Analisis19, dd.Analisis20, dd.Analisis21, dd.Analisis22, dd.Analisis23, dd.Analisis24, dd.Analisis25, dd.Analisis26, dd.Analisis27, dd.Analisis28, dd.Analisis29, dd.Analisis30,dd.costo,dd.cantidad "

        ' The caller reads the finished statement from the ByRef argument.
        PsqlSelect = PsqlWhere

    End Function
#End Region

End Class
