Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Math
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports sysadexFacing

Partial Public Class DBTable

    ''' <summary>
    ''' Returns a margin query template limited to virtual-kit products. Unlike Select_Reportemargen
    ''' it replaces no placeholders: every $Name$ token, including $AnalIni$, $USRRALTAREN$,
    ''' $EMPRESA$ and the filter bounds, stays in the returned text. Constant columns such as ''
    ''' PeriodoDocto or 0 Neto give the row extra named columns with fixed values. Sales returns
    ''' (Devolucion (v)) are included with their own sign handling.
    ''' </summary>
    Public Function ArmaSelectAnalisisMargenKit() As String

        Dim s As String

        s = " Select "


        ' These three grouping expressions can be null because the client join further down is a
        ' LEFT JOIN, so each gets a readable fallback label; any other expression is used as
        ' given.
        If AnalIni <> "" Then
            If AnalIni = "c.codLegal" Then
                s = s & "coalesce($AnalIni$,'Sin Código Legal') as Atributo,"
            ElseIf AnalIni = "d.idctacte" Then
                s = s & "coalesce($AnalIni$,'Sin Cliente') as Atributo,"
            ElseIf AnalIni = "dd.Producto" Then
                s = s & "coalesce($AnalIni$,'Sin Producto') as Atributo,"
            Else
                s = s & "$AnalIni$ as Atributo,"
            End If

        Else
            ' With no grouping expression, Atributo is a constant, and nothing is added to the
            ' GROUP BY.
            s = s & "'$AnalIni$ ' as Atributo,"
        End If

        '_____________________________________________________________________________

        s = s & " '' PeriodoDocto,'' ClaseDocto,'' Sistema,'' TipoDocto,'' Numero,'' Linea,'' 'Doc.Fecha','' ProductoT,'' ProdUnidad,0 'Cantidad o CntStandard','' FechaEntrega   ,'' Bodega,'' Proveedor,'' kitvirtual," & _
"  case when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal,'N') = 'S' then sum((((dd.precioajustado - dd.precio) * dd.cantidad) + (dd.subtotal - dd.total)) * -1) else " & _
" \ sum((((dd.precioajustado - dd.precio)*dd.cantidad) + (dd.subtotal - dd.total))* t.factormonto ) end as descuento,'' listaprecio,0 valorLP ,'' ubicacion,0 Stock,0 Neto,0 DRGlobal,0 costo,0 FMonto   ,'' TipoLinea,'' VigDocto,'' ProdStockMin,'' ProdStockMax,'' FactorInventario ,0 CntRequerida,0 StockP,0 Stock,'' lotecompra   ,0 CntdPendiente,'' FactorInvProy,'' CtacteNombre   ,'' Emitido,0 'T.LargoDocumento',0 'T.LargoSerie',0 'T.SerieDocto'   ,'' local,'' comprador,0 Total,'' anoFecha,'' mesFecha,'' diaFecha,'' vendedor1,'' 'Doc.FechaVcto','' anoFEntrega,'' mesFEntrega,'' diaFEntrega,'' CentroCosto,'' VigDoctoD   ,0 Precio,0 SubTotal "

        ' Cantidad has three cases. NCR (v) gives 0 when factorinventario is 0, factormonto is
        ' non-zero and both DOCTORELDESTINO and DOCTORELORIGEN return 0. A Devolucion (v) in
        ' Ventas with factormonto 0 and a fiscal associated type t2 is negated with -1, because
        ' multiplying by its zero factormonto would erase it: 4 units give -4. Every other case
        ' multiplies by factormonto. precio_costo follows the same rule for devolutions.
        s = s & " ,dd.producto, pr.glosa, COALESCE(d.idctacte,'Sin IDCtaCte') as idctacte, d.vendedor,  \ " & _
                "(case when t.clase ='NCR (v)' then " & _
                "(case when t.factorinventario=0 and t.factormonto <> 0  and $USRRALTAREN$.DOCTORELDESTINO(dd.empresa, dd.tipodocto)=0   and \ " & _
                "$USRRALTAREN$.DOCTORELORIGEN(dd.empresa, dd.tipodocto)=0  then 0 else sum(dd.cantidad)*T.factormonto end) \ when " & _
                "t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal,'N') = 'S' then sum(dd.cantidad) *  -1 else " & _
                "Sum(dd.cantidad)*T.factormonto end)as cantidad \  , case when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctoFiscal, 'N') = 'S' then sum(dd.neto) * -1" & _
                " else sum((dd.neto) * t.factormonto) end as precio_costo, \"

        ' Cost comes from dd.costo on every branch, and the KitVirtual filter below limits the
        ' rows to kit products.
        s = s & " case when t.clase ='NCR (v)' \ then (case when t.factorinventario=0 and t.factormonto <> 0 and $USRRALTAREN$.DOCTORELDESTINO(dd.empresa, dd.tipodocto)=0 and  \" & _
                " $USRRALTAREN$.DOCTORELORIGEN(dd.empresa, dd.tipodocto)=0 then 0 \ else sum(cantidad*dd.costo*t.factormonto) end)  " & _
                " when  t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal , 'N') = 'S' then sum(dd.cantidad * dd.costo) * -1 " & _
                " else sum(cantidad*dd.costo*t.factormonto) end as costo_margen , \"

        ' For a fiscal devolution the whole percentage is negated. With precioajustado 10,
        ' cantidad 2, cup 7 and total 20, ((20 - 14) / 20) * 100 = 30 is reported as -30. Both
        ' branches divide by 1 when the total sum is 0.
        s = s & " case when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal, 'N') = 'S' then (sum(((dd.precio * cantidad)) + ((dd.precioajustado - dd.precio) * cantidad)) ) * -1 " & _
                "else sum( ((dd.precio * cantidad) * t.factormonto) + ((dd.precioajustado-dd.precio)* cantidad * t.factormonto) ) end as Margen, \" & _
                " case when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal, 'N') = 'S' then (((sum((dd.precioajustado * cantidad) ) - sum(cantidad * dd.cup )) / " & _
                " case when sum(dd.total) = 0 then 1 else  sum(dd.total ) End  ) * 100 ) * -1 else ((sum((dd.precioajustado * cantidad) * t.factormonto) - sum(cantidad * dd.cup * t.factormonto)) / \ " & _
                " case when sum(dd.total * t.factormonto) = 0 then 1 else  sum(dd.total * t.factormonto) End  ) * 100 end as porc_Margen, \"

        ' The fallback name matches the Atributo label chosen above, because a row without a
        ' client match has a null razonsocial.
        If AnalIni = "d.idctacte" Then
            s = s & " coalesce(c.razonsocial,'Sin Cliente')as razonsocial ,  \"
        ElseIf AnalIni = "c.codLegal" Then
            s = s & " coalesce(c.razonsocial,'Sin Código Legal')as razonsocial ,  \"
        ElseIf AnalIni = "dd.Producto" Then
            s = s & " coalesce(c.razonsocial,'Sin Producto')as razonsocial ,  \"
        Else
            s = s & " c.razonsocial, \"
        End If


        ' Null analysis attributes are turned into empty strings so the output columns never carry
        ' nulls.
        s = s & " d.Empresa, TipoProducto, Pr.Familia, Pr.SubFamilia, Pr.Tipo, Pr.SubTipo, Pr.Procedencia, d.Bodega, d.Bodega2, d.analisis as 'Documento.analisis' , " & _
"\coalesce(d.AnalisisE1,'') 'Documento.AnalisisE1'  ,coalesce(d.AnalisisE2,'') 'Documento.AnalisisE2' ,coalesce(d.AnalisisE3,'') 'Documento.AnalisisE3' ,coalesce(d.AnalisisE4,'') 'Documento.AnalisisE4' ,coalesce(dd.Analisis1,'') 'Prod.Analisis1' ,coalesce(dd.Analisis2,'') 'Prod.Analisis2' ,coalesce(dd.Analisis3,'') 'Prod.Analisis3' ,coalesce(dd.Analisis4,'') 'Prod.Analisis4'  ,coalesce(dd.Analisis5,'') 'Prod.Analisis5' ,coalesce(dd.Analisis6,'') 'Prod.Analisis6' ,coalesce(dd.Analisis7,'') 'Prod.Analisis7' ,coalesce(dd.Analisis8,'') 'Prod.Analisis8' ,coalesce(dd.Analisis9,'') 'Prod.Analisis9' ,coalesce(dd.Analisis10,'') 'Prod.Analisis10' , dd.precio  , " & _
        "\"

        ' In the tax-included branch, ((subtotal - ImpProd) + total) - subtotal reduces to total -
        ' ImpProd, scaled by factormonto. With total 90 and ImpProd 19 that is 71 per unit of
        ' factormonto.
        s = s & " case when t.imptoincluido = 'S' then sum((((dd.subtotal - $USRRALTAREN$.ImpProd(dd.empresa, dd.producto, d.moneda, dd.subtotal)  ) + dd.total)  - dd.subtotal) * t.factormonto ) else " & _
                "   sum((dd.total - dd.subtotal) * t.factormonto ) end descuentoGlobal, \ "

        '_____________________________________________________________________________

        s = s & " pr.unidadalt as 'Prod.UnidadAlt', pr.FactorAlt as 'Prod.FactorAlt' , pr.unidad as  'Prod.Unidad' \ " & _
",'' folioclase,'' fecha,'' nromensaje,'' vigencia,'' razonsocial,'' codlegal,'' numero,'' tipodocto,'' clase,0 total,'' local,'' periodolibro  , coalesce(dd.Analisis11,'') 'Prod.Analisis11', coalesce(dd.Analisis12,'') 'Prod.Analisis12', coalesce(dd.Analisis13,'') 'Prod.Analisis13', coalesce(dd.Analisis14,'') 'Prod.Analisis14', coalesce(dd.Analisis15,'') 'Prod.Analisis15', coalesce(dd.Analisis16,'') 'Prod.Analisis16', coalesce(dd.Analisis17,'') 'Prod.Analisis17', coalesce(dd.Analisis18,'') 'Prod.Analisis18', coalesce(dd.Analisis19,'') 'Prod.Analisis19', coalesce(dd.Analisis20,'') 'Prod.Analisis20', coalesce(d.AnalisisE5,'') 'Documento.AnalisisE5', coalesce(d.AnalisisE6,'') 'Documento.AnalisisE6', coalesce(d.AnalisisE7,'') 'Documento.AnalisisE7', coalesce(d.AnalisisE8,'') 'Documento.AnalisisE8', coalesce(d.AnalisisE9,'') 'Documento.AnalisisE9', coalesce(d.AnalisisE10,'') 'Documento.AnalisisE10', coalesce(d.AnalisisE11,'') 'Documento.AnalisisE11', coalesce(d.AnalisisE12,'') 'Documento.AnalisisE12', coalesce(d.AnalisisE13,'') 'Documento.AnalisisE13', coalesce(d.AnalisisE14,'') 'Documento.AnalisisE14', coalesce(d.AnalisisE15,'') 'Documento.AnalisisE15', coalesce(d.AnalisisE16,'') 'Documento.AnalisisE16', coalesce(d.AnalisisE17,'') 'Documento.AnalisisE17', coalesce(d.AnalisisE18,'') 'Documento.AnalisisE18', coalesce(d.AnalisisE19,'') 'Documento.AnalisisE19', coalesce(d.AnalisisE20,'') 'Documento.AnalisisE20', coalesce(d.AnalisisE21,'') 'Documento.AnalisisE21', coalesce(d.AnalisisE22,'') 'Documento.AnalisisE22', coalesce(d.AnalisisE23,'') 'Documento.AnalisisE23', coalesce(d.AnalisisE24,'') 'Documento.AnalisisE24', coalesce(d.AnalisisE25,'') 'Documento.AnalisisE25', coalesce(d.AnalisisE26,'') 'Documento.AnalisisE26', coalesce(d.AnalisisE27,'') 'Documento.AnalisisE27', coalesce(d.AnalisisE28,'') 'Documento.AnalisisE28', coalesce(d.AnalisisE29,'') 'Documento.AnalisisE29', coalesce(d.AnalisisE30,'') 'Documento.AnalisisE30', coalesce(dd.Analisis21,'') 'Prod.Analisis21', coalesce(dd.Analisis22,'') 'Prod.Analisis22', coalesce(dd.Analisis23,'') 'Prod.Analisis23', coalesce(dd.Analisis24,'') 'Prod.Analisis24', coalesce(dd.Analisis25,'') 'Prod.Analisis25', coalesce(dd.Analisis26,'') 'Prod.Analisis26', coalesce(dd.Analisis27,'') 'Prod.Analisis27', coalesce(dd.Analisis28,'') 'Prod.Analisis28', coalesce(dd.Analisis29,'') 'Prod.Analisis29', coalesce(dd.Analisis30,'') 'Prod.Analisis30' "

        ' Origin references are aggregated with max, and numeroorigen looks up that origin
        ' document's number through a correlated subquery. Comma joins bind more loosely than the
        ' explicit joins, so these ON clauses may refer only to d, c, t and t2, never to dd or pr.
        ' The ctacte join is LEFT, which keeps documents without a client row.
        s = s & " , isnull(t2.doctofiscal, 'N') DoctoFiscal , max(coalesce(dd.tipodoctoorigen,'')) tipodoctoorigen, max(coalesce(dd.correlativoorigen,'')) correlativoorigen, max(coalesce(dd.secuenciaorigen,'')) secuenciaorigen  , (select numero from documento where empresa ='$EMPRESA$' and tipodocto =max(coalesce(dd.tipodoctoorigen,'')) and correlativo =max(coalesce(dd.correlativoorigen,'')) ) as numeroorigen, coalesce (dd.AUX_VALOR1,'') 'AUX_VALOR1', coalesce (dd.AUX_VALOR2,'') 'AUX_VALOR2', coalesce (dd.AUX_VALOR3,'') 'AUX_VALOR3', coalesce (dd.AUX_VALOR4,'') 'AUX_VALOR4', coalesce (dd.AUX_VALOR5,'') 'AUX_VALOR5', coalesce (dd.AUX_VALOR6,'') 'AUX_VALOR6', coalesce (dd.AUX_VALOR7,'') 'AUX_VALOR7', coalesce (dd.AUX_VALOR8,'') 'AUX_VALOR8', coalesce (dd.AUX_VALOR9,'') 'AUX_VALOR9', coalesce (dd.AUX_VALOR10,'') 'AUX_VALOR10', coalesce (dd.AUX_VALOR11,'') 'AUX_VALOR11', coalesce (dd.AUX_VALOR12,'') 'AUX_VALOR12', coalesce (dd.AUX_VALOR13,'') 'AUX_VALOR13', coalesce (dd.AUX_VALOR14,'') 'AUX_VALOR14', coalesce (dd.AUX_VALOR15,'') 'AUX_VALOR15', coalesce (dd.AUX_VALOR16,'') 'AUX_VALOR16',coalesce (dd.AUX_VALOR17,'') 'AUX_VALOR17', coalesce (dd.AUX_VALOR18,'') 'AUX_VALOR18', coalesce (dd.AUX_VALOR19,'') 'AUX_VALOR19', coalesce (dd.AUX_VALOR20,'') 'AUX_VALOR20' From documentod dd, producto pr, documento d" & _
                         " LEFT JOIN cTACTE C ON d.Empresa = c.Empresa AND d.IdCtaCte = c.CtaCte AND c.tipoctacte = 'CLIENTE' INNER JOIN  tipodocumento t ON    d.Empresa = T.Empresa AND d.tipodocto = t.tipodocto LEFT JOIN TipoDocumento t2 ON d.Empresa = t2.Empresa AND  t.tipodoctoasociado = t2.tipodocto  \"
        ' Devolucion (v) is added to the classes. A zero factormonto is accepted only for that
        ' class and only when tipodoctoasociado is non-empty, which is what makes the t2 fiscal
        ' check meaningful.
        s = s & "  Where t.empresa = '$EMPRESA$' And (t.Clase = 'Factura (v)' or t.Clase = 'NDB (v)' or t.Clase = 'NCR (v)' or t.Clase = 'Boleta (v)' or t.clase = 'Devolucion (v)' )" & _
                " \ and (t.factormonto <> 0 or (t.factormonto = 0 and t.clase = 'Devolucion (v)' and t.tipodoctoasociado <> '')) and t.clase not in ('Apertura (i)', 'Cierre (i)') And d.Empresa = T.Empresa" & _
                " and d.tipodocto = t.tipodocto  \ and d.vigencia <> 'A' and dd.empresa = d.empresa and dd.tipodocto = d.tipodocto and dd.correlativo = d.correlativo  \"

        ' Both bounds are always added in either mode; the date variant compares line dates
        ' (dd.fecha), not header dates.
        If EtiPeriodo = True Then
            s = s & " and d.periodolibro>='$PeriodoIni$' and d.periodolibro<= '$PeriodoFin$'"
        Else
            s = s & " and dd.fecha>='$FECHAINI$' and dd.fecha<= '$FECHAFIN$'"
        End If

        s = s & " and pr.empresa = dd.empresa And pr.producto = dd.producto \ " & _
          " \"


        ' Product filters here do not depend on EtiProducto; each non-empty field adds its own
        ' condition.
        If TipoProd <> "" Then
            s = s & " and Pr.tipoproducto='$TipoProd$' "
        End If

        If ProdIni <> "" Then
            s = s & " and Pr.producto>='$ProdIni$' "
        End If

        If ProdFin <> "" Then
            s = s & " and Pr.producto<='$ProdFin$' "
        End If

        '-------------------------------------------------------
        If EtiCliente = True And CliIni <> "" Then
            ' Each client bound repeats the CLIENTE account-type test, so either bound alone also
            ' restricts the account type.
            s = s & "  And d.tipoctacte = 'CLIENTE' and d.idctacte >= '$CliIni$' "
        End If
        If EtiCliente = True And CliFin <> "" Then
            s = s & "  And d.tipoctacte = 'CLIENTE' and d.idctacte <= '$CliFin$' "
        End If
        If EtiCentroCosto = True And CcostoIni <> "" Then
            ' Lines with a null or empty cost center pass every cost-center bound; vendor, buyer,
            ' local and zone below follow the same pattern, with one clause per non-empty bound.
            s = s & " and  (coalesce(dd.Centrocosto,'') = '' or dd.Centrocosto >= '$CcostoIni$' ) "
        End If
        If EtiCentroCosto = True And CcostoFin <> "" Then
            s = s & " and  (coalesce(dd.Centrocosto,'') = '' or dd.Centrocosto <= '$CcostoFin$' ) "
        End If
        If EtiProveedor = True And ProvIni <> "" Then
            ' Supplier bounds restrict the document's account type to PROVEEDOR in the same way
            ' the client bounds restrict it to CLIENTE.
            s = s & "  And d.tipoctacte = 'PROVEEDOR' and d.idctacte >= '$ProvIni$' "
        End If
        If EtiProveedor = True And ProvFin <> "" Then
            s = s & "  And d.tipoctacte = 'PROVEEDOR' and d.idctacte <= '$ProvFin$' "
        End If

        If EtiVendedor = True And VendIni <> "" Then
            s = s & "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor >= '$VendIni$' ) "
        End If
        If EtiVendedor = True And VendFin <> "" Then
            s = s & "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor <= '$VendFin$' ) "
        End If

        If EtiComprador = True And CompraIni <> "" Then
            s = s & "  And  (coalesce(d.Comprador,'') = '' or d.Comprador >= '$CompraIni$')"
        End If
        If EtiComprador = True And CompraFin <> "" Then
            s = s & "  And  (coalesce(d.Comprador,'') = '' or d.Comprador <= '$CompraFin$' )"
        End If

        If EtiLocal = True And LocalIni <> "" Then
            s = s & "  And  (coalesce(d.local,'') = '' or d.Local >= '$LocalIni$' ) "
        End If
        If EtiLocal = True And LocalFin <> "" Then
            s = s & "  And  (coalesce(d.local,'') = '' or d.Local <= '$LocalFin$' ) "
        End If


        If ETizona = True And ZonaIni <> "" Then
            s = s & "  And  (coalesce(d.Zona,'') = '' or d.Zona >= '$ZonaIni$') "
        End If
        If ETizona = True And ZonaFin <> "" Then
            s = s & "  And  (coalesce(d.Zona,'') = '' or d.Zona <= '$ZonaFin$' ) "
        End If

        ' Class, type and document-number filters depend only on their fields being non-empty, not
        ' on any Eti flag.
        If ClaseDocto <> "" Then
            s = s & " and T.clase='$ClaseDocto$' "
        End If

        If TipoDocto <> "" Then
            s = s & " and T.tipodocto='$TipoDocto$' "
        End If

        If NroDoctoIni <> "" Then
            s = s & " and D.numero>='$NroDoctoIni$' "
        End If

        If NroDoctoFin <> "" Then
            s = s & " and D.numero<='$NroDoctoFin$' "
        End If
        '-------------------------------------------------------
        s = s & " and pr.KitVirtual='S' "
        ' $FiltroA$ stays as a token here; the KitVirtual='S' condition added just before it keeps
        ' only kit products.
        s = s & " $FiltroA$ "
        s = s & " "
        ' $Estado$ sits right before an "and", so its replacement must be empty or a complete
        ' condition starting with its own connector. Lines with any receta value are excluded.
        s = s & " $Estado$ and coalesce(dd.receta,'')='' "

        ' Grouping includes dd.costo and dd.cantidad as well as the document key, so each output
        ' row is close to one document line.
        s = s & "  Group by dd.producto, pr.glosa,d.idctacte, d.vendedor,c.razonsocial, d.Empresa, TipoProducto, Pr.Familia, Pr.SubFamilia, \ " & _
"Pr.Tipo, Pr.SubTipo, Pr.Procedencia, d.Bodega, d.Bodega2, d.analisis ,d.AnalisisE1, d.AnalisisE2, d.AnalisisE3, \ " & _
"d.AnalisisE4,dd.analisis1,dd.analisis2,dd.analisis3, dd.analisis4, dd.analisis5, dd.analisis6, dd.analisis7,dd.analisis8, \ dd.analisis9,dd.analisis10 , dd.precio, pr.unidadalt, pr.FactorAlt , pr.unidad ,t.factorinventario,t.clase,dd.tipodocto, \ t.factormonto, /*dd.cantidad,*/ t.sistema, dd.correlativo, dd.empresa, pr.kitvirtual \" & _
" , dd.Analisis11, dd.Analisis12, dd.Analisis13, dd.Analisis14, dd.Analisis15, dd.Analisis16, dd.Analisis17, dd.Analisis18, dd.Analisis19, dd.Analisis20 , t.ImptoIncluido " & _
" , t2.doctofiscal " & _
" , d.AnalisisE5, d.AnalisisE6, d.AnalisisE7, d.AnalisisE8, d.AnalisisE9, d.AnalisisE10, d.AnalisisE11, d.AnalisisE12, d.AnalisisE13, d.AnalisisE14, d.AnalisisE15, d.AnalisisE16, d.AnalisisE17, d.AnalisisE18, d.AnalisisE19, d.AnalisisE20, d.AnalisisE21, d.AnalisisE22, d.AnalisisE23, d.AnalisisE24, d.AnalisisE25, d.AnalisisE26, d.AnalisisE27, d.AnalisisE28, d.AnalisisE29, d.AnalisisE30, dd.Analisis21, dd.Analisis22, dd.Analisis23, dd.Analisis24, dd.Analisis25, dd.Analisis26, dd.Analisis27, dd.Analisis28, dd.Analisis29, dd.Analisis30, dd.costo,dd.cantidad" & _
 ", dd.AUX_VALOR1, dd.AUX_VALOR2, dd.AUX_VALOR3, dd.AUX_VALOR4, dd.AUX_VALOR5, dd.AUX_VALOR6, dd.AUX_VALOR7, dd.AUX_VALOR8, dd.AUX_VALOR9, dd.AUX_VALOR10" & _
 ", dd.AUX_VALOR11, dd.AUX_VALOR12, dd.AUX_VALOR13, dd.AUX_VALOR14, dd.AUX_VALOR15, dd.AUX_VALOR16, dd.AUX_VALOR17, dd.AUX_VALOR18, dd.AUX_VALOR19, dd.AUX_VALOR20 "

        ' The grouping expression is added only when it was also used as the Atributo column.
        If AnalIni <> "" Then
            s = s & ",$AnalIni$"
        End If
        ' A plain devolution sum would be zero because its factormonto is 0, so the second test
        ' checks those rows unsigned. The CASE without ELSE returns null for other rows, and SUM
        ' ignores those nulls.
        s = s & " Having ((sum(dd.cantidad * dd.precioajustado * t.factormonto) <> 0) or sum (case when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal,'N') = 'S' then dd.cantidad * dd.precioajustado  end ) <> 0) \"
        s = s & " order by d.idctacte "

        ArmaSelectAnalisisMargenKit = s

    End Function

    ''' <summary>
    ''' Returns a per-line query template over purchase (COMPRAS) documents whose type has a
    ''' non-empty folioclase; it has no grouping. All margin and product columns are blanked with
    ''' constants, and only header data, folio class and the AUX values are real. Each detail line
    ''' repeats its document's negated total: total 500 with factormonto 1 gives -500, and vigencia
    ''' 'A' gives 0. $EMPRESA$, the period or date tokens and $Estado$ remain for the caller to
    ''' replace.
    ''' </summary>
    Public Function ArmaSelectCorrClaseFol() As String

        Dim s As String

        s = " Select"


        '_____________________________________________________________________________
        s = s & "'' Atributo,'' Empresa,'' PeriodoDocto,'' ClaseDocto,'' Sistema,'' TipoDocto,'' Numero,'' Linea, '' 'Doc.Fecha', ''ProductoT,'' ProdUnidad,'' 'Cantidad o CntStandard','' FechaEntrega, '' Bodega,'' Proveedor,'' kitvirtual,0 descuento,'' listaprecio,'' valorLP,'' ubicacion,0 Stock ,0 Neto,0 DRGlobal,0 costo,0 FMonto , '' TipoLinea,'' VigDocto,'' ProdStockMin,'' ProdStockMax,'' FactorInventario,0 CntRequerida,0 StockP,0 Stock,'' lotecompra  ,0 CntdPendiente,'' FactorInvProy,'' CtacteNombre  ,'' Emitido,0 'T.LargoDocumento',0 'T.LargoSerie', 0 'T.SerieDocto'  ,'' local,'' comprador,0 Total,'' anoFecha,'' mesFecha,'' diaFecha,'' vendedor,'' 'Doc.FechaVcto','' anoFEntrega,'' mesFEntrega,'' diaFEntrega,'' CentroCosto,'' VigDoctoD  ,0 Precio,0 SubTotal  " & _
                ",'' Producto,'' glosa,'' idctacte,0 cantidad,0 precio_costo,0 costo_margen,0 Margen,'' porc_Margen,'' razonsocial  ,'' TipoProducto,'' Familia,'' SubFamilia,'' Tipo,'' SubTipo,'' Procedencia,'' Bodega,'' Bodega2,'' 'Documento.analisis',coalesce(d.AnalisisE1,'') 'Documento.AnalisisE1'  ,coalesce(d.AnalisisE2,'') 'Documento.AnalisisE2' ,coalesce(d.AnalisisE3,'') 'Documento.AnalisisE3' ,coalesce(d.AnalisisE4,'') 'Documento.AnalisisE4' ,'' 'Prod.Analisis1','' 'Prod.Analisis2','' 'Prod.Analisis3','' 'Prod.Analisis4'  ,'' 'Prod.Analisis5','' 'Prod.Analisis6','' 'Prod.Analisis7','' 'Prod.Analisis8','' 'Prod.Analisis9','' 'Prod.Analisis10',0 precio,0 descuentoGlobal,'' 'Prod.UnidadAlt'  ,'' 'Prod.FactorAlt','' 'Prod.Unidad' "

        '_____________________________________________________________________________

        s = s & " ,t.folioclase,d.fecha,  d.nromensaje,d.vigencia, c.razonsocial ,  c.codlegal, d.numero, d.tipodocto, t.clase, " & _
                " (Case When D.Vigencia <> 'A' Then d.total Else 0 End * t.factormonto * -1) as 'total' , d.local," & _
                "convert(varchar(7),d.periodolibro  ) periodolibro  , '' 'Prod.Analisis11', '' 'Prod.Analisis12', '' 'Prod.Analisis13', '' 'Prod.Analisis14', '' 'Prod.Analisis15', " & _
                " '' 'Prod.Analisis16', '' 'Prod.Analisis17', '' 'Prod.Analisis18', '' 'Prod.Analisis19', '' 'Prod.Analisis20'" & _
                " ,coalesce(d.AnalisisE5,'') 'Documento.AnalisisE5', coalesce(d.AnalisisE6,'') 'Documento.AnalisisE6', coalesce(d.AnalisisE7,'') 'Documento.AnalisisE7', coalesce(d.AnalisisE8,'') 'Documento.AnalisisE8', coalesce(d.AnalisisE9,'') 'Documento.AnalisisE9', coalesce(d.AnalisisE10,'') 'Documento.AnalisisE10', coalesce(d.AnalisisE11,'') 'Documento.AnalisisE11', coalesce(d.AnalisisE12,'') 'Documento.AnalisisE12', coalesce(d.AnalisisE13,'') 'Documento.AnalisisE13', coalesce(d.AnalisisE14,'') 'Documento.AnalisisE14', coalesce(d.AnalisisE15,'') 'Documento.AnalisisE15', coalesce(d.AnalisisE16,'') 'Documento.AnalisisE16', coalesce(d.AnalisisE17,'') 'Documento.AnalisisE17', coalesce(d.AnalisisE18,'') 'Documento.AnalisisE18', coalesce(d.AnalisisE19,'') 'Documento.AnalisisE19', coalesce(d.AnalisisE20,'') 'Documento.AnalisisE20', coalesce(d.AnalisisE21,'') 'Documento.AnalisisE21', coalesce(d.AnalisisE22,'') 'Documento.AnalisisE22', coalesce(d.AnalisisE23,'') 'Documento.AnalisisE23', coalesce(d.AnalisisE24,'') 'Documento.AnalisisE24', coalesce(d.AnalisisE25,'') 'Documento.AnalisisE25', coalesce(d.AnalisisE26,'') 'Documento.AnalisisE26', coalesce(d.AnalisisE27,'') 'Documento.AnalisisE27', coalesce(d.AnalisisE28,'') 'Documento.AnalisisE28', coalesce(d.AnalisisE29,'') 'Documento.AnalisisE29', coalesce(d.AnalisisE30,'') 'Documento.AnalisisE30' " & _
                " , '' 'Prod.Analisis21', '' 'Prod.Analisis22', '' 'Prod.Analisis23', '' 'Prod.Analisis24', '' 'Prod.Analisis25', " & _
                " '' 'Prod.Analisis26', '' 'Prod.Analisis27', '' 'Prod.Analisis28', '' 'Prod.Analisis29', '' 'Prod.Analisis30' " & _
                ", '' tipodoctoorigen, 0 correlativoorigen, 0 secuenciaorigen, '' as numeroorigen, coalesce (dd.AUX_VALOR1,'') 'AUX_VALOR1', coalesce (dd.AUX_VALOR2,'') 'AUX_VALOR2', coalesce (dd.AUX_VALOR3,'') 'AUX_VALOR3', coalesce (dd.AUX_VALOR4,'') 'AUX_VALOR4', coalesce (dd.AUX_VALOR5,'') 'AUX_VALOR5', coalesce (dd.AUX_VALOR6,'') 'AUX_VALOR6', coalesce (dd.AUX_VALOR7,'') 'AUX_VALOR7', coalesce (dd.AUX_VALOR8,'') 'AUX_VALOR8', coalesce (dd.AUX_VALOR9,'') 'AUX_VALOR9', coalesce (dd.AUX_VALOR10,'') 'AUX_VALOR10', coalesce (dd.AUX_VALOR11,'') 'AUX_VALOR11', coalesce (dd.AUX_VALOR12,'') 'AUX_VALOR12', coalesce (dd.AUX_VALOR13,'') 'AUX_VALOR13', coalesce (dd.AUX_VALOR14,'') 'AUX_VALOR14', coalesce (dd.AUX_VALOR15,'') 'AUX_VALOR15', coalesce (dd.AUX_VALOR16,'') 'AUX_VALOR16', coalesce (dd.AUX_VALOR17,'') 'AUX_VALOR17', coalesce (dd.AUX_VALOR18,'') 'AUX_VALOR18', coalesce (dd.AUX_VALOR19,'') 'AUX_VALOR19', coalesce (dd.AUX_VALOR20,'') 'AUX_VALOR20' " & _
                "FROM   documentod dd,tipodocumento t,documento d  LEFT JOIN ctacte c ON d.Empresa=c.Empresa and c.TipoCtaCte=d.TipoCtaCte and d.IdCtaCte=c.CtaCte  where " & _
                " t.empresa = d.empresa and d.empresa = dd.empresa and d.correlativo=dd.correlativo and d.tipodocto = dd.tipodocto and  t.tipodocto = d.tipodocto" & _
                " and t.factormonto <> 0 and  t.sistema = 'COMPRAS' and coalesce(t.folioclase,'') <> ''    and d.Empresa = '$EMPRESA$' "

        ' This query filters on the header date d.fecha, while the kit query filters on line
        ' dates.
        If EtiPeriodo = True Then
            s = s & " and d.periodolibro>='$PeriodoIni$' and d.periodolibro<= '$PeriodoFin$'"
        Else
            s = s & " and d.fecha>='$FECHAINI$' and d.fecha<= '$FECHAFIN$'"
        End If


        ' The folio class is inlined with its quotes doubled instead of going through a token.
        If ClaseFol <> "" Then
            s = s & " and  coalesce(t.folioclase,'')='" & Replace(ClaseFol, "'", "''") & "'"
        End If
        ' $Estado$ is appended with no connector, so the statement stays valid only when it is
        ' replaced by empty text or by a clause that brings its own leading "and".
        s = s & " $Estado$ "

        ArmaSelectCorrClaseFol = s

    End Function

End Class
