' Fills one document detail record from an XML node by reading each child element through an XPath
' expression held in a class member. Text fields are copied as found. Empty text becomes 0 for the
' amount, factor and counter fields and becomes the date string 01/01/1900 for the five date
' fields. All reads run in a fixed order inside one Try, so the first missing node or value that
' cannot be converted stops the rest and leaves the record partly filled. The method returns 1
' when the last read completes; otherwise it appends a message to the shared MensajeProceso text,
' built from the failing field's XPath member and the line's correlative, and returns 2.
Partial Public Class InyectaDocumento_Core


    ''' <summary>
    ''' Función que arma el detalle de un documento
    ''' </summary>
    ''' <param name="oGen_DocumentoD">Donde se almacenará el detalle del documento</param>
    ''' <param name="XNode">Datos a extraer del XML</param>
    ''' <returns>Error</returns>
    ''' <remarks>Si retorna 1, no hubo error.</remarks>
    Private Function ArmaDetalle(ByRef oGen_DocumentoD As DraviFen.Comercial.TDocumentoDetalle _
                               , ByVal XNode As System.Xml.XmlNode) As Integer

        ' TipoDocto and Correlativo are copied as raw text with no empty default.
        ' Holds the XPath member of the field being read, so the Catch can name the field that
        ' failed. It is set on the same line just before each read. A new field must set it first,
        ' or its failure would be reported under the previous field's name.
        Dim tag As String
        ' Every read below sits in this single Try, and the first exception skips all the fields
        ' after it. A field's place in the list therefore decides whether it still gets filled
        ' when an earlier field fails.
        Try
            ' SelectSingleNode returns Nothing when the XPath matches no node, and reading
            ' InnerText from Nothing throws. A missing element is therefore an error for every
            ' field, including the text fields that have no default, while an element that is
            ' present but empty is accepted. This code does no trimming or validation of the text.
            tag = Me.DTipoDocto : oGen_DocumentoD.TipoDocto = XNode.SelectSingleNode(Me.DTipoDocto).InnerText
            ' The Catch reads this same node again to label the error, so a failure at this step
            ' is reported under this field's own tag.
            tag = Me.DCorrelativo : oGen_DocumentoD.Correlativo = XNode.SelectSingleNode(Me.DCorrelativo).InnerText
            ' Putting the tag assignment on its own line keeps the same order as the one-line
            ' form: the name is recorded before the read that might throw.
            tag = Me.DSecuencia
            ' Secuencia, Linea and Producto get no empty default. Empty text is handed to the
            ' property unchanged, so whether it is accepted depends on the property's type, and a
            ' rejection throws into the Catch.
            oGen_DocumentoD.Secuencia = XNode.SelectSingleNode(Me.DSecuencia).InnerText
            tag = DLinea : oGen_DocumentoD.Linea = XNode.SelectSingleNode(Me.DLinea).InnerText
            tag = DProducto : oGen_DocumentoD.Producto = XNode.SelectSingleNode(Me.DProducto).InnerText
            ' IIf evaluates all three of its arguments before it chooses, so SelectSingleNode runs
            ' twice, and a missing node throws on the first call. With text "" the result is 0.
            ' With text "3.5" the result is the string "3.5", returned as Object and converted
            ' when it is assigned to Cantidad. Text that the property's type cannot take throws at
            ' that point and is reported under DCantidad.
            tag = DCantidad : oGen_DocumentoD.Cantidad = IIf(XNode.SelectSingleNode(Me.DCantidad).InnerText = "", 0, XNode.SelectSingleNode(Me.DCantidad).InnerText)
            tag = DPrecio : oGen_DocumentoD.Precio = IIf(XNode.SelectSingleNode(Me.DPrecio).InnerText = "", 0, XNode.SelectSingleNode(Me.DPrecio).InnerText)
            tag = DPorcentajeDR : oGen_DocumentoD.PorcentajeDr = IIf(XNode.SelectSingleNode(Me.DPorcentajeDR).InnerText = "", 0, XNode.SelectSingleNode(Me.DPorcentajeDR).InnerText)
            tag = DSubTotal : oGen_DocumentoD.SubTotal = IIf(XNode.SelectSingleNode(Me.DSubTotal).InnerText = "", 0, XNode.SelectSingleNode(Me.DSubTotal).InnerText)
            tag = DImpuesto : oGen_DocumentoD.Impuesto = IIf(XNode.SelectSingleNode(Me.DImpuesto).InnerText = "", 0, XNode.SelectSingleNode(Me.DImpuesto).InnerText)
            tag = DNeto : oGen_DocumentoD.Neto = IIf(XNode.SelectSingleNode(Me.DNeto).InnerText = "", 0, XNode.SelectSingleNode(Me.DNeto).InnerText)
            tag = DDRGlobal : oGen_DocumentoD.DRGlobal = IIf(XNode.SelectSingleNode(Me.DDRGlobal).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal).InnerText)
            tag = DCosto : oGen_DocumentoD.Costo = IIf(XNode.SelectSingleNode(Me.DCosto).InnerText = "", 0, XNode.SelectSingleNode(Me.DCosto).InnerText)
            tag = DTotal : oGen_DocumentoD.Total = IIf(XNode.SelectSingleNode(Me.DTotal).InnerText = "", 0, XNode.SelectSingleNode(Me.DTotal).InnerText)
            tag = DPrecioAjustado : oGen_DocumentoD.PrecioAjustado = IIf(XNode.SelectSingleNode(Me.DPrecioAjustado).InnerText = "", 0, XNode.SelectSingleNode(Me.DPrecioAjustado).InnerText)
            ' UnidadIngreso sits among the Ingreso amounts but gets no 0 default, so empty text
            ' goes to the property as an empty string.
            tag = DUnidadIngreso : oGen_DocumentoD.UnidadIngreso = XNode.SelectSingleNode(Me.DUnidadIngreso).InnerText
            tag = DCantidadIngreso : oGen_DocumentoD.CantidadIngreso = IIf(XNode.SelectSingleNode(Me.DCantidadIngreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DCantidadIngreso).InnerText)
            tag = DPrecioIngreso : oGen_DocumentoD.PrecioIngreso = IIf(XNode.SelectSingleNode(Me.DPrecioIngreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DPrecioIngreso).InnerText)
            tag = DSubTotalIngreso : oGen_DocumentoD.SubTotalIngreso = IIf(XNode.SelectSingleNode(Me.DSubTotalIngreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DSubTotalIngreso).InnerText)
            tag = DImpuestoIngreso : oGen_DocumentoD.ImpuestoIngreso = IIf(XNode.SelectSingleNode(Me.DImpuestoIngreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DImpuestoIngreso).InnerText)
            tag = DNetoIngreso : oGen_DocumentoD.NetoIngreso = IIf(XNode.SelectSingleNode(Me.DNetoIngreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DNetoIngreso).InnerText)
            tag = DDRGlobalIngreso : oGen_DocumentoD.DRGlobalIngreso = IIf(XNode.SelectSingleNode(Me.DDRGlobalIngreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobalIngreso).InnerText)
            tag = DTotalIngreso : oGen_DocumentoD.TotalIngreso = IIf(XNode.SelectSingleNode(Me.DTotalIngreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DTotalIngreso).InnerText)
            tag = DSerie : oGen_DocumentoD.Serie = XNode.SelectSingleNode(Me.DSerie).InnerText
            tag = DLote : oGen_DocumentoD.Lote = XNode.SelectSingleNode(Me.DLote).InnerText
            ' Date fields get the string 01/01/1900 instead of 0 when empty. That string goes
            ' through the same runtime conversion as any text read from the node, so a non-empty
            ' date must also be in a form the property accepts.
            tag = DFechaVcto : oGen_DocumentoD.FechaVcto = IIf(XNode.SelectSingleNode(Me.DFechaVcto).InnerText = "", "01/01/1900", XNode.SelectSingleNode(Me.DFechaVcto).InnerText)
            ' TipoDoctoOrigen is copied raw while CorrelativoOrigen and SecuenciaOrigen below
            ' default to 0, so an empty origin type stays empty but empty origin numbers become 0.
            tag = DTipoDoctoOrigen : oGen_DocumentoD.TipoDoctoOrigen = XNode.SelectSingleNode(Me.DTipoDoctoOrigen).InnerText
            tag = DCorrelativoOrigen : oGen_DocumentoD.CorrelativoOrigen = IIf(XNode.SelectSingleNode(Me.DCorrelativoOrigen).InnerText = "", 0, XNode.SelectSingleNode(Me.DCorrelativoOrigen).InnerText)
            tag = DSecuenciaOrigen : oGen_DocumentoD.SecuenciaOrigen = IIf(XNode.SelectSingleNode(Me.DSecuenciaOrigen).InnerText = "", 0, XNode.SelectSingleNode(Me.DSecuenciaOrigen).InnerText)
            tag = DBodega : oGen_DocumentoD.Bodega = XNode.SelectSingleNode(Me.DBodega).InnerText
            tag = DCentroCosto : oGen_DocumentoD.CentroCosto = XNode.SelectSingleNode(Me.DCentroCosto).InnerText
            tag = DProceso : oGen_DocumentoD.Proceso = XNode.SelectSingleNode(Me.DProceso).InnerText
            tag = DFactorInventario : oGen_DocumentoD.FactorInventario = IIf(XNode.SelectSingleNode(Me.DFactorInventario).InnerText = "", 0, XNode.SelectSingleNode(Me.DFactorInventario).InnerText)
            tag = DFactorInvProyectado : oGen_DocumentoD.FactorInvProyectado = IIf(XNode.SelectSingleNode(Me.DFactorInvProyectado).InnerText = "", 0, XNode.SelectSingleNode(Me.DFactorInvProyectado).InnerText)
            ' FechaEntrega uses the same 01/01/1900 default, as do Fecha and FechaModif further
            ' down.
            tag = DFechaEntrega : oGen_DocumentoD.FechaEntrega = IIf(XNode.SelectSingleNode(Me.DFechaEntrega).InnerText = "", "01/01/1900", XNode.SelectSingleNode(Me.DFechaEntrega).InnerText)
            tag = DCantidadAsignada : oGen_DocumentoD.CantidadAsignada = IIf(XNode.SelectSingleNode(Me.DCantidadAsignada).InnerText = "", 0, XNode.SelectSingleNode(Me.DCantidadAsignada).InnerText)
            tag = DFecha : oGen_DocumentoD.Fecha = IIf(XNode.SelectSingleNode(Me.DFecha).InnerText = "", "01/01/1900", XNode.SelectSingleNode(Me.DFecha).InnerText)
            tag = DNivel : oGen_DocumentoD.Nivel = IIf(XNode.SelectSingleNode(Me.DNivel).InnerText = "", 0, XNode.SelectSingleNode(Me.DNivel).InnerText)
            tag = DSecciaProceso : oGen_DocumentoD.SecciaProceso = IIf(XNode.SelectSingleNode(Me.DSecciaProceso).InnerText = "", 0, XNode.SelectSingleNode(Me.DSecciaProceso).InnerText)
            tag = DComentario : oGen_DocumentoD.Comentario = XNode.SelectSingleNode(Me.DComentario).InnerText
            ' Vigente has no default, so an empty node gives the property an empty string.
            tag = DVigente : oGen_DocumentoD.Vigente = XNode.SelectSingleNode(Me.DVigente).InnerText
            tag = DFechaModif : oGen_DocumentoD.FechaModif = IIf(XNode.SelectSingleNode(Me.DFechaModif).InnerText = "", "01/01/1900", XNode.SelectSingleNode(Me.DFechaModif).InnerText)
            ' Twenty AUX_VALOR reads follow, and then twenty VALOR reads. None of the forty has a
            ' default, so each node must exist but may be empty.
            tag = DAUX_VALOR1 : oGen_DocumentoD.AUX_VALOR1 = XNode.SelectSingleNode(Me.DAUX_VALOR1).InnerText
            tag = DAUX_VALOR2 : oGen_DocumentoD.AUX_VALOR2 = XNode.SelectSingleNode(Me.DAUX_VALOR2).InnerText
            tag = DAUX_VALOR3 : oGen_DocumentoD.AUX_VALOR3 = XNode.SelectSingleNode(Me.DAUX_VALOR3).InnerText
            tag = DAUX_VALOR4 : oGen_DocumentoD.AUX_VALOR4 = XNode.SelectSingleNode(Me.DAUX_VALOR4).InnerText
            tag = DAUX_VALOR5 : oGen_DocumentoD.AUX_VALOR5 = XNode.SelectSingleNode(Me.DAUX_VALOR5).InnerText
            tag = DAUX_VALOR6 : oGen_DocumentoD.AUX_VALOR6 = XNode.SelectSingleNode(Me.DAUX_VALOR6).InnerText
            tag = DAUX_VALOR7 : oGen_DocumentoD.AUX_VALOR7 = XNode.SelectSingleNode(Me.DAUX_VALOR7).InnerText
            tag = DAUX_VALOR8 : oGen_DocumentoD.AUX_VALOR8 = XNode.SelectSingleNode(Me.DAUX_VALOR8).InnerText
            tag = DAUX_VALOR9 : oGen_DocumentoD.AUX_VALOR9 = XNode.SelectSingleNode(Me.DAUX_VALOR9).InnerText
            tag = DAUX_VALOR10 : oGen_DocumentoD.AUX_VALOR10 = XNode.SelectSingleNode(Me.DAUX_VALOR10).InnerText
            tag = DAUX_VALOR11 : oGen_DocumentoD.AUX_VALOR11 = XNode.SelectSingleNode(Me.DAUX_VALOR11).InnerText
            tag = DAUX_VALOR12 : oGen_DocumentoD.AUX_VALOR12 = XNode.SelectSingleNode(Me.DAUX_VALOR12).InnerText
            tag = DAUX_VALOR13 : oGen_DocumentoD.AUX_VALOR13 = XNode.SelectSingleNode(Me.DAUX_VALOR13).InnerText
            tag = DAUX_VALOR14 : oGen_DocumentoD.AUX_VALOR14 = XNode.SelectSingleNode(Me.DAUX_VALOR14).InnerText
            tag = DAUX_VALOR15 : oGen_DocumentoD.AUX_VALOR15 = XNode.SelectSingleNode(Me.DAUX_VALOR15).InnerText
            tag = DAUX_VALOR16 : oGen_DocumentoD.AUX_VALOR16 = XNode.SelectSingleNode(Me.DAUX_VALOR16).InnerText
            tag = DAUX_VALOR17 : oGen_DocumentoD.AUX_VALOR17 = XNode.SelectSingleNode(Me.DAUX_VALOR17).InnerText
            tag = DAUX_VALOR18 : oGen_DocumentoD.AUX_VALOR18 = XNode.SelectSingleNode(Me.DAUX_VALOR18).InnerText
            tag = DAUX_VALOR19 : oGen_DocumentoD.AUX_VALOR19 = XNode.SelectSingleNode(Me.DAUX_VALOR19).InnerText
            tag = DAUX_VALOR20 : oGen_DocumentoD.AUX_VALOR20 = XNode.SelectSingleNode(Me.DAUX_VALOR20).InnerText
            tag = DVALOR1 : oGen_DocumentoD.VALOR1 = XNode.SelectSingleNode(Me.DVALOR1).InnerText
            tag = DVALOR2 : oGen_DocumentoD.VALOR2 = XNode.SelectSingleNode(Me.DVALOR2).InnerText
            tag = DVALOR3 : oGen_DocumentoD.VALOR3 = XNode.SelectSingleNode(Me.DVALOR3).InnerText
            tag = DVALOR4 : oGen_DocumentoD.VALOR4 = XNode.SelectSingleNode(Me.DVALOR4).InnerText
            tag = DVALOR5 : oGen_DocumentoD.VALOR5 = XNode.SelectSingleNode(Me.DVALOR5).InnerText
            tag = DVALOR6 : oGen_DocumentoD.VALOR6 = XNode.SelectSingleNode(Me.DVALOR6).InnerText
            tag = DVALOR7 : oGen_DocumentoD.VALOR7 = XNode.SelectSingleNode(Me.DVALOR7).InnerText
            tag = DVALOR8 : oGen_DocumentoD.VALOR8 = XNode.SelectSingleNode(Me.DVALOR8).InnerText
            tag = DVALOR9 : oGen_DocumentoD.VALOR9 = XNode.SelectSingleNode(Me.DVALOR9).InnerText
            tag = DVALOR10 : oGen_DocumentoD.VALOR10 = XNode.SelectSingleNode(Me.DVALOR10).InnerText
            tag = DVALOR11 : oGen_DocumentoD.VALOR11 = XNode.SelectSingleNode(Me.DVALOR11).InnerText
            tag = DVALOR12 : oGen_DocumentoD.VALOR12 = XNode.SelectSingleNode(Me.DVALOR12).InnerText
            tag = DVALOR13 : oGen_DocumentoD.VALOR13 = XNode.SelectSingleNode(Me.DVALOR13).InnerText
            tag = DVALOR14 : oGen_DocumentoD.VALOR14 = XNode.SelectSingleNode(Me.DVALOR14).InnerText
            tag = DVALOR15 : oGen_DocumentoD.VALOR15 = XNode.SelectSingleNode(Me.DVALOR15).InnerText
            tag = DVALOR16 : oGen_DocumentoD.VALOR16 = XNode.SelectSingleNode(Me.DVALOR16).InnerText
            tag = DVALOR17 : oGen_DocumentoD.VALOR17 = XNode.SelectSingleNode(Me.DVALOR17).InnerText
            tag = DVALOR18 : oGen_DocumentoD.VALOR18 = XNode.SelectSingleNode(Me.DVALOR18).InnerText
            tag = DVALOR19 : oGen_DocumentoD.VALOR19 = XNode.SelectSingleNode(Me.DVALOR19).InnerText
            tag = DVALOR20 : oGen_DocumentoD.VALOR20 = XNode.SelectSingleNode(Me.DVALOR20).InnerText
            ' CUP takes the 0 default. The location, account, group and transport fields after it
            ' are raw text until FactorImpto.
            tag = DCUP : oGen_DocumentoD.CUP = IIf(XNode.SelectSingleNode(Me.DCUP).InnerText = "", 0, XNode.SelectSingleNode(Me.DCUP).InnerText)
            tag = DUbicacion : oGen_DocumentoD.Ubicacion = XNode.SelectSingleNode(Me.DUbicacion).InnerText
            tag = DUbicacion2 : oGen_DocumentoD.Ubicacion2 = XNode.SelectSingleNode(Me.DUbicacion2).InnerText
            tag = DCuenta : oGen_DocumentoD.Cuenta = XNode.SelectSingleNode(Me.DCuenta).InnerText
            tag = DRFGrupo1 : oGen_DocumentoD.RFGrupo1 = XNode.SelectSingleNode(Me.DRFGrupo1).InnerText
            tag = DRFGrupo2 : oGen_DocumentoD.RFGrupo2 = XNode.SelectSingleNode(Me.DRFGrupo2).InnerText
            tag = DRFGrupo3 : oGen_DocumentoD.RFGrupo3 = XNode.SelectSingleNode(Me.DRFGrupo3).InnerText
            tag = DEstado_Prod : oGen_DocumentoD.Estado_Prod = XNode.SelectSingleNode(Me.DEstado_Prod).InnerText
            tag = DPlaca : oGen_DocumentoD.Placa = XNode.SelectSingleNode(Me.DPlaca).InnerText
            tag = DTransportista : oGen_DocumentoD.Transportista = XNode.SelectSingleNode(Me.DTransportista).InnerText
            tag = DTipoPallet : oGen_DocumentoD.TipoPallet = XNode.SelectSingleNode(Me.DTipoPallet).InnerText
            tag = DTipoCaja : oGen_DocumentoD.TipoCaja = XNode.SelectSingleNode(Me.DTipoCaja).InnerText
            ' FactorImpto returns to the 0 default, and SeriePrint right after it is raw text
            ' again.
            tag = DFactorImpto : oGen_DocumentoD.FactorImpto = IIf(XNode.SelectSingleNode(Me.DFactorImpto).InnerText = "", 0, XNode.SelectSingleNode(Me.DFactorImpto).InnerText)
            tag = Me.DSeriePrint : oGen_DocumentoD.SeriePrint = XNode.SelectSingleNode(Me.DSeriePrint).InnerText
            ' The six Bimoneda amounts and PrecioListaP that follow all become 0 when their text
            ' is empty.
            tag = Me.DPrecioBimoneda : oGen_DocumentoD.PrecioBimoneda = IIf(XNode.SelectSingleNode(Me.DPrecioBimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DPrecioBimoneda).InnerText)
            tag = Me.DSubtotalBimoneda : oGen_DocumentoD.SubTotalBimoneda = IIf(XNode.SelectSingleNode(Me.DSubtotalBimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DSubtotalBimoneda).InnerText)
            tag = Me.DImpuestoBimoneda : oGen_DocumentoD.ImpuestoBimoneda = IIf(XNode.SelectSingleNode(Me.DImpuestoBimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DImpuestoBimoneda).InnerText)
            tag = Me.DNetoBimoneda : oGen_DocumentoD.NetoBimoneda = IIf(XNode.SelectSingleNode(Me.DNetoBimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DNetoBimoneda).InnerText)
            tag = Me.DDrGlobalBimoneda : oGen_DocumentoD.DrGlobalBimoneda = IIf(XNode.SelectSingleNode(Me.DDrGlobalBimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DDrGlobalBimoneda).InnerText)
            tag = Me.DTotalBimoneda : oGen_DocumentoD.TotalBimoneda = IIf(XNode.SelectSingleNode(Me.DTotalBimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DTotalBimoneda).InnerText)
            tag = Me.DPrecioListaP : oGen_DocumentoD.PrecioListaP = IIf(XNode.SelectSingleNode(Me.DPrecioListaP).InnerText = "", 0, XNode.SelectSingleNode(Me.DPrecioListaP).InnerText)
            ' Analisis1 to Analisis20 are raw text. Analisis21 to Analisis30 are read much later,
            ' after the discount fields, so a failure among those fields leaves the last ten
            ' unset.
            tag = DAnalisis1 : oGen_DocumentoD.Analisis1 = XNode.SelectSingleNode(Me.DAnalisis1).InnerText
            tag = DAnalisis2 : oGen_DocumentoD.Analisis2 = XNode.SelectSingleNode(Me.DAnalisis2).InnerText
            tag = DAnalisis3 : oGen_DocumentoD.Analisis3 = XNode.SelectSingleNode(Me.DAnalisis3).InnerText
            tag = DAnalisis4 : oGen_DocumentoD.Analisis4 = XNode.SelectSingleNode(Me.DAnalisis4).InnerText
            tag = DAnalisis5 : oGen_DocumentoD.Analisis5 = XNode.SelectSingleNode(Me.DAnalisis5).InnerText
            tag = DAnalisis6 : oGen_DocumentoD.Analisis6 = XNode.SelectSingleNode(Me.DAnalisis6).InnerText
            tag = DAnalisis7 : oGen_DocumentoD.Analisis7 = XNode.SelectSingleNode(Me.DAnalisis7).InnerText
            tag = DAnalisis8 : oGen_DocumentoD.Analisis8 = XNode.SelectSingleNode(Me.DAnalisis8).InnerText
            tag = DAnalisis9 : oGen_DocumentoD.Analisis9 = XNode.SelectSingleNode(Me.DAnalisis9).InnerText
            tag = DAnalisis10 : oGen_DocumentoD.Analisis10 = XNode.SelectSingleNode(Me.DAnalisis10).InnerText
            tag = DAnalisis11 : oGen_DocumentoD.Analisis11 = XNode.SelectSingleNode(Me.DAnalisis11).InnerText
            tag = DAnalisis12 : oGen_DocumentoD.Analisis12 = XNode.SelectSingleNode(Me.DAnalisis12).InnerText
            tag = DAnalisis13 : oGen_DocumentoD.Analisis13 = XNode.SelectSingleNode(Me.DAnalisis13).InnerText
            tag = DAnalisis14 : oGen_DocumentoD.Analisis14 = XNode.SelectSingleNode(Me.DAnalisis14).InnerText
            tag = DAnalisis15 : oGen_DocumentoD.Analisis15 = XNode.SelectSingleNode(Me.DAnalisis15).InnerText
            tag = DAnalisis16 : oGen_DocumentoD.Analisis16 = XNode.SelectSingleNode(Me.DAnalisis16).InnerText
            tag = DAnalisis17 : oGen_DocumentoD.Analisis17 = XNode.SelectSingleNode(Me.DAnalisis17).InnerText
            tag = DAnalisis18 : oGen_DocumentoD.Analisis18 = XNode.SelectSingleNode(Me.DAnalisis18).InnerText
            tag = DAnalisis19 : oGen_DocumentoD.Analisis19 = XNode.SelectSingleNode(Me.DAnalisis19).InnerText
            tag = DAnalisis20 : oGen_DocumentoD.Analisis20 = XNode.SelectSingleNode(Me.DAnalisis20).InnerText
            ' UniMedDynamic gets the 0 default although it sits among text fields. ProdAlias after
            ' it has none.
            tag = DUniMedDynamic : oGen_DocumentoD.UniMedDynamic = IIf(XNode.SelectSingleNode(Me.DUniMedDynamic).InnerText = "", 0, XNode.SelectSingleNode(Me.DUniMedDynamic).InnerText)
            tag = DProdAlias : oGen_DocumentoD.ProdAlias = XNode.SelectSingleNode(Me.DProdAlias).InnerText
            ' FechaVigenciaLP is the fifth and last field given the 01/01/1900 default.
            tag = DFechaVigenciaLP : oGen_DocumentoD.FechaVigenciaLP = IIf(XNode.SelectSingleNode(Me.DFechaVigenciaLP).InnerText = "", "01/01/1900", XNode.SelectSingleNode(Me.DFechaVigenciaLP).InnerText)
            ' LoteDestino, SerieDestino and DoctoOrigenVal are copied raw, so each of their nodes
            ' must exist but may be empty.
            tag = DLoteDestino : oGen_DocumentoD.LoteDestino = XNode.SelectSingleNode(Me.DLoteDestino).InnerText
            tag = DSerieDestino : oGen_DocumentoD.SerieDestino = XNode.SelectSingleNode(Me.DSerieDestino).InnerText
            tag = DDoctoOrigenVal : oGen_DocumentoD.DoctoOrigenVal = XNode.SelectSingleNode(Me.DDoctoOrigenVal).InnerText
            'compatibilizacion de versiones
            tag = DDRGlobal1 : oGen_DocumentoD.DRGlobal1 = IIf(XNode.SelectSingleNode(Me.DDRGlobal1).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal1).InnerText)
            ' The DRGlobal reads come in three sets of five: plain, Ingreso and Bimoneda. Every
            ' one defaults to 0, and an absent node in any of them ends the read at that point
            ' under its own tag.
            tag = DDRGlobal2 : oGen_DocumentoD.DRGlobal2 = IIf(XNode.SelectSingleNode(Me.DDRGlobal2).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal2).InnerText)
            tag = DDRGlobal3 : oGen_DocumentoD.DRGlobal3 = IIf(XNode.SelectSingleNode(Me.DDRGlobal3).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal3).InnerText)
            tag = DDRGlobal4 : oGen_DocumentoD.DRGlobal4 = IIf(XNode.SelectSingleNode(Me.DDRGlobal4).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal4).InnerText)
            tag = DDRGlobal5 : oGen_DocumentoD.DRGlobal5 = IIf(XNode.SelectSingleNode(Me.DDRGlobal5).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal5).InnerText)
            tag = DDRGlobal1Ingreso : oGen_DocumentoD.DRGlobal1Ingreso = IIf(XNode.SelectSingleNode(Me.DDRGlobal1Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal1Ingreso).InnerText)
            tag = DDRGlobal2Ingreso : oGen_DocumentoD.DRGlobal2Ingreso = IIf(XNode.SelectSingleNode(Me.DDRGlobal2Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal2Ingreso).InnerText)
            tag = DDRGlobal3Ingreso : oGen_DocumentoD.DRGlobal3Ingreso = IIf(XNode.SelectSingleNode(Me.DDRGlobal3Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal3Ingreso).InnerText)
            tag = DDRGlobal4Ingreso : oGen_DocumentoD.DRGlobal4Ingreso = IIf(XNode.SelectSingleNode(Me.DDRGlobal4Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal4Ingreso).InnerText)
            tag = DDRGlobal5Ingreso : oGen_DocumentoD.DRGlobal5Ingreso = IIf(XNode.SelectSingleNode(Me.DDRGlobal5Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal5Ingreso).InnerText)
            tag = DDRGlobal1Bimoneda : oGen_DocumentoD.DRGlobal1Bimoneda = IIf(XNode.SelectSingleNode(Me.DDRGlobal1Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal1Bimoneda).InnerText)
            tag = DDRGlobal2Bimoneda : oGen_DocumentoD.DRGlobal2Bimoneda = IIf(XNode.SelectSingleNode(Me.DDRGlobal2Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal2Bimoneda).InnerText)
            tag = DDRGlobal3Bimoneda : oGen_DocumentoD.DRGlobal3Bimoneda = IIf(XNode.SelectSingleNode(Me.DDRGlobal3Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal3Bimoneda).InnerText)
            tag = DDRGlobal4Bimoneda : oGen_DocumentoD.DRGlobal4Bimoneda = IIf(XNode.SelectSingleNode(Me.DDRGlobal4Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal4Bimoneda).InnerText)
            tag = DDRGlobal5Bimoneda : oGen_DocumentoD.DRGlobal5Bimoneda = IIf(XNode.SelectSingleNode(Me.DDRGlobal5Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DDRGlobal5Bimoneda).InnerText)
            ' PorcentajeDr2 to PorcentajeDr5 extend PorcentajeDr, which was read near the start.
            ' All four default to 0.
            tag = DPorcentajeDr2 : oGen_DocumentoD.PorcentajeDr2 = IIf(XNode.SelectSingleNode(Me.DPorcentajeDr2).InnerText = "", 0, XNode.SelectSingleNode(Me.DPorcentajeDr2).InnerText)
            tag = DPorcentajeDr3 : oGen_DocumentoD.PorcentajeDr3 = IIf(XNode.SelectSingleNode(Me.DPorcentajeDr3).InnerText = "", 0, XNode.SelectSingleNode(Me.DPorcentajeDr3).InnerText)
            tag = DPorcentajeDr4 : oGen_DocumentoD.PorcentajeDr4 = IIf(XNode.SelectSingleNode(Me.DPorcentajeDr4).InnerText = "", 0, XNode.SelectSingleNode(Me.DPorcentajeDr4).InnerText)
            tag = DPorcentajeDr5 : oGen_DocumentoD.PorcentajeDr5 = IIf(XNode.SelectSingleNode(Me.DPorcentajeDr5).InnerText = "", 0, XNode.SelectSingleNode(Me.DPorcentajeDr5).InnerText)
            ' ValPorcentajeDr1 to ValPorcentajeDr5 are followed by the same five for Ingreso and
            ' then for Bimoneda, fifteen reads in all, each defaulting to 0.
            tag = DValPorcentajeDr1 : oGen_DocumentoD.ValPorcentajeDr1 = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr1).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr1).InnerText)
            tag = DValPorcentajeDr2 : oGen_DocumentoD.ValPorcentajeDr2 = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr2).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr2).InnerText)
            tag = DValPorcentajeDr3 : oGen_DocumentoD.ValPorcentajeDr3 = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr3).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr3).InnerText)
            tag = DValPorcentajeDr4 : oGen_DocumentoD.ValPorcentajeDr4 = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr4).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr4).InnerText)
            tag = DValPorcentajeDr5 : oGen_DocumentoD.ValPorcentajeDr5 = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr5).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr5).InnerText)
            tag = DValPorcentajeDr1Ingreso : oGen_DocumentoD.ValPorcentajeDr1Ingreso = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr1Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr1Ingreso).InnerText)
            tag = DValPorcentajeDr2Ingreso : oGen_DocumentoD.ValPorcentajeDr2Ingreso = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr2Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr2Ingreso).InnerText)
            tag = DValPorcentajeDr3Ingreso : oGen_DocumentoD.ValPorcentajeDr3Ingreso = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr3Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr3Ingreso).InnerText)
            tag = DValPorcentajeDr4Ingreso : oGen_DocumentoD.ValPorcentajeDr4Ingreso = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr4Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr4Ingreso).InnerText)
            tag = DValPorcentajeDr5Ingreso : oGen_DocumentoD.ValPorcentajeDr5Ingreso = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr5Ingreso).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr5Ingreso).InnerText)
            tag = DValPorcentajeDr1Bimoneda : oGen_DocumentoD.ValPorcentajeDr1Bimoneda = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr1Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr1Bimoneda).InnerText)
            tag = DValPorcentajeDr2Bimoneda : oGen_DocumentoD.ValPorcentajeDr2Bimoneda = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr2Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr2Bimoneda).InnerText)
            tag = DValPorcentajeDr3Bimoneda : oGen_DocumentoD.ValPorcentajeDr3Bimoneda = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr3Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr3Bimoneda).InnerText)
            tag = DValPorcentajeDr4Bimoneda : oGen_DocumentoD.ValPorcentajeDr4Bimoneda = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr4Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr4Bimoneda).InnerText)
            tag = DValPorcentajeDr5Bimoneda : oGen_DocumentoD.ValPorcentajeDr5Bimoneda = IIf(XNode.SelectSingleNode(Me.DValPorcentajeDr5Bimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DValPorcentajeDr5Bimoneda).InnerText)
            ' CostoBimoneda and CupBimoneda share the 0 default used for Costo and CUP earlier.
            tag = DCostoBimoneda : oGen_DocumentoD.CostoBimoneda = IIf(XNode.SelectSingleNode(Me.DCostoBimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DCostoBimoneda).InnerText)
            tag = DCupBimoneda : oGen_DocumentoD.CupBimoneda = IIf(XNode.SelectSingleNode(Me.DCupBimoneda).InnerText = "", 0, XNode.SelectSingleNode(Me.DCupBimoneda).InnerText)
            ' MontoAsignado is the last field that has a default. Everything after it is copied as
            ' raw text.
            tag = DMontoAsignado : oGen_DocumentoD.MontoAsignado = IIf(XNode.SelectSingleNode(Me.DMontoAsignado).InnerText = "", 0, XNode.SelectSingleNode(Me.DMontoAsignado).InnerText)
            ' Analisis21 to Analisis30 continue the earlier Analisis series with the same raw
            ' copy, so each node must exist.
            tag = DAnalisis21 : oGen_DocumentoD.Analisis21 = XNode.SelectSingleNode(Me.DAnalisis21).InnerText
            tag = DAnalisis22 : oGen_DocumentoD.Analisis22 = XNode.SelectSingleNode(Me.DAnalisis22).InnerText
            tag = DAnalisis23 : oGen_DocumentoD.Analisis23 = XNode.SelectSingleNode(Me.DAnalisis23).InnerText
            tag = DAnalisis24 : oGen_DocumentoD.Analisis24 = XNode.SelectSingleNode(Me.DAnalisis24).InnerText
            tag = DAnalisis25 : oGen_DocumentoD.Analisis25 = XNode.SelectSingleNode(Me.DAnalisis25).InnerText
            tag = DAnalisis26 : oGen_DocumentoD.Analisis26 = XNode.SelectSingleNode(Me.DAnalisis26).InnerText
            tag = DAnalisis27 : oGen_DocumentoD.Analisis27 = XNode.SelectSingleNode(Me.DAnalisis27).InnerText
            tag = DAnalisis28 : oGen_DocumentoD.Analisis28 = XNode.SelectSingleNode(Me.DAnalisis28).InnerText
            tag = DAnalisis29 : oGen_DocumentoD.Analisis29 = XNode.SelectSingleNode(Me.DAnalisis29).InnerText
            tag = DAnalisis30 : oGen_DocumentoD.Analisis30 = XNode.SelectSingleNode(Me.DAnalisis30).InnerText
            ' Receta is the final read. The success value below is set only after it completes.
            tag = DReceta : oGen_DocumentoD.Receta = XNode.SelectSingleNode(Me.DReceta).InnerText

            ' Assigning to the function name sets the return value without leaving the function.
            ' Any exception above skips this line, so 1 is returned only when every read and
            ' conversion has succeeded.
            ArmaDetalle = 1
        Catch ex As Exception
            ' The Advertencias instance is used here only to build the message text through
            ' ErroresXML.
            Dim ofrmaviso As New welreLix.Advertencias
            ' The correlative node may be missing; an empty correlative is used then. The message
            ' is appended to whatever MensajeProceso already holds.
            ' Only the tag and the correlative go into it; the exception's own message is not
            ' included.
            Dim nodoCorrelativo As System.Xml.XmlNode = XNode.SelectSingleNode(Me.DCorrelativo)
            ' For example, if DPrecio's node is absent, tag still holds DPrecio because its
            ' assignment ran before the failing read. The message is then built from that member,
            ' the section name "Detalle" and the line's correlative, and += concatenates it onto
            ' the existing text.
            MensajeProceso += ofrmaviso.ErroresXML(tag, "Detalle", If(nodoCorrelativo Is Nothing, "", nodoCorrelativo.InnerText))
            ' 2 marks the failure. The fields assigned before the error keep their values on the
            ' record that was passed in, so that record holds a partial line.
            ArmaDetalle = 2
        End Try

    End Function

End Class
