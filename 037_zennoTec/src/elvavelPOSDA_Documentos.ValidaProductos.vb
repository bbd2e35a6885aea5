Option Compare Text

Imports System.Data.SqlClient
Imports brimeMex.brimeMex

Imports System.Text

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Looks up a product code typed on a document line and loads the first match into Producto,
    ''' returning ReturnOk on a hit, ReturnVac when nothing matches and ReturnErr when a query gives
    ''' no reader. It first builds several SQL texts from placeholder templates, then tries them in
    ''' a fixed order: the product id directly, then a barcode in ProdCodBarra, then a
    ''' customer-specific code in relctacteprod. Two helper lookups resolve a barcode or a customer
    ''' code to the real product id in ProdX, which is only then substituted into the price-list
    ''' join. SAP documents try only the direct lookup. Readers from ConectarSQL are closed before
    ''' each return or next query.
    ''' </summary>
    Function ValidaProductos(ByVal codProducto As String, ByRef Producto As IDocumentoD, ByVal ManejaProdCtacte As Boolean, ByVal appProductoXCtaCte As Boolean, ByVal TD_ProdFields As String) As Char
        Dim SqlCommand As String, Field As String, Join As String
        Dim SelLPWhere As String
        Dim vsqlAux As New welreLix.VSQL
        Dim Rec As SqlDataReader
        Dim ProdX As String
        Dim SelSQL As String, SelWhereAux As String, SelWhere As String, SelFrom As String
        Dim SelNRSQL As String
        Dim Sel1SQL As String, Sel1Where As String, Sel1From As String
        Dim SelCBSQL As String, SelCBWhere As String, SelCBFrom As String, From As String, Where As String
        Dim SelCB1SQL As String, SelCB1Where As String, SelCB1From As String
        Dim SelCB2SQL As String, SelCB2Where As String, SelCB2From As String
        Dim SelNR1SQL As String, SelCtaCteFrom As String, SelctacteWhere As String
        Dim sqlTP As String = ""
        Dim whereTP As String = ""
        Dim SelLPField As String
        Dim SelLPFrom As String
        Dim SQLLp As String
        Dim Prod As Integer
        Dim sqlorder As New System.Text.StringBuilder
        ' Doubles single quotes so the code can sit inside the quoted literals of every template
        ' without ending the string early.
        Dim codProductoSql As String = Replace(codProducto, "'", "''")

        ' When the document type uses price lists, each product query gets extra LP columns from a
        ' derived table with the list price in force on the document date.
        If Me.Curtipodocto.ListaPrecio = True Then
            SelLPField = "lp.Valor LPPrecio, lp.Moneda LPMoneda, lp.PorcMaxDesc LPMaxDesc, lp.PorcMaxDesc1 LPMaxDesc1, lp.PorcMaxDesc2 LPMaxDesc2,lp.PorcMaxDesc3 LPMaxDesc3,lp.PorcMaxDesc4 LPMaxDesc4,lp.PorcMaxDesc5 LPMaxDesc5, "
            SelLPField = SelLPField & "lp.Intervalo Intervalo, Lp.PorcentajeInt PorIntervalo,  Lp.Cantidad CantidadVol, " _
                       & "Lp.Tipo TipoVol, Lp.ValorC ValorCVol, Lp.FechaVigencia FechaVigencia, "
            ' Top 1 with fechavigencia not after the document date, newest first, picks the latest
            ' price already in effect. For rows effective on day 10 and day 40 and a document
            ' dated day 25, only the day-10 row qualifies. The outer left join keeps the product
            ' row when no price exists, with the LP columns null.
            SelLPFrom = " left join ( Select Top 1 Valor, Moneda, PorcMaxDesc,PorcMaxDesc1,PorcMaxDesc2,PorcMaxDesc3,PorcMaxDesc4,PorcMaxDesc5, Intervalo, PorcentajeInt,  Cantidad, Tipo, ValorC, IdLisPrecio, FechaVigencia FechaVigencia, " _
                      & " Empresa, Producto from Listapreciod  Where Empresa = '$EMPRESA$' and Producto = '$ProductoX$' and IdLisPrecio = $IDLISPRECIO$ " _
                      & " And  '$FechaDoc$' >= fechavigencia order by fechavigencia desc ) Lp " _
                      & " on p.Empresa = lp.Empresa and p.Producto = lp.Producto and $IDLISPRECIO$ = lp.IdLisPrecio "
            ' Replace changes every occurrence, so both $IDLISPRECIO$ slots, in the subquery
            ' filter and in the join condition, get the same list id.
            SelLPFrom = Replace(SelLPFrom, "$IDLISPRECIO$", FuncGeneral.Vb2Sql(Me.Documento.ListaPrecioID, 20))
            SelLPFrom = Replace(SelLPFrom, "$EMPRESA$", Me.Documento.Empresa)
            ' The subquery uses $ProductoX$, which this "$Producto$" search does not match. The
            ' product filter is therefore left open and filled per query later, once the real
            ' product id is known.
            SelLPFrom = Replace(SelLPFrom, "$Producto$", FuncGeneral.Vb2Sql(codProducto, 8))
            SelLPFrom = Replace(SelLPFrom, "$FechaDoc$", FuncGeneral.Vb2Sql(Me.Documento.Fecha, 7))
            ' SelLPWhere stays empty, so these replaces change nothing and the $LPWHERE$ slots in
            ' the templates end up blank.
            SelLPWhere = ""
            SelLPWhere = Replace(SelLPWhere, "$IDLISPRECIO$", FuncGeneral.Vb2Sql(Me.Documento.ListaPrecioID, 20))
            SelLPWhere = Replace(SelLPWhere, "=(+)", "*=")
            SelLPWhere = Replace(SelLPWhere, "=[+]", "=")
        Else
            ' Constant columns with the same aliases keep the result shape identical with or
            ' without price lists, so AsignarDatos can read the same fields either way.
            SelLPField = "0 LPPrecio, '' LPMoneda, 0 LPMaxDesc,0 lpMaxDesc1, 0 LPMaxDesc2,0 LPMaxDesc3,0 LPMaxDesc4,0 LPMaxDesc5,0 Intervalo, 0 PorIntervalo, 0 CantidadVol, " _
                       & "'' TipoVol, 0 ValorCVol, Null FechaVigencia, "
        End If

        ' The comma join to TipoDocumentoProd, with its conditions in whereTP, keeps only products
        ' whose TipoProducto is enabled for this document type. A product of a type with no row
        ' there is treated as not found by every query that carries these slots.
        sqlTP = ", TipoDocumentoProd x "
        whereTP = "and p.EMPRESA = x.Empresa and p.TipoProducto = x.TipoProducto and x.TipoDocto = '$TipoDocto$' "
        whereTP = Replace(whereTP, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Me.Documento.TipoDocto, 8))

        'Busca por el Id del Producto en la Tabla Producto
        If Me.Documento.EsSap Then
            ' The SAP template reads a table named from EmpresaSap and has no $LPFIELD$, $LPFROM$
            ' or type-filter slots, so those replaces leave it unchanged and several columns come
            ' back as constants.
            SelSQL = "SELECT p.Producto, '' productoctacte, p.Glosa, p.TipoProducto, p.Vigente, p.Unidad, p.Decimales, " _
                      & "p.UnidadAlt, 0 DecimalesAlt, coalesce(p.FactorAlt,0) FactorAlt, p.SERIE, p.LOTE, p.FECHAVCTO, 0 CostoEstandar, " _
                      & "p.Costo, p.PrecioVenta, 'N' ValidaStock, p.Compuesto,  FACTOR1, FACTOR2, " _
                      & "FACTOR3, FACTOR4, FACTOR5, FACTOR6, FACTOR7, FACTOR8, FACTOR9, FACTOR10, " _
                      & "FACTOR11, FACTOR12, FACTOR13, FACTOR14, FACTOR15, FACTOR16, FACTOR17, FACTOR18, " _
                      & "FACTOR19, FACTOR20 ,1 as 'factorUB',p.unidad as 'UnidadCB', p.KitVirtual, p.mascara,p.stockminimo, $AUXFIELD$ p.costeable  " _
                      & "FROM $TABLASAP$ p " _
                      & "WHERE p.EMPRESA = '$EMPRESA$' " _
                      & "AND (p.Producto = '$Producto$' ) "
        Else
            ' The left join to relctacteprod matches the document's account or a null account. The
            ' predeterminado test then drops any product whose relation row exists but is not
            ' 'Si'. The other templates follow the same column layout. SelCtaCteFrom inner joins
            ' the account relation and adds act_grupo and act_serieCartola. SelCBSQL and
            ' SelCB1From match ProdCodBarra.CodBarra instead of the product id. SelNR1SQL matches
            ' relctacteprod.productoctacte. SelCBWhere and SelNRSQL only fetch the product id
            ' behind a barcode or a customer code.
            SelSQL = "SELECT p.Producto,  p.Glosa, p.TipoProducto, p.Vigente, p.Unidad, p.Decimales, " _
                     & "p.UnidadAlt, coalesce(p.DecimalesAlt,0) DecimalesAlt, coalesce(p.FactorAlt,0) FactorAlt, p.SERIE, p.LOTE, p.FECHAVCTO, p.CostoEstandar, " _
                     & "p.Costo, p.PrecioVenta, p.ValidaStock, p.Compuesto, $LPFIELD$  FACTOR1, FACTOR2, " _
                     & "FACTOR3, FACTOR4, FACTOR5, FACTOR6, FACTOR7, FACTOR8, FACTOR9, FACTOR10, " _
                     & "FACTOR11, FACTOR12, FACTOR13, FACTOR14, FACTOR15, FACTOR16, FACTOR17, FACTOR18, " _
                     & "FACTOR19, FACTOR20 ,1 as 'factorUB',p.unidad as 'UnidadCB', p.KitVirtual, p.mascara,p.stockminimo, $AUXFIELD$ p.costeable  " _
                     & "FROM PRODUCTO p left join  relctacteprod c on c.empresa = p.empresa and c.producto = p.producto and (c.ctacte = '$Ctactep$' or c.ctacte is null) $LPFROM$ $TPFROM$ " _
                     & "WHERE p.EMPRESA = '$EMPRESA$' " _
                     & "AND p.Producto = '$Producto$'     and (c.predeterminado = 'Si' or c.predeterminado is null)  $TPWHERE$ $LPWHERE$"
            'Busca por el Id del Producto en la Tabla Producto con Manejo de Cta Cte
            SelCtaCteFrom = "SELECT p.Producto, c.productoctacte, p.Glosa, p.TipoProducto, p.Vigente, p.Unidad, p.Decimales, " _
                          & "p.UnidadAlt, coalesce(p.DecimalesAlt,0) DecimalesAlt, coalesce(p.FactorAlt,0) FactorAlt, p.SERIE, p.LOTE, p.FECHAVCTO, p.CostoEstandar, " _
                          & "p.Costo, p.PrecioVenta, p.ValidaStock, p.Compuesto, $LPFIELD$  FACTOR1, FACTOR2, " _
                          & "FACTOR3, FACTOR4, FACTOR5, FACTOR6, FACTOR7, FACTOR8, FACTOR9, FACTOR10, " _
                          & "FACTOR11, FACTOR12, FACTOR13, FACTOR14, FACTOR15, FACTOR16, FACTOR17, FACTOR18, " _
                          & "FACTOR19, FACTOR20 ,1 as 'factorUB',p.unidad as 'UnidadCB', p.KitVirtual, p.mascara,p.stockminimo, p.act_grupo, p.act_serieCartola , $AUXFIELD$ p.costeable " _
                          & "FROM PRODUCTO p inner join relctacteprod c   on c.empresa = p.empresa and c.producto = p.producto and c.ctacte = '$Ctactep$'  $LPFROM$ $TPFROM$ " _
                          & "WHERE p.EMPRESA = '$EMPRESA$' " _
                          & "AND p.Producto = '$Producto$'   /* and (c.predeterminado = 'Si' or c.predeterminado is null )*/  $TPWHERE$ $LPWHERE$"

            'Busca por el Id del ProductoCod Barras en la Tabla Producto Codbarras, sin Manejo de Cta Cte
            SelCBSQL = "SELECT p.Producto, p.Glosa, p.TipoProducto, p.Vigente, p.Unidad, p.Decimales, " _
                     & "p.UnidadAlt, coalesce(p.DecimalesAlt,0) DecimalesAlt, coalesce(p.FactorAlt,0) FactorAlt, p.SERIE, p.LOTE, p.FECHAVCTO, p.CostoEstandar, " _
                     & "p.Costo, p.PrecioVenta, p.ValidaStock, p.Compuesto, $LPFIELD$ " _
                     & "FACTOR1, FACTOR2, " _
                     & "FACTOR3, FACTOR4, FACTOR5, FACTOR6, FACTOR7, FACTOR8, FACTOR9, FACTOR10, " _
                     & "FACTOR11, FACTOR12, FACTOR13, FACTOR14, FACTOR15, FACTOR16, FACTOR17, FACTOR18, " _
                     & "FACTOR19, FACTOR20, b.factorUB,b.unidad as 'UnidadCB', p.KitVirtual, p.mascara,p.stockminimo , $AUXFIELD$  p.costeable " _
                     & "FROM PRODUCTO p inner join ProdCodBarra b on p.Empresa = b.Empresa and p.Producto = b.Producto $LPFROM$ $TPFROM$  " _
                     & "WHERE b.EMPRESA = '$EMPRESA$' " _
                     & "AND b.CodBarra = '$Producto$'   $TPWHERE$ $LPWHERE$  "
            'Busca por el Id del ProductoCod Barras en la Tabla Producto Codbarras, con Manejo de Cta Cte
            SelCB1From = "SELECT p.Producto, p.Glosa, p.TipoProducto, p.Vigente, p.Unidad, p.Decimales, " _
                     & "p.UnidadAlt, coalesce(p.DecimalesAlt,0) DecimalesAlt,coalesce(p.FactorAlt,0) FactorAlt, p.SERIE, p.LOTE, p.FECHAVCTO, p.CostoEstandar, " _
                     & "p.Costo, p.PrecioVenta, p.ValidaStock, p.Compuesto, $LPFIELD$  " _
                     & "FACTOR1, FACTOR2, " _
                     & "FACTOR3, FACTOR4, FACTOR5, FACTOR6, FACTOR7, FACTOR8, FACTOR9, FACTOR10, " _
                     & "FACTOR11, FACTOR12, FACTOR13, FACTOR14, FACTOR15, FACTOR16, FACTOR17, FACTOR18, " _
                     & "FACTOR19, FACTOR20, b.factorUB,b.unidad as 'UnidadCB', p.KitVirtual, p.mascara,p.stockminimo , p.act_grupo, p.act_serieCartola , $AUXFIELD$ p.costeable " _
                     & " FROM PRODUCTO p inner join ProdCodBarra b   on p.Empresa = b.Empresa and p.Producto = b.Producto " _
                     & " inner join relctacteprod c  on p.Empresa = c.empresa and p.producto = c.producto and c.ctacte = '$Ctactep$'  $LPFROM$  $TPFROM$" _
                     & "WHERE b.EMPRESA = '$EMPRESA$' " _
                     & "AND b.CodBarra = '$Producto$'   $TPWHERE$ $LPWHERE$"

            'Busca el Id del Producto en la Tabla Producto si está definido en el CodBarras
            SelCBWhere = "Select Producto From ProdCodBarra " _
                       & "Where Empresa = '$EMPRESA$'  and CodBarra = '$Producto$' "

            'Busca por el Id del ProductoCtaCte en la Tabla Producto 
            SelNR1SQL = "SELECT p.Producto, p.Glosa, p.TipoProducto, p.Vigente, p.Unidad, p.Decimales, " _
                          & "p.UnidadAlt, coalesce(p.DecimalesAlt,0) DecimalesAlt , coalesce(p.FactorAlt,0) FactorAlt, p.SERIE, p.LOTE, p.FECHAVCTO, p.CostoEstandar, " _
                          & "p.Costo, b.precio as 'PrecioVenta', p.ValidaStock, p.Compuesto, $LPFIELD$ " _
                          & " FACTOR1, FACTOR2, " _
                          & "FACTOR3, FACTOR4, FACTOR5, FACTOR6, FACTOR7, FACTOR8, FACTOR9, FACTOR10, " _
                          & "FACTOR11, FACTOR12, FACTOR13, FACTOR14, FACTOR15, FACTOR16, FACTOR17, FACTOR18, " _
                          & "FACTOR19, FACTOR20,b.factor as 'factorUB',b.unidad as 'UnidadCB', p.KitVirtual, p.mascara,p.stockminimo , $AUXFIELD$ " _
                          & " p.costeable FROM PRODUCTO p inner join relctacteprod b  on p.Empresa = b.Empresa and p.Producto = b.Producto and b.ctacte = '$CtaCtep$'    $LPFROM$ $TPFROM$" _
                          & " WHERE b.EMPRESA = '$EMPRESA$' AND b.productoctacte = '$Producto$'   $TPWHERE$ $LPWHERE$ "

            'Busca el Id del Producto en la Tabla Producto si está definido en el ProductoCtaCte
            SelNRSQL = "Select top 1 Producto From relctacteprod Where Empresa = '$EMPRESA$'  and productoctacte = '$Producto$' "
        End If

        ' Option Compare Text makes Replace ignore case, which is what lets "$Empresa$" fill
        ' $EMPRESA$ and "$Ctactep$" fill $CtaCtep$. Placeholders missing from a template are
        ' simply left alone.
        SelSQL = Replace(SelSQL, "$TABLASAP$", "PRODUCTO" & Me.Documento.EmpresaSap)
        SelSQL = Replace(SelSQL, "$TPFROM$", sqlTP)
        SelSQL = Replace(SelSQL, "$TPWHERE$", whereTP)
        SelSQL = Replace(SelSQL, "$LPFIELD$", SelLPField)
        SelSQL = Replace(SelSQL, "$LPFROM$", SelLPFrom)
        SelSQL = Replace(SelSQL, "$LPWHERE$", SelLPWhere)
        SelSQL = Replace(SelSQL, "$AUXFIELD$", TD_ProdFields)
        SelSQL = Replace(SelSQL, "$Ctactep$", FuncGeneral.Vb2Sql(Me.Documento.IdCtacte, 8))
        SelSQL = Replace(SelSQL, "$Producto$", codProductoSql)
        SelSQL = Replace(SelSQL, "$Empresa$", Me.Documento.Empresa)
        SelSQL = Replace(SelSQL, "$TipoDocto$", Me.Documento.TipoDocto)
        ' ProdX has not been assigned yet, and a Nothing string equals "" in VB, so the price-list
        ' subquery filters on codProducto itself.
        SelSQL = Replace(SelSQL, "$ProductoX$", FuncGeneral.Vb2Sql(IIf(ProdX = "", codProducto, ProdX), 8))

        'Busca por el Id del Producto en la Tabla Producto con Manejo de Cta Cte
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$TPFROM$", sqlTP)
        ' This variant inner joins relctacteprod on the document's account, so only products
        ' related to that account match, without the predeterminado filter.
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$TPWHERE$", whereTP)
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$LPFIELD$", SelLPField)
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$LPFROM$", SelLPFrom)
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$LPWHERE$", SelLPWhere)
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$AUXFIELD$", TD_ProdFields)
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$Ctactep$", FuncGeneral.Vb2Sql(Me.Documento.IdCtacte, 8))
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$Producto$", codProductoSql)
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$Empresa$", Me.Documento.Empresa)
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$TipoDocto$", Me.Documento.TipoDocto)
        SelCtaCteFrom = Replace(SelCtaCteFrom, "$ProductoX$", FuncGeneral.Vb2Sql(IIf(ProdX = "", codProducto, ProdX), 8))

        'Busca por el Id del ProductoCodBarra en la Tabla Producto CodBarras, sin Manejo de Cta Cte 
        SelCBSQL = Replace(SelCBSQL, "$TPFROM$", sqlTP)
        ' $ProductoX$ is not filled here. It waits until the barcode has been resolved to a
        ' product id.
        SelCBSQL = Replace(SelCBSQL, "$TPWHERE$", whereTP)
        SelCBSQL = Replace(SelCBSQL, "$LPFIELD$", SelLPField)
        SelCBSQL = Replace(SelCBSQL, "$LPFROM$", SelLPFrom)
        SelCBSQL = Replace(SelCBSQL, "$LPWHERE$", SelLPWhere)
        SelCBSQL = Replace(SelCBSQL, "$AUXFIELD$", TD_ProdFields)
        SelCBSQL = Replace(SelCBSQL, "$Ctactep$", FuncGeneral.Vb2Sql(Me.Documento.IdCtacte, 8))
        SelCBSQL = Replace(SelCBSQL, "$Producto$", codProductoSql)
        SelCBSQL = Replace(SelCBSQL, "$Empresa$", Me.Documento.Empresa)
        SelCBSQL = Replace(SelCBSQL, "$TipoDocto$", Me.Documento.TipoDocto)

        'Busca por el Id del Producto si lo encuentra en la tabla ProductoCodBarras
        SelCBWhere = Replace(SelCBWhere, "$Producto$", codProductoSql)
        ' SelCBWhere only returns the product id for the barcode. Its result feeds ProdX for the
        ' price-list join, not the final data.
        SelCBWhere = Replace(SelCBWhere, "$Empresa$", Me.Documento.Empresa)
        SelCBWhere = Replace(SelCBWhere, "$TipoDocto$", Me.Documento.TipoDocto)

        'Busca por el Id del ProductoCodbarra en la tabla Producto CodBarras, con Manejo de Cta Cte 
        SelCB1From = Replace(SelCB1From, "$TPFROM$", sqlTP)
        ' Same as the barcode query, but also requires a relctacteprod row for the document's
        ' account.
        SelCB1From = Replace(SelCB1From, "$TPWHERE$", whereTP)
        SelCB1From = Replace(SelCB1From, "$LPFIELD$", SelLPField)
        SelCB1From = Replace(SelCB1From, "$LPFROM$", SelLPFrom)
        SelCB1From = Replace(SelCB1From, "$LPWHERE$", SelLPWhere)
        SelCB1From = Replace(SelCB1From, "$AUXFIELD$", TD_ProdFields)
        SelCB1From = Replace(SelCB1From, "$Ctactep$", FuncGeneral.Vb2Sql(Me.Documento.IdCtacte, 8))
        SelCB1From = Replace(SelCB1From, "$Producto$", codProductoSql)
        SelCB1From = Replace(SelCB1From, "$Empresa$", Me.Documento.Empresa)
        SelCB1From = Replace(SelCB1From, "$TipoDocto$", Me.Documento.TipoDocto)

        'Busca por el CtaCtepId del Producto en la Tabla RelCtaCteProducto 
        SelNR1SQL = Replace(SelNR1SQL, "$TPFROM$", sqlTP)
        ' In this query the price is relctacteprod.precio and the unit factor is
        ' relctacteprod.factor, both taken from the relation instead of from PRODUCTO.
        SelNR1SQL = Replace(SelNR1SQL, "$TPWHERE$", whereTP)
        SelNR1SQL = Replace(SelNR1SQL, "$LPFIELD$", SelLPField)
        SelNR1SQL = Replace(SelNR1SQL, "$LPFROM$", SelLPFrom)
        SelNR1SQL = Replace(SelNR1SQL, "$LPWHERE$", SelLPWhere)
        SelNR1SQL = Replace(SelNR1SQL, "$AUXFIELD$", TD_ProdFields)
        SelNR1SQL = Replace(SelNR1SQL, "$Producto$", codProductoSql)
        SelNR1SQL = Replace(SelNR1SQL, "$Empresa$", Me.Documento.Empresa)
        SelNR1SQL = Replace(SelNR1SQL, "$TipoDocto$", Me.Documento.TipoDocto)
        ' This query filters on the document's account in every case, whatever the flags say.
        SelNR1SQL = Replace(SelNR1SQL, "$Ctactep$", FuncGeneral.Vb2Sql(Me.Documento.IdCtacte, 8))

        'Busca por el CtaCtepId del Producto en la Tabla RelCtaCteProducto 
        SelNRSQL = Replace(SelNRSQL, "$Producto$", codProductoSql)
        ' Top 1 without ordering returns one product id even if the customer code appears in
        ' several relation rows.
        SelNRSQL = Replace(SelNRSQL, "$Empresa$", Me.Documento.Empresa)
        SelNRSQL = Replace(SelNRSQL, "$TipoDocto$", Me.Documento.TipoDocto)

        ' The account-specific query is used only when both flags are set, the document has an
        ' account, and it is not SAP. Otherwise the general query runs.
        If ManejaProdCtacte = True And appProductoXCtaCte = True And Not Me.Documento.IdCtacte = "" And Not Me.Documento.EsSap Then

            'Maneja por Cta Cte ProductoXCtaCte
            Rec = ConectarSQL(Me.Documento.ConexionGL, SelCtaCteFrom)
        Else

            ' No Maneja por Ctacte Producto Ctacte                                                                              
            Rec = ConectarSQL(Me.Documento.ConexionGL, SelSQL)
        End If

        ' A Nothing reader is taken as a failed command and ends in ReturnErr at the outer Else.
        If Not IsNothing(Rec) Then
            If Rec.Read Then
                'Esta Busqueda por ProductoId Directo se hace exitosa
                Call AsignarDatos(Rec, Producto)
                ' TipoCod tells the caller which kind of code matched. This path marks a direct
                ' product id.
                Producto.TipoCod = "Producto"
                Rec.Close()

                ValidaProductos = ReturnOk
                Exit Function
            Else
                Rec.Close()

                ' SAP documents have no barcode or customer-code fallback, so a miss on the direct
                ' lookup is final.
                If Me.Documento.EsSap Then
                    ValidaProductos = ReturnVac
                    Exit Function
                End If

                ' No lo encontró por ProductoId Directo
                Rec = ConectarSQL(Me.Documento.ConexionGL, SelCBWhere)

                ' If this lookup gives no reader or no row, ProdX stays empty and the price join
                ' keeps using codProducto.
                If Not IsNothing(Rec) Then
                    If Rec.Read Then
                        'Encontró el Id Producto en la Tabla ProductosCodBarra
                        'le quita el id de producto de cta cte
                        ProdX = FuncGeneral.Sql2Vb(Rec.Item("producto"), 8)
                        Rec.Close()
                    Else
                        Rec.Close()

                    End If
                End If

                ' For example, if code "7801234" is a barcode whose ProdCodBarra row names product
                ' "A100", the price subquery now looks up A100. The main query still matches
                ' CodBarra = '7801234'. Without this step, the subquery would search prices under
                ' the barcode and the LP columns would come back null.
                SelCBSQL = Replace(SelCBSQL, "$ProductoX$", FuncGeneral.Vb2Sql(IIf(ProdX = "", codProducto, ProdX), 8))
                SelCB1From = Replace(SelCB1From, "$ProductoX$", FuncGeneral.Vb2Sql(IIf(ProdX = "", codProducto, ProdX), 8))

                ' Same rule as the first choice without the SAP test, since SAP documents have
                ' already returned.
                If (ManejaProdCtacte = True) And (appProductoXCtaCte = True) And Not Me.Documento.IdCtacte = "" Then

                    'Maneja por Ctacte CodBarras o por ProductoXCtaCte
                    Rec = ConectarSQL(Me.Documento.ConexionGL, SelCB1From)
                Else

                    'No Maneja por Ctacte CodBarras
                    Rec = ConectarSQL(Me.Documento.ConexionGL, SelCBSQL)
                End If

                If Not IsNothing(Rec) Then
                    If Rec.Read Then
                        'Lo encontró por CodBarras
                        Call AsignarDatos(Rec, Producto)
                        ' Marks that the match came through a barcode rather than the product id.
                        Producto.TipoCod = "Codbarra"
                        Rec.Close()
                        ValidaProductos = ReturnOk
                        Exit Function
                    Else
                        Rec.Close()

                        'No lo encontró el CodBarras
                        Rec = ConectarSQL(Me.Documento.ConexionGL, SelNRSQL)

                        ' A miss here leaves ProdX as set by the barcode lookup, or empty if that
                        ' lookup also missed.
                        If Not IsNothing(Rec) Then
                            If Rec.Read Then
                                ' Encontró el ProductoCtacetId en la Tabla ProductoCtaCte
                                'le quita el id de producto de cta cte
                                ProdX = FuncGeneral.Sql2Vb(Rec.Item("producto"), 8)
                                Rec.Close()
                            Else
                                Rec.Close()
                            End If
                        End If

                        ' Filled only now, so the price-list subquery uses the product id resolved
                        ' from relctacteprod.
                        SelNR1SQL = Replace(SelNR1SQL, "$ProductoX$", FuncGeneral.Vb2Sql(IIf(ProdX = "", codProducto, ProdX), 8))

                        'No Encuentra Producto sin Manejo de Cta Cte o con Manejo de Ctactep y el Ctactep
                        Rec = ConectarSQL(Me.Documento.ConexionGL, SelNR1SQL)

                        If Not IsNothing(Rec) Then
                            If Rec.Read Then
                                'Lo encontró con ProductoIdctacte
                                Call AsignarDatos(Rec, Producto)
                                ' This path does not assign TipoCod, so Producto keeps whatever
                                ' value it had before the call.
                                Rec.Close()
                                ValidaProductos = ReturnOk
                                Exit Function
                            Else
                                Rec.Close()
                                ' All three strategies missed, so the code is reported as unknown
                                ' rather than as an error.
                                ValidaProductos = ReturnVac
                                Exit Function
                            End If
                        Else
                            'Falló la ejecución del Comando.
                            ValidaProductos = ReturnErr
                        End If
                    End If
                Else
                    ' The barcode query gave no reader, so the search stops without trying the
                    ' customer code.
                    ValidaProductos = ReturnErr
                    Exit Function
                End If
            End If
        Else
            ' The first product query gave no reader, so no fallback is tried.
            ValidaProductos = ReturnErr
        End If
    End Function

End Class
