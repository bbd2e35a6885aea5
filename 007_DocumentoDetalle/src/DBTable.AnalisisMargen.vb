Imports ADODB

Partial Public Class DBTable

#Region "Declare "
#End Region


    ''' <summary>
    ''' Builds, without running it, one aggregated sales query over document lines (dd), products
    ''' (pr), documents (d), customers (c) and document types (t, t2), and returns it as text.
    ''' Pieces are appended in SELECT, FROM, WHERE, GROUP BY, HAVING, ORDER BY order, so new text
    ''' must go in the matching step. Filter values are never inserted here: the text keeps tokens
    ''' such as $EMPRESA$ or $FECHAINI$, and the properties only decide which clauses are added.
    ''' Many columns are constants ('' or 0) that only supply a column name and position.
    ''' </summary>
    Public Function ArmaSelectAnalisisMargen() As String
        Dim glTMPSQL As String

        glTMPSQL = " Select "
        ' AnalIni chooses the expression reported as Atributo. For three known expressions a
        ' COALESCE gives a readable label instead of null. For example, a document whose customer
        ' row is missing from the LEFT JOIN shows 'Sin Código Legal' when grouping by c.codLegal.
        If AnalIni <> "" Then
            If AnalIni = "c.codLegal" Then
                glTMPSQL = glTMPSQL & "coalesce($AnalIni$,'Sin Código Legal') as Atributo,"
            ElseIf AnalIni = "d.idctacte" Then
                glTMPSQL = glTMPSQL & "coalesce($AnalIni$,'Sin Cliente') as Atributo,"
            ElseIf AnalIni = "dd.Producto" Then
                glTMPSQL = glTMPSQL & "coalesce($AnalIni$,'Sin Producto') as Atributo,"
            Else
                glTMPSQL = glTMPSQL & "$AnalIni$ as Atributo,"
            End If
        Else
            glTMPSQL = glTMPSQL & "'$AnalIni$ ' as Atributo,"
        End If

        Dim sql As String

        ' descuento is sum(((precioajustado - precio) * cantidad + (subtotal - total)) *
        ' factormonto). Example: precio 100, precioajustado 90, cantidad 2, subtotal 180, total
        ' 170 and factormonto 1 give -20 + 10 = -10. A fiscal return ('Devolucion (v)' in 'Ventas'
        ' with an associated fiscal type) has factormonto 0, which would zero every amount. That
        ' case is repeated in each measure below and multiplied by -1 instead, so the same line
        ' gives 10. The t and t2 columns tested outside SUM must stay in the GROUP BY.
        sql = " '' PeriodoDocto,'' ClaseDocto,'' Sistema,'' TipoDocto,'' Numero,'' Linea,'' 'Doc.Fecha','' ProductoT,'' ProdUnidad,0 'Cantidad o CntStandard','' FechaEntrega   " & _
                ",'' Bodega,'' Proveedor,'' kitvirtual,  " & _
                "case " & _
                "when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal,'N') = 'S' " & _
                "then sum((((dd.precioajustado - dd.precio) * dd.cantidad) + " & _
                "(dd.subtotal - dd.total)) * -1) " & _
                "else  \ " & _
                "sum((((dd.precioajustado - dd.precio)*dd.cantidad) + " & _
                "(dd.subtotal - dd.total))* t.factormonto ) " & _
                "end as descuento,'' listaprecio,0 valorLP ,'' ubicacion,0 Stock,0 Neto,0 DRGlobal,0 costo,0 FMonto   " & _
                ",'' TipoLinea,'' VigDocto,'' ProdStockMin,'' ProdStockMax,'' FactorInventario ,0 CntRequerida,0 StockP,0 Stock,'' lotecompra   " & _
                ",0 CntdPendiente,'' FactorInvProy,'' CtacteNombre   ,'' Emitido,0 'T.LargoDocumento',0 'T.LargoSerie',0 'T.SerieDocto'   ,'' local,'' comprador,0 Total,'' anoFecha,'' mesFecha,'' diaFecha,'' vendedor1,'' 'Doc.FechaVcto','' anoFEntrega,'' mesFEntrega,'' diaFEntrega,'' CentroCosto,'' VigDoctoD   ,0 Precio,0 SubTotal " & _
                " ,dd.producto, pr.glosa, COALESCE(d.idctacte,'Sin IDCtaCte') as idctacte, d.vendedor, " & _
                " \ " & _
                "(case " & _
                "when t.clase ='NCR (v)' " & _
                "then (case " & _
                "when t.factorinventario=0 " & _
                "and t.factormonto <> 0  " & _
                "and $USRRALTAREN$.DOCTORELDESTINO(dd.empresa, dd.tipodocto)=0   " & _
                "and \ " & _
                "$USRRALTAREN$.DOCTORELORIGEN(dd.empresa, dd.tipodocto)=0  " & _
                "then 0 " & _
                "else " & _
                "(case when   raltaren.doctomv (dd.empresa, dd.tipodocto) <> 0 THEN 0 ELSE  " & _
                "Sum(dd.cantidad) " & _
                "* T.factormonto end) " & _
                "end) " & _
                "\ " & _
                "when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal,'N') = 'S' " & _
                "then sum(dd.cantidad) *  -1 " & _
                "else " & _
                "(case when   raltaren.doctomv (dd.empresa, dd.tipodocto) <> 0 THEN 0 ELSE  " & _
                "Sum(dd.cantidad) " & _
                "* T.factormonto end)   end)as cantidad " & _
                "\  , " & _
                "case " & _
                "when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctoFiscal, 'N') = 'S' " & _
                "then sum(dd.neto) * -1 " & _
                "else sum((dd.neto) * t.factormonto) " & _
                "end as precio_costo, \"

        glTMPSQL = glTMPSQL & sql

        ' costo_margen uses the same NCR and doctomv tests as cantidad, applied to sum(cantidad *
        ' costo * factormonto). Example: 2 units at costo 40 with factormonto 1 give 80. A fiscal
        ' return gives -80 unless doctomv is nonzero.
        sql = " case " & _
                "when t.clase ='NCR (v)' " & _
                "\ " & _
                "then (case " & _
                "when t.factorinventario=0 " & _
                "and t.factormonto <> 0 " & _
                "and $USRRALTAREN$.DOCTORELDESTINO(dd.empresa, dd.tipodocto)=0 and  " & _
                "\ " & _
                "$USRRALTAREN$.DOCTORELORIGEN(dd.empresa, dd.tipodocto)=0 then 0 " & _
                "\ " & _
                "else (case when   raltaren.doctomv (dd.empresa, dd.tipodocto) <> 0 THEN 0 " & _
                "ELSE  sum(cantidad*dd.costo*t.factormonto)  end) END)   " & _
                "when  t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal , 'N') = 'S' " & _
                "then (case when   raltaren.doctomv (dd.empresa, dd.tipodocto) <> 0 THEN 0 ELSE  sum(dd.cantidad * dd.costo) * -1  end) " & _
                "else (case when   raltaren.doctomv (dd.empresa, dd.tipodocto) <> 0 THEN 0 ELSE  " & _
                "sum(cantidad*dd.costo*t.factormonto)  end) " & _
                "end as costo_margen , \"

        glTMPSQL = glTMPSQL & sql

        ' Margen adds price times quantity and the adjustment times quantity, which equals
        ' sum(precioajustado * cantidad * factormonto); no cost is subtracted. Example: precio
        ' 100, precioajustado 90, cantidad 2 give 200 - 20 = 180.
        sql = " case when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal, 'N') = 'S' " & _
                "then (sum(((dd.precio * cantidad)) + " & _
                "((dd.precioajustado - dd.precio) * cantidad)) ) * -1 " & _
                "else sum( ((dd.precio * cantidad) * t.factormonto) + ((dd.precioajustado-dd.precio)* cantidad * t.factormonto) ) end as Margen, \" & _
            " " & _
                "case when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal, 'N') = 'S' " & _
                "then (((sum((dd.precioajustado * cantidad) ) - " & _
                "sum(cantidad * dd.cup )) / " & _
                " case when sum(dd.total) = 0 then 1 else  sum(dd.total ) End  " & _
                ") * 100 ) " & _
                "* -1 else ((sum((dd.precioajustado * cantidad) * t.factormonto) - " & _
                "sum(cantidad * dd.cup * t.factormonto)) / \  " & _
                "case when sum(dd.total * t.factormonto) = 0 then 1 else  sum(dd.total * t.factormonto) End  ) " & _
                "* 100 end as porc_Margen, \"

        glTMPSQL = glTMPSQL & sql


        If AnalIni = "d.idctacte" Then
            sql = " coalesce(c.razonsocial,'Sin Cliente')as razonsocial ,  \"
        ElseIf AnalIni = "c.codLegal" Then
            sql = " coalesce(c.razonsocial,'Sin Código Legal')as razonsocial ,  \"
        ElseIf AnalIni = "dd.Producto" Then
            sql = " coalesce(c.razonsocial,'Sin Producto')as razonsocial ,  \"
        Else
            sql = " c.razonsocial, \"
        End If

        glTMPSQL = glTMPSQL & sql

        ' Null analysis fields are shown as ''. descuentoGlobal, when taxes are included
        ' (imptoincluido 'S'), computes ((subtotal - ImpProd(...)) + total) - subtotal, which
        ' reduces to (total - ImpProd(...)) * factormonto. Otherwise it is (total - subtotal) *
        ' factormonto.
        sql = " d.Empresa, TipoProducto, Pr.Familia, Pr.SubFamilia, Pr.Tipo, Pr.SubTipo, Pr.Procedencia, d.Bodega, d.Bodega2, d.analisis as 'Documento.analisis' , \coalesce(d.AnalisisE1,'') 'Documento.AnalisisE1'  " & _
                ",coalesce(d.AnalisisE2,'') 'Documento.AnalisisE2' " & _
                ",coalesce(d.AnalisisE3,'') 'Documento.AnalisisE3' " & _
                ",coalesce(d.AnalisisE4,'') 'Documento.AnalisisE4' " & _
                ",coalesce(dd.Analisis1,'') 'Prod.Analisis1' " & _
                ",coalesce(dd.Analisis2,'') 'Prod.Analisis2' " & _
                ",coalesce(dd.Analisis3,'') 'Prod.Analisis3' " & _
                ",coalesce(dd.Analisis4,'') 'Prod.Analisis4'  " & _
                ",coalesce(dd.Analisis5,'') 'Prod.Analisis5' " & _
                ",coalesce(dd.Analisis6,'') 'Prod.Analisis6' " & _
                ",coalesce(dd.Analisis7,'') 'Prod.Analisis7' " & _
                ",coalesce(dd.Analisis8,'') 'Prod.Analisis8' " & _
                ",coalesce(dd.Analisis9,'') 'Prod.Analisis9' " & _
                ",coalesce(dd.Analisis10,'') 'Prod.Analisis10' , dd.precio  , \ " & _
                "case when t.imptoincluido = 'S' then sum((((dd.subtotal - " & _
                "$USRRALTAREN$.ImpProd(dd.empresa, dd.producto, d.moneda, dd.subtotal)  ) + " & _
                "dd.total)  - dd.subtotal) * t.factormonto ) else    sum((dd.total - dd.subtotal) * t.factormonto ) end descuentoGlobal, \ "

        glTMPSQL = glTMPSQL & sql

        ' The product unit fields are real. The constants that follow take no data from the joined
        ' tables.
        sql = " pr.unidadalt as 'Prod.UnidadAlt', pr.FactorAlt as 'Prod.FactorAlt' , pr.unidad as  'Prod.Unidad' \ " & _
       ",'' folioclase,'' fecha,'' nromensaje,'' vigencia,'' razonsocial,'' codlegal,'' numero,'' tipodocto,'' clase,0 total,'' local,'' periodolibro  " & _
       ", coalesce(dd.Analisis11,'') 'Prod.Analisis11', coalesce(dd.Analisis12,'') 'Prod.Analisis12', coalesce(dd.Analisis13,'') 'Prod.Analisis13', coalesce(dd.Analisis14,'') 'Prod.Analisis14', coalesce(dd.Analisis15,'') 'Prod.Analisis15', coalesce(dd.Analisis16,'') 'Prod.Analisis16', coalesce(dd.Analisis17,'') 'Prod.Analisis17', coalesce(dd.Analisis18,'') 'Prod.Analisis18', coalesce(dd.Analisis19,'') 'Prod.Analisis19', coalesce(dd.Analisis20,'') 'Prod.Analisis20'," & _
       " coalesce(d.AnalisisE5,'') 'Documento.AnalisisE5', coalesce(d.AnalisisE6,'') 'Documento.AnalisisE6'," & _
       " coalesce(d.AnalisisE7,'') 'Documento.AnalisisE7', coalesce(d.AnalisisE8,'') 'Documento.AnalisisE8', coalesce(d.AnalisisE9,'') 'Documento.AnalisisE9', coalesce(d.AnalisisE10,'') 'Documento.AnalisisE10', coalesce(d.AnalisisE11,'') 'Documento.AnalisisE11', coalesce(d.AnalisisE12,'') 'Documento.AnalisisE12', coalesce(d.AnalisisE13,'') 'Documento.AnalisisE13', coalesce(d.AnalisisE14,'') 'Documento.AnalisisE14', coalesce(d.AnalisisE15,'') 'Documento.AnalisisE15', coalesce(d.AnalisisE16,'') 'Documento.AnalisisE16', coalesce(d.AnalisisE17,'') 'Documento.AnalisisE17', coalesce(d.AnalisisE18,'') 'Documento.AnalisisE18', coalesce(d.AnalisisE19,'') 'Documento.AnalisisE19', coalesce(d.AnalisisE20,'') 'Documento.AnalisisE20', coalesce(d.AnalisisE21,'') 'Documento.AnalisisE21', coalesce(d.AnalisisE22,'') 'Documento.AnalisisE22', coalesce(d.AnalisisE23,'') 'Documento.AnalisisE23', coalesce(d.AnalisisE24,'') 'Documento.AnalisisE24', coalesce(d.AnalisisE25,'') 'Documento.AnalisisE25', coalesce(d.AnalisisE26,'') 'Documento.AnalisisE26', coalesce(d.AnalisisE27,'') 'Documento.AnalisisE27', coalesce(d.AnalisisE28,'') 'Documento.AnalisisE28', coalesce(d.AnalisisE29,'') 'Documento.AnalisisE29', coalesce(d.AnalisisE30,'') 'Documento.AnalisisE30'," & _
       " coalesce(dd.Analisis21,'') 'Prod.Analisis21', coalesce(dd.Analisis22,'') 'Prod.Analisis22', coalesce(dd.Analisis23,'') 'Prod.Analisis23', coalesce(dd.Analisis24,'') 'Prod.Analisis24', coalesce(dd.Analisis25,'') 'Prod.Analisis25', coalesce(dd.Analisis26,'') 'Prod.Analisis26', coalesce(dd.Analisis27,'') 'Prod.Analisis27', coalesce(dd.Analisis28,'') 'Prod.Analisis28', coalesce(dd.Analisis29,'') 'Prod.Analisis29', coalesce(dd.Analisis30,'') 'Prod.Analisis30' "

        glTMPSQL = glTMPSQL & sql

        sql = " , isnull(t2.doctofiscal, 'N') DoctoFiscal , max(coalesce(dd.tipodoctoorigen,'')) tipodoctoorigen, max(coalesce(dd.correlativoorigen,'')) correlativoorigen, max(coalesce(dd.secuenciaorigen,'')) secuenciaorigen  , (select numero from documento where empresa ='$EMPRESA$' and tipodocto =max(coalesce(dd.tipodoctoorigen,'')) and correlativo =max(coalesce(dd.correlativoorigen,'')) ) as numeroorigen," & _
        " coalesce (dd.AUX_VALOR1,'') 'AUX_VALOR1', coalesce (dd.AUX_VALOR2,'') 'AUX_VALOR2', coalesce (dd.AUX_VALOR3,'') 'AUX_VALOR3', coalesce (dd.AUX_VALOR4,'') 'AUX_VALOR4', coalesce (dd.AUX_VALOR5,'') 'AUX_VALOR5', coalesce (dd.AUX_VALOR6,'') 'AUX_VALOR6', coalesce (dd.AUX_VALOR7,'') 'AUX_VALOR7', coalesce (dd.AUX_VALOR8,'') 'AUX_VALOR8', coalesce (dd.AUX_VALOR9,'') 'AUX_VALOR9', coalesce (dd.AUX_VALOR10,'') 'AUX_VALOR10', coalesce (dd.AUX_VALOR11,'') 'AUX_VALOR11', coalesce (dd.AUX_VALOR12,'') 'AUX_VALOR12', coalesce (dd.AUX_VALOR13,'') 'AUX_VALOR13', coalesce (dd.AUX_VALOR14,'') 'AUX_VALOR14', coalesce (dd.AUX_VALOR15,'') 'AUX_VALOR15', coalesce (dd.AUX_VALOR16,'') 'AUX_VALOR16', coalesce (dd.AUX_VALOR17,'') 'AUX_VALOR17', coalesce (dd.AUX_VALOR18,'') 'AUX_VALOR18', coalesce (dd.AUX_VALOR19,'') 'AUX_VALOR19', coalesce (dd.AUX_VALOR20,'') 'AUX_VALOR20'  " & _
          " FROM   documentod dd, Producto pr, documento d" & _
          " LEFT JOIN cTACTE C ON d.Empresa = c.Empresa AND d.IdCtaCte = c.CtaCte AND c.tipoctacte = 'CLIENTE'" & _
        " Inner join TipoDocumento t on " & _
          "  d.Empresa = T.Empresa AND d.tipodocto = t.tipodocto" & _
        " LEFT JOIN TipoDocumento t2 ON d.Empresa = t2.Empresa and t.TipodoctoAsociado=t2.TipoDocto " & _
          "\ "

        glTMPSQL = glTMPSQL & sql

        ' Only the five sales classes pass, and factormonto must be nonzero. The exception is a
        ' 'Devolucion (v)' type with factormonto 0 and a non-empty associated type, which is the
        ' row the fiscal-return branches above handle. Annulled documents (vigencia 'A') are
        ' excluded.
        sql = " Where t.empresa = '$EMPRESA$' And (t.Clase = 'Factura (v)' or t.Clase = 'NDB (v)' or t.Clase = 'NCR (v)' or t.Clase = 'Boleta (v)'" & _
              " or t.clase = 'Devolucion (v)'" & _
              " ) \" & _
                " and (t.factormonto <> 0 or (t.factormonto = 0 and t.clase = 'Devolucion (v)' and t.tipodoctoasociado <> ''))" & _
              " and t.clase not in ('Apertura (i)', 'Cierre (i)')" & _
              " And d.Empresa = T.Empresa and d.tipodocto = t.tipodocto " & _
              " \" & _
                " and d.vigencia <> 'A' and dd.empresa = d.empresa and dd.tipodocto = d.tipodocto and dd.correlativo = d.correlativo " & _
              " \"

        glTMPSQL = glTMPSQL & sql

        ' EtiPeriodo switches between an accounting-period range on the document and a date range
        ' on the line. Both bounds are always added, so both tokens of the chosen pair need
        ' values.
        If EtiPeriodo Then
            glTMPSQL = glTMPSQL & " and d.periodolibro>='$PeriodoIni$' and d.periodolibro<= '$PeriodoFin$'"
        Else
            glTMPSQL = glTMPSQL & " and dd.fecha>='$FECHAINI$' and dd.fecha<= '$FECHAFIN$'"
        End If

        glTMPSQL = glTMPSQL & " and pr.empresa = dd.empresa And pr.producto = dd.producto \ " & _
                  " \"

        ' Each optional filter is appended only when its property is non-empty. The value itself
        ' stays as a $...$ token in the text.
        If TipoProd <> "" Then glTMPSQL = glTMPSQL & " and Pr.tipoproducto='$TipoProd$' "
        If ProdIni <> "" Then glTMPSQL = glTMPSQL & " and Pr.producto>='$ProdIni$' "
        If ProdFin <> "" Then glTMPSQL = glTMPSQL & " and Pr.producto<='$ProdFin$' "

        ' Both customer bounds add the CLIENTE test again, which is harmless. Enabling customer
        ' and supplier ranges together requires tipoctacte to equal both values, which leaves no
        ' rows.
        If EtiCliente And CliIni <> "" Then
            glTMPSQL = glTMPSQL & "  And d.tipoctacte = 'CLIENTE' and d.idctacte >= '$CliIni$' "
        End If
        If EtiCliente And CliFin <> "" Then
            glTMPSQL = glTMPSQL & "  And d.tipoctacte = 'CLIENTE' and d.idctacte <= '$CliFin$' "
        End If

        ' For cost centre, seller, buyer, local and zone, rows where the field is null or '' pass
        ' whatever the range. For example, a document with no seller is kept even when VendIni is
        ' set.
        If EtiCentroCosto And CcostoIni <> "" Then
            glTMPSQL = glTMPSQL & " and  (coalesce(dd.Centrocosto,'') = '' or dd.Centrocosto >= '$CcostoIni$' ) "
        End If
        If EtiCentroCosto And CcostoFin <> "" Then
            glTMPSQL = glTMPSQL & " and  (coalesce(dd.Centrocosto,'') = '' or dd.Centrocosto <= '$CcostoFin$' ) "
        End If

        If EtiProveedor And ProvIni <> "" Then
            glTMPSQL = glTMPSQL & "  And d.tipoctacte = 'PROVEEDOR' and d.idctacte >= '$ProvIni$' "
        End If
        If EtiProveedor And ProvFin <> "" Then
            glTMPSQL = glTMPSQL & "  And d.tipoctacte = 'PROVEEDOR' and d.idctacte <= '$ProvFin$' "
        End If
        If EtiVendedor And VendIni <> "" Then
            glTMPSQL = glTMPSQL & "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor >= '$VendIni$' ) "
        End If
        If EtiVendedor And VendFin <> "" Then
            glTMPSQL = glTMPSQL & "  And  (coalesce(d.Vendedor,'') = '' or d.Vendedor <= '$VendFin$' ) "
        End If
        If EtiComprador And CompraIni <> "" Then
            glTMPSQL = glTMPSQL & "  And  (coalesce(d.Comprador,'') = '' or d.Comprador >= '$CompraIni$')"
        End If
        If EtiComprador And CompraFin <> "" Then
            glTMPSQL = glTMPSQL & "  And  (coalesce(d.Comprador,'') = '' or d.Comprador <= '$CompraFin$' )"
        End If
        If EtiLocal And LocalIni <> "" Then
            glTMPSQL = glTMPSQL & "  And  (coalesce(d.local,'') = '' or d.Local >= '$LocalIni$' ) "
        End If
        If EtiLocal And LocalFin <> "" Then
            glTMPSQL = glTMPSQL & "  And  (coalesce(d.local,'') = '' or d.Local <= '$LocalFin$' ) "
        End If
        If ETizona And ZonaIni <> "" Then
            glTMPSQL = glTMPSQL & "  And  (coalesce(d.Zona,'') = '' or d.Zona >= '$ZonaIni$') "
        End If
        If ETizona And ZonaFin <> "" Then
            glTMPSQL = glTMPSQL & "  And  (coalesce(d.Zona,'') = '' or d.Zona <= '$ZonaFin$' ) "
        End If

        If ClaseDocto <> "" Then glTMPSQL = glTMPSQL & " and T.clase='$ClaseDocto$' "
        If TipoDocto <> "" Then glTMPSQL = glTMPSQL & " and T.tipodocto='$TipoDocto$' "
        If NroDoctoIni <> "" Then glTMPSQL = glTMPSQL & " and D.numero>='$NroDoctoIni$' "
        If NroDoctoFin <> "" Then glTMPSQL = glTMPSQL & " and D.numero<='$NroDoctoFin$' "

        ' $FiltroA$ and $Estado$ are left as tokens for extra conditions. Lines with a non-empty
        ' receta are excluded.
        glTMPSQL = glTMPSQL & " $FiltroA$ "
        glTMPSQL = glTMPSQL & "  "

        glTMPSQL = glTMPSQL & " $Estado$ and coalesce(dd.receta,'')='' "

        ' The grouping includes dd.empresa, dd.tipodocto, dd.correlativo, dd.precio, dd.costo and
        ' dd.cantidad, so a group is one document's lines sharing those values, not a product
        ' total. Every non-aggregated selected column and every t or t2 column tested inside the
        ' CASE expressions must appear here. Grouping by a raw column also covers its COALESCE in
        ' the select list.
        glTMPSQL = glTMPSQL & " " & _
                   " Group by dd.producto, pr.glosa,d.idctacte, d.vendedor,c.razonsocial, d.Empresa, TipoProducto, Pr.Familia, Pr.SubFamilia, \ Pr.Tipo, Pr.SubTipo, Pr.Procedencia, d.Bodega, d.Bodega2, d.analisis ,d.AnalisisE1, d.AnalisisE2, d.AnalisisE3, \ d.AnalisisE4,dd.analisis1,dd.analisis2,dd.analisis3, dd.analisis4, dd.analisis5, dd.analisis6, dd.analisis7,dd.analisis8, \ dd.analisis9,dd.analisis10 , dd.precio, pr.unidadalt, pr.FactorAlt , pr.unidad ,t.factorinventario,t.clase,dd.tipodocto, \ t.factormonto, /*dd.cantidad,*/ t.sistema, dd.correlativo, dd.empresa, pr.kitvirtual \ " & _
                   ", dd.Analisis11, dd.Analisis12, dd.Analisis13, dd.Analisis14, dd.Analisis15, dd.Analisis16, dd.Analisis17, dd.Analisis18, dd.Analisis19, dd.Analisis20 " & _
                   ", t.ImptoIncluido  , t2.doctofiscal  " & _
                   ", d.AnalisisE5, d.AnalisisE6, d.AnalisisE7, d.AnalisisE8, d.AnalisisE9, d.AnalisisE10, d.AnalisisE11, d.AnalisisE12, d.AnalisisE13, d.AnalisisE14, d.AnalisisE15, d.AnalisisE16, d.AnalisisE17, d.AnalisisE18, d.AnalisisE19, d.AnalisisE20, d.AnalisisE21, d.AnalisisE22, d.AnalisisE23, d.AnalisisE24, d.AnalisisE25, d.AnalisisE26, d.AnalisisE27, d.AnalisisE28, d.AnalisisE29, d.AnalisisE30 " & _
                   ", dd.Analisis21, dd.Analisis22, dd.Analisis23, dd.Analisis24, dd.Analisis25, dd.Analisis26, dd.Analisis27, dd.Analisis28, dd.Analisis29, dd.Analisis30, dd.costo,dd.cantidad" & _
                   ", dd.AUX_VALOR1, dd.AUX_VALOR2, dd.AUX_VALOR3, dd.AUX_VALOR4, dd.AUX_VALOR5, dd.AUX_VALOR6, dd.AUX_VALOR7, dd.AUX_VALOR8, dd.AUX_VALOR9, dd.AUX_VALOR10, dd.AUX_VALOR11, dd.AUX_VALOR12, dd.AUX_VALOR13, dd.AUX_VALOR14, dd.AUX_VALOR15, dd.AUX_VALOR16, dd.AUX_VALOR17, dd.AUX_VALOR18, dd.AUX_VALOR19, dd.AUX_VALOR20 "

        If AnalIni <> "" Then
            glTMPSQL = glTMPSQL & ",$AnalIni$"
        End If
        ' A group is kept when its signed adjusted sales are nonzero, or its fiscal-return sales
        ' are nonzero. In the second sum, rows outside the CASE give null, which SUM ignores; if
        ' every row is null the comparison is unknown and that test fails.
        glTMPSQL = glTMPSQL & " Having ((sum(dd.cantidad * dd.precioajustado * t.factormonto) <> 0) or" & _
                             " sum (case when t.clase = 'Devolucion (v)' and t.factormonto = 0 and t.sistema = 'Ventas' and isnull(t2.doctofiscal,'N') = 'S'" & _
                             " then dd.cantidad * dd.precioajustado  end ) <> 0"

        ' A group is also kept when lines with zero sales value still carry cost. Example: a line
        ' with price 0, costo 40, quantity 1 and factormonto 1 sums to 40 and stays. Groups with
        ' neither sales nor cost are dropped.
        glTMPSQL = glTMPSQL & " or sum( case when dd.cantidad*dd.precioajustado*t.factormonto=0 and dd.costo <> 0 then dd.cantidad*dd.costo*t.factormonto end) <> 0" & _
                             " ) \" & _
                             " order by d.idctacte "

        ArmaSelectAnalisisMargen = glTMPSQL



    End Function

End Class
