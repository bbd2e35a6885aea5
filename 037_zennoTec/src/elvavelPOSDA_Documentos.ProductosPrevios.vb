Option Compare Text
Imports System.Text
Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Reads the still-open lines of an origin document, picked by tipodocto and correlativo,
    ''' together with its header, product and optional price-list data, so they can be carried into
    ''' the current Documento. The rows are left in ReturnDS and the result is ReturnOk, ReturnVac
    ''' or ReturnErr.
    ''' </summary>
    Public Function LoadProductosPrevios(ByVal tipodocto As String, ByVal numero As String, ByVal correlativo As String, ByVal CurtipoOrigenLP As Boolean, ByVal AceptaPrecio As Boolean, ByVal idlistaprecedente As String, ByVal TD_ProdFields As String, ByVal TD_AuxFields As String) As Char
        Dim Vsql As New welreLix.VSQL
        Dim ReadRec As DataSet
        Dim LPxProducto As String
        Dim LPrecio As String
        Dim LPMoneda As String
        Dim LPMaxDesc As String
        Dim LPFrom As String
        Dim tableD As String
        Dim tableH As String
        Dim Agrupacion As String
        Dim vstring As New StringBuilder

        ReadRec = New DataSet
        ' Agrupacion is a String holding False, which converts to Boolean False in each IIf below.
        ' The query therefore takes the per-line branches: Secuencia and Linea as stored, per-row
        ' Saldo and MontoAsignado, the line's own Serie, no serial filter, and ORDER BY d.Linea.
        Agrupacion = False

        ' The header and detail placeholders are both filled from this single choice, so header
        ' and lines always come from the same family of tables.
        If Documento.EsSap = True Then
            tableH = "SAPDOCUMENTO"
            tableD = "SAPDOCUMENTOD"
        Else
            tableH = "DOCUMENTO"
            tableD = "DOCUMENTOD"
        End If
        ' The query runs on Documento.ConexionGL within Trans.
        Vsql.Open(Documento.ConexionGL, Trans)
        Vsql.ClearParameter()

        vstring.Remove(0, vstring.Length)
        ' The template is completed by plain Replace calls below, and every $...$ token must be
        ' filled before the SQL runs. Saldo is the quantity still unassigned: Cantidad 10 with
        ' CantidadAsignada 4 gives 6. MontoAsignado is the remaining subtotal: 1000 minus an
        ' assigned 400 gives 600. d.Secuencia >= 0 drops lines with a negative sequence. The
        ' TipoDocumentoProd join keeps only products whose type has a row for the destination
        ' document type.
        LPrecio = "SELECT d.tipodocto,h.numero,h.correlativo, " & vbCrLf & _
                        IIf(Agrupacion, "Min(d.Secuencia) Secuencia, Min(d.Linea) Linea, ", "d.Secuencia, d.Linea,") & " d.Producto, d.UnidadIngreso, " & vbCrLf & _
                    "$Precio$, d.Impuesto, d.PorcentajeDR, d.PorcentajeDR2, d.PorcentajeDR3, d.PorcentajeDR4, d.PorcentajeDR5 , " & _
                        IIf(Agrupacion, "Sum(d.Cantidad - d.CantidadAsignada)", "(d.Cantidad - d.CantidadAsignada)") & " Saldo, $Costo$, " & vbCrLf & _
                        IIf(Agrupacion, "'' Serie", "d.Serie") & ", d.Lote, d.FechaVcto, d.FechaEntrega, d.CentroCosto, d.Proceso, d.Cantidad, d.Nivel, d.SecciaProceso, d.Comentario, d.Neto, " & vbCrLf & _
                    "h.Moneda, h.Paridad, d.Cuenta, d.serieprint, " & _
                    "p.Glosa Descripcion, p.tipoproducto TipoProducto ,p.unidad Prod_Unidad, p.decimales Prod_Decimales, p.CostoEstandar Prod_CostoEstandar, p.Costo Prod_Costo, p.PrecioVenta Prod_PrecioVenta, " & vbCrLf & _
                    "p.unidadAlt Prod_UnidadAlt, p.FactorAlt  Prod_FactorAlt, p.DecimalesAlt Prod_DecimalesAlt, " & vbCrLf & _
                    "p.serie Prod_Serie, p.lote Prod_Lote, p.fechaVcto Prod_FechaVcto, p.ValidaStock Prod_ValidaStock, d.Bodega Bodega, d.Ubicacion Ubicacion, $LPFIELD$  " & vbCrLf & _
                    "p.Factor1, p.Factor2, p.Factor3, p.Factor4, p.Factor5, " & vbCrLf & _
                    "p.Factor6 , p.Factor7, p.Factor8, p.Factor9, p.Factor10, " & vbCrLf & _
                    "p.Factor11, p.Factor12, p.Factor13, p.Factor14, p.Factor15, " & vbCrLf & _
                    "p.Factor16 , p.Factor17, p.Factor18, p.Factor19, p.Factor20, p.KitVirtual, p.mascara , h.fecha FechaO , h.fechavcto FechaVctoO, $AUXFIELD$  " & vbCrLf & _
                    " d.Analisis1 , d.Analisis2, d.Analisis3, d.Analisis4, d.Analisis5, d.Analisis6, d.Analisis7 , d.Analisis8 , d.Analisis9, d.Analisis10 " & vbCrLf & _
                    ",d.Analisis11 , d.Analisis12, d.Analisis13, d.Analisis14, d.Analisis15, d.Analisis16, d.Analisis17 , d.Analisis18 , d.Analisis19, d.Analisis20 " & _
                    ",d.PrecioListaP, d.cantidadIngreso, d.Unimeddynamic , d.prodalias" & _
                    ",d.SerieDestino, D.LoteDestino, coalesce(D.FechaVigenciaLP,'01/01/1900') FechaVigenciaLP , p.costeable, " & _
                        IIf(Agrupacion, "Sum(d.subtotal - coalesce(d.montoAsignado,0))", "(d.subtotal - coalesce(d.MontoAsignado,0))") & " MontoAsignado  , d.precioIngreso $TipDoctoSELECT$ $SelectTipoDocto$ " & vbCrLf & _
                    "FROM $TABLA$ h, Producto p, TipoDocumentoProd x , $TABLAD$ d $LPFROM$ $TipDoctoFROM$ $FromTipoDocto$ " & vbCrLf & _
                    "WHERE d.Empresa = '$Empresa$' and d.TipoDocto = '$TipoDoctoOrigen$' and d.Correlativo = $CorrelativoOrigen$ " & vbCrLf & _
                    "and d.Secuencia >= 0 " & vbCrLf & _
                    "and h.Empresa = '$Empresa$' and h.TipoDocto = '$TipoDoctoOrigen$' and h.Correlativo = $CorrelativoOrigen$ " & vbCrLf & _
                    "and p.Empresa = d.empresa and p.Producto = d.Producto " & vbCrLf & _
                    "and x.Empresa = d.Empresa and x.TipoProducto = p.TipoProducto and x.TipoDocto = '$TipoDoctoDestino$' $TipDoctoWHERE$ $WhereTipoDocto$ " & vbCrLf & _
                        IIf(Agrupacion, " and p.serie = 'S'", "") & " $LPWHERE$  " & _
                    "$GroupBy$ " & IIf(Agrupacion, "", "ORDER BY d.Linea ")

        ' With a price list, the list columns come from one of two joins, chosen by
        ' CurtipoOrigenLP together with AceptaPrecio.
        If Curtipodocto.ListaPrecio Then

            ' For each product, the subquery takes the ListaPrecioD row with the latest
            ' FechaVigencia not after the document date. For example, rows valid from day 10 and
            ' day 20 with a document dated day 15 yield the day-10 row.
            LPxProducto = " left join ( Select a.empresa, a.producto, a.idlisprecio,a.Valor , a.Moneda , a.PorcMaxDesc , a.PorcMaxDesc1 ,a.PorcMaxDesc2 ,a.PorcMaxDesc3 ,a.PorcMaxDesc4 ,a.PorcMaxDesc5 , a.Intervalo , a.PorcentajeInt , " & _
                         " a.Cantidad , a.Tipo , a.ValorC , a.FechaVigencia  from listapreciod a where a.empresa = '$EMPRESA$' and a.idlisprecio = $IDLISPRECIO$ " & _
                          " and  a.fechavigencia = ( SELECT MAX(x.fechavigencia) FROM listapreciod x WHERE x.empresa = a.empresa AND x.idlisprecio = a.idlisprecio AND " & _
                         " x.producto = a.producto AND x.fechavigencia <= '$FechaDoc$' ) ) Lp " & _
                          " on d.Empresa = lp.Empresa and d.Producto = lp.Producto and $IDLISPRECIO$ = lp.IdLisPrecio " & IIf(CurtipoOrigenLP And AceptaPrecio, " and d.FechaVigenciaLp = lp.FechaVigencia ", "")

            ' When both flags hold, this direct join is used and requires d.FechaVigenciaLp to
            ' equal the list version's date, so each origin line keeps the exact price version it
            ' was priced with.
            LPFrom = " left join ListaPrecioD lp  on d.Empresa = lp.Empresa and d.Producto = lp.Producto and $IDLISPRECIO$ = lp.IdLisPrecio " & IIf(CurtipoOrigenLP And AceptaPrecio, " and d.FechaVigenciaLp = lp.FechaVigencia ", "")

            ' LPMaxDesc ends with a comma because $LPFIELD$ is followed directly by p.Factor1.
            ' LPPrecio is the list value minus the line's assigned amount.
            LPMaxDesc = "(lp.Valor - d.MontoAsignado) LPPrecio, lp.Moneda LPMoneda, lp.PorcMaxDesc LPMaxDesc,lp.PorcMaxDesc1 LPMaxDesc1,lp.PorcMaxDesc2 LPMaxDesc2,lp.PorcMaxDesc3 LPMaxDesc3,lp.PorcMaxDesc4 LPMaxDesc4, lp.PorcMaxDesc5 LPMaxDesc5,"
            LPMaxDesc = LPMaxDesc + "lp.Intervalo Intervalo, Lp.PorcentajeInt PorIntervalo,  Lp.Cantidad CantidadVol, Lp.Tipo TipoVol, Lp.ValorC ValorCVol, Lp.FechaVigencia FechaVigenciaLP, "

            LPMoneda = "lp.Valor, lp.Moneda, lp.PorcMaxDesc, lp.PorcMaxDesc1,lp.PorcMaxDesc2,lp.PorcMaxDesc3,lp.PorcMaxDesc4,lp.PorcMaxDesc5,lp.Intervalo, Lp.PorcentajeInt, Lp.Cantidad, Lp.Tipo, Lp.ValorC,  Lp.FechaVigencia, "

            LPrecio = Replace(LPrecio, "$LPFIELD$", FuncGeneral.Vb2Sql(LPMaxDesc, 8))
            ' The join text is inserted before $IDLISPRECIO$ and $FechaDoc$ are replaced, because
            ' those tokens live inside it; reversing the order would leave them unfilled. The list
            ' id is idlistaprecedente when both flags hold, otherwise Documento.ListaPrecioID.
            LPrecio = Replace(LPrecio, "$LPFROM$", IIf(CurtipoOrigenLP And AceptaPrecio, LPFrom, LPxProducto))
            LPrecio = Replace(LPrecio, "$LPWHERE$", "")
            LPrecio = Replace(LPrecio, "$IDLISPRECIO$", IIf(CurtipoOrigenLP And AceptaPrecio, FuncGeneral.Vb2Sql(idlistaprecedente, 20), FuncGeneral.Vb2Sql(Documento.ListaPrecioID, 20)))
            LPrecio = Replace(LPrecio, "$FechaDoc$", FuncGeneral.Vb2Sql(Documento.Fecha, 7))
        Else
            ' Without a price list, constants under the same aliases keep the column set
            ' unchanged, with zero amounts and empty currency and type.
            LPrecio = Replace(LPrecio, "$LPFIELD$", "0 LPPrecio, '' LPMoneda, 0 LPMaxDesc, 0 LPMaxDesc1,0 LPMaxDesc2,0 LPMaxDesc3,0 LPMaxDesc4,0 LPMaxDesc5,0 Intervalo, 0 PorIntervalo, 0 CantidadVol, '' TipoVol, 0 ValorCVol, ")
            LPrecio = Replace(LPrecio, "$LPFROM$", "")
            LPrecio = Replace(LPrecio, "$LPWHERE$", "")
        End If

        LPrecio = Replace(LPrecio, "$TABLA$", tableH)

        LPrecio = Replace(LPrecio, "$TABLAD$", tableD)
        ' The two field lists are inserted verbatim, directly before d.Analisis1, so any non-empty
        ' text here must end with a comma.
        LPrecio = Replace(LPrecio, "$AUXFIELD$", TD_ProdFields + TD_AuxFields)
        LPrecio = Replace(LPrecio, "$GroupBy$", "")
        LPrecio = Replace(LPrecio, "$Costo$", " d.Costo ")
        LPrecio = Replace(LPrecio, "$Precio$", " (d.Precio - d.montoAsignado) Precio ")
        ' Under Option Compare Text, Replace matches case-insensitively, so this also fills the
        ' $EMPRESA$ token inside the price-list subquery.
        LPrecio = Replace(LPrecio, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
        LPrecio = Replace(LPrecio, "$TipoDoctoOrigen$", FuncGeneral.Vb2Sql(tipodocto, 8))
        LPrecio = Replace(LPrecio, "$CorrelativoOrigen$", FuncGeneral.Vb2Sql(correlativo, 5))
        LPrecio = Replace(LPrecio, "$TipoDoctoDestino$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))

        ' For a non-valued destination type, the origin type's TipoDocumento row supplies
        ' tipoporcentajedr1 to 5. The FROM, SELECT and WHERE replacements must agree, or td would
        ' be an unjoined table.
        LPrecio = Replace(LPrecio, "$TipDoctoFROM$", IIf(Curtipodocto.Valorizado = False, " ,TipoDocumento td ", ""))
        LPrecio = Replace(LPrecio, "$TipDoctoSELECT$", IIf(Curtipodocto.Valorizado = False, ", td.tipoporcentajedr1, td.tipoporcentajedr2,td.tipoporcentajedr3, td.tipoporcentajedr4,td.tipoporcentajedr5 ", ""))
        LPrecio = Replace(LPrecio, "$TipDoctoWHERE$", IIf(Curtipodocto.Valorizado = False, " and td.tipodocto = d.tipodocto and td.empresa = d.empresa ", ""))
        LPrecio = Replace(LPrecio, "$TipDoctoGroup$", IIf(Curtipodocto.Valorizado = False, ", td.tipoporcentajedr1, td.tipoporcentajedr2,td.tipoporcentajedr3, td.tipoporcentajedr4,td.tipoporcentajedr5 ", ""))

        ' DetalleSimple likewise joins td2 on the origin type to expose its Detallesimple flag,
        ' again through three matching replacements.
        LPrecio = Replace(LPrecio, "$FromTipoDocto$", IIf(Curtipodocto.DetalleSimple = True, " ,TipoDocumento td2 ", ""))

        LPrecio = Replace(LPrecio, "$SelectTipoDocto$", IIf(Curtipodocto.DetalleSimple = True, ", td2.Detallesimple ", ""))

        LPrecio = Replace(LPrecio, "$WhereTipoDocto$", IIf(Curtipodocto.DetalleSimple = True, " and td2.tipodocto = d.tipodocto and td2.empresa = d.empresa ", ""))


        vstring.Append(LPrecio)
        Vsql.tSql = vstring.ToString
        ReadRec = Vsql.GetDataSet


        ' When GetDataSet returns Nothing, the result is ReturnErr and ReturnDS is cleared. A data
        ' set with no rows is still handed over in ReturnDS, with ReturnVac.
        If Not IsNothing(ReadRec) Then
            If ReadRec.Tables(0).Rows.Count > 0 Then
                ReturnDS = ReadRec
                Return ReturnOk
            Else
                ReturnDS = ReadRec
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr
        End If
    End Function

End Class
