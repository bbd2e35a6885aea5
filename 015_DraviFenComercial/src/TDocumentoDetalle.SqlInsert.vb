' Builds the text of one SQL insert statement for a row of gen_documentod from a fixed template.
' The template holds the column list and a values list of named slots written as $NAME$. First,
' every line-break marker in the template becomes a real line break. Then each slot is replaced,
' one by one, with what Vb2Sql returns for one value and a numeric second argument. The finished
' statement is returned as a string and nothing here executes it. Apart from the line-break step,
' which must stay first, the slot calls depend on each other only through the text they insert.
Option Strict Off
Option Explicit On
Imports DraviFen.Negocio.Entorno
Imports DraviFen.AccesoDatos
Imports DraviFen.Comercial.TipoDocumentos
Partial Public Class TDocumentoDetalle

    ''' <summary>
    ''' Builds a fresh statement on every call from the values as they stand at that moment, so
    ''' calling it again after a value changes gives a statement with the new value. It keeps
    ''' nothing between calls except what it reads.
    ''' </summary>
    Function GetSqlInsert() As String

        ' Columns and slots are matched by position, not by name: the n-th column after the table
        ' name receives the n-th entry after values. Adding, removing or moving a column means
        ' doing the same to its slot at the same position. A slot written inside single quotes
        ' gets the Vb2Sql output placed between those quotes. An unquoted slot puts the output
        ' straight into the statement.
        Const k_formato_insert As String = "insert into gen_documentod (Empresa,TipoDocto,Correlativo,Secuencia,Linea," _
                & "\@Producto,Cantidad,Precio,PorcentajeDR,SubTotal,Impuesto,Neto,DRGlobal,Costo," _
                & "\@Total,PrecioAjustado,UnidadIngreso,CantidadIngreso,PrecioIngreso,SubTotalIngreso," _
                & "\@ImpuestoIngreso,NetoIngreso,DRGlobalIngreso,TotalIngreso,Serie,Lote,FechaVcto," _
                & "\@TipoDoctoOrigen,CorrelativoOrigen,SecuenciaOrigen,Bodega,CentroCosto,Proceso," _
                & "\@FactorInventario,FactorInvProyectado,FechaEntrega,CantidadAsignada,Fecha,Nivel," _
                & "\@SecciaProceso,Comentario,Vigente,FechaModif,Aux_valor1,Aux_valor2,Aux_valor3," _
                & "\@Aux_valor4,Aux_valor5,Aux_valor6,Aux_valor7,Aux_valor8,Aux_valor9,Aux_valor10," _
                & "\@Aux_valor11,Aux_valor12,Aux_valor13,Aux_valor14,Aux_valor15,Aux_valor16,Aux_valor17," _
                & "\@Aux_valor18,Aux_valor19,Aux_valor20,Valor1,Valor2,Valor3,Valor4,Valor5,Valor6,Valor7," _
                & "\@Valor8,Valor9,Valor10,Valor11,Valor12,Valor13,Valor14,Valor15,Valor16,Valor17,Valor18," _
                & "\@Valor19,Valor20,CUP,Ubicacion,Ubicacion2,Cuenta,RFGrupo1,RFGrupo2,RFGrupo3," _
                & "\@Estado_Prod,Placa,Transportista,TipoPallet,TipoCaja,FactorImpto,SeriePrint," _
                & "\@PrecioBimoneda,SubtotalBimoneda,ImpuestoBimoneda,NetoBimoneda,DrGlobalBimoneda," _
                & "\@TotalBimoneda,PrecioListaP,Analisis1,Analisis2,Analisis3,Analisis4,Analisis5," _
                & "\@Analisis6,Analisis7,Analisis8,Analisis9,Analisis10,Analisis11,Analisis12,Analisis13," _
                & "\@Analisis14,Analisis15,Analisis16,Analisis17,Analisis18,Analisis19,Analisis20," _
                & "\@Analisis21,Analisis22,Analisis23,Analisis24,Analisis25,Analisis26,Analisis27," _
                & "\@Analisis28,Analisis29,Analisis30," _
                & "\@FechaVigenciaLp,LoteDestino,SerieDestino,UniMedDynamic,ProdAlias,DoctoOrigenVal," _
                & "\@DRGlobal1,DRGlobal2,DRGlobal3,DRGlobal4,DRGlobal5,DRGlobal1Ingreso,DRGlobal2Ingreso," _
                & "\@DRGlobal3Ingreso,DRGlobal4Ingreso,DRGlobal5Ingreso,DRGlobal1Bimoneda,DRGlobal2Bimoneda," _
                & "\@DRGlobal3Bimoneda,DRGlobal4Bimoneda,DRGlobal5Bimoneda,PorcentajeDr2,PorcentajeDr3," _
                & "\@PorcentajeDr4,PorcentajeDr5,ValPorcentajeDr1,ValPorcentajeDr2,ValPorcentajeDr3," _
                & "\@ValPorcentajeDr4,ValPorcentajeDr5,ValPorcentajeDr1Ingreso,ValPorcentajeDr2Ingreso," _
                & "\@ValPorcentajeDr3Ingreso,ValPorcentajeDr4Ingreso,ValPorcentajeDr5Ingreso," _
                & "\@ValPorcentajeDr1Bimoneda,ValPorcentajeDr2Bimoneda,ValPorcentajeDr3Bimoneda," _
                & "\@ValPorcentajeDr4Bimoneda,ValPorcentajeDr5Bimoneda,CostoBimoneda,CupBimoneda,MontoAsignado,OrigenIngreso, OrigenCodigo) " _
                & "\@values ('$EMPRESA$','$TIPODOCTO$',$CORRELATIVO$,$SECUENCIA$,$LINEA$," _
                & "\@'$PRODUCTO$',$CANTIDAD$,$PRECIO$,$PORCENTAJEDR$,$SUBTOTAL$,$IMPUESTO$," _
                & "\@$NETO$,$DRGLOBAL$,$COSTO$,$TOTAL$,$PRECIOAJUSTADO$,'$UNIDADINGRESO$'," _
                & "\@$CANTIDADINGRESO$,$PRECIOINGRESO$,$SUBTOTALINGRESO$,$IMPUESTOINGRESO$," _
                & "\@$NETOINGRESO$,$DRGLOBALINGRESO$,$TOTALINGRESO$,'$SERIE$','$LOTE$','$FECHAVCTO$'," _
                & "\@'$TIPODOCTOORIGEN$',$CORRELATIVOORIGEN$,$SECUENCIAORIGEN$,'$BODEGA$','$CENTROCOSTO$'," _
                & "\@'$PROCESO$',$FACTORINVENTARIO$,$FACTORINVPROYECTADO$,'$FECHAENTREGA$',$CANTIDADASIGNADA$," _
                & "\@'$FECHA$',$NIVEL$,$SECCIAPROCESO$,'$COMENTARIO$','$VIGENTE$','$FECHAMODIF$','$AUX_VALOR1$'," _
                & "\@'$AUX_VALOR2$','$AUX_VALOR3$','$AUX_VALOR4$','$AUX_VALOR5$','$AUX_VALOR6$','$AUX_VALOR7$'," _
                & "\@'$AUX_VALOR8$','$AUX_VALOR9$','$AUX_VALOR10$','$AUX_VALOR11$','$AUX_VALOR12$','$AUX_VALOR13$'," _
                & "\@'$AUX_VALOR14$','$AUX_VALOR15$','$AUX_VALOR16$','$AUX_VALOR17$','$AUX_VALOR18$','$AUX_VALOR19$'," _
                & "\@'$AUX_VALOR20$','$VALOR1$','$VALOR2$','$VALOR3$','$VALOR4$','$VALOR5$','$VALOR6$','$VALOR7$'," _
                & "\@'$VALOR8$','$VALOR9$','$VALOR10$','$VALOR11$','$VALOR12$','$VALOR13$','$VALOR14$','$VALOR15$'," _
                & "\@'$VALOR16$','$VALOR17$','$VALOR18$','$VALOR19$','$VALOR20$',$CUP$,'$UBICACION$','$UBICACION2$'," _
                & "\@'$CUENTA$','$RFGRUPO1$','$RFGRUPO2$','$RFGRUPO3$','$ESTADO_PROD$','$PLACA$','$TRANSPORTISTA$'," _
                & "\@'$TIPOPALLET$','$TIPOCAJA$',$FACTORIMPTO$,'$SERIEPRINT$',$PRECIOBIMONEDA$,$SUBTOTALBIMONEDA$," _
                & "\@$IMPUESTOBIMONEDA$,$NETOBIMONEDA$,$DRGLOBALBIMONEDA$,$TOTALBIMONEDA$,$PRECIOLISTAP$," _
                & "\@'$ANALISIS1$','$ANALISIS2$','$ANALISIS3$','$ANALISIS4$','$ANALISIS5$','$ANALISIS6$','$ANALISIS7$'," _
                & "\@'$ANALISIS8$','$ANALISIS9$','$ANALISIS10$','$ANALISIS11$','$ANALISIS12$','$ANALISIS13$','$ANALISIS14$'," _
                & "\@'$ANALISIS15$','$ANALISIS16$','$ANALISIS17$','$ANALISIS18$','$ANALISIS19$','$ANALISIS20$'," _
                & "\@'$ANALISIS21$','$ANALISIS22$','$ANALISIS23$','$ANALISIS24$','$ANALISIS25$','$ANALISIS26$'," _
                & "\@'$ANALISIS27$','$ANALISIS28$','$ANALISIS29$','$ANALISIS30$','$FECHAVIGENCIALP$'," _
                & "\@'$LOTEDESTINO$','$SERIEDESTINO$',$UNIMEDDYNAMIC$,'$PRODALIAS$','$DOCTOORIGENVAL$',$DRGLOBAL1$," _
                & "\@$DRGLOBAL2$,$DRGLOBAL3$,$DRGLOBAL4$,$DRGLOBAL5$,$DRGLOBAL1INGRESO$,$DRGLOBAL2INGRESO$," _
                & "\@$DRGLOBAL3INGRESO$,$DRGLOBAL4INGRESO$,$DRGLOBAL5INGRESO$,$DRGLOBAL1BIMONEDA$,$DRGLOBAL2BIMONEDA$," _
                & "\@$DRGLOBAL3BIMONEDA$,$DRGLOBAL4BIMONEDA$,$DRGLOBAL5BIMONEDA$,$PORCENTAJEDR2$,$PORCENTAJEDR3$," _
                & "\@$PORCENTAJEDR4$,$PORCENTAJEDR5$,$VALPORCENTAJEDR1$,$VALPORCENTAJEDR2$,$VALPORCENTAJEDR3$," _
                & "\@$VALPORCENTAJEDR4$,$VALPORCENTAJEDR5$,$VALPORCENTAJEDR1INGRESO$,$VALPORCENTAJEDR2INGRESO$," _
                & "\@$VALPORCENTAJEDR3INGRESO$,$VALPORCENTAJEDR4INGRESO$,$VALPORCENTAJEDR5INGRESO$,$VALPORCENTAJEDR1BIMONEDA$," _
                & "\@$VALPORCENTAJEDR2BIMONEDA$,$VALPORCENTAJEDR3BIMONEDA$,$VALPORCENTAJEDR4BIMONEDA$,$VALPORCENTAJEDR5BIMONEDA$," _
                & "\@$COSTOBIMONEDA$,$CUPBIMONEDA$,$MONTOASIGNADO$,'$OrigenIngreso$', '$OrigenCodigo$')"

        ' Strings are immutable, so each Replace returns a new string. Every step below must
        ' assign its result back to this variable, or that step's change is lost.
        Dim _sql As String
        ' String.Replace changes every occurrence of the slot and compares characters exactly,
        ' including case. The slot name in each call must be spelled exactly as it is in the
        ' template.
        ' This must run before any slot is filled, because every "\@" in the template becomes
        ' a CR LF, and a filled value may itself contain "\@". For example, "Linea," followed by
        ' "\@Producto" becomes "Linea," then a new line, then "Producto". SQL reads the line
        ' breaks as whitespace, so the breaks only affect how the statement text is laid out.
        _sql = k_formato_insert.Replace("\@", vbCrLf)
        _sql = _sql.Replace("$EMPRESA$", Vb2Sql(gEmpresa, 8))

        ' Slots that sit inside quotes in the template are passed 8, or 7 for the date-named ones.
        ' Unquoted slots are passed 20, 5 or 3. A new slot should take the same second argument as
        ' the others of its kind.
        _sql = _sql.Replace("$TIPODOCTO$", Vb2Sql(gTipoDocto, 8))
        ' Correlativo, Secuencia and Linea are unquoted in the template. Whatever Vb2Sql returns
        ' for them appears bare between the commas, next to the quoted TipoDocto value.
        _sql = _sql.Replace("$CORRELATIVO$", Vb2Sql(gCorrelativo, 20))
        _sql = _sql.Replace("$SECUENCIA$", Vb2Sql(gSecuencia, 20))
        _sql = _sql.Replace("$LINEA$", Vb2Sql(gLinea, 20))
        ' Producto is quoted, so it takes 8 like the other quoted text slots, even though it
        ' follows three unquoted ones.
        _sql = _sql.Replace("$PRODUCTO$", Vb2Sql(gProducto, 8))
        _sql = _sql.Replace("$CANTIDAD$", Vb2Sql(gCantidad, 5))
        _sql = _sql.Replace("$PRECIO$", Vb2Sql(gPrecio, 5))
        _sql = _sql.Replace("$PORCENTAJEDR$", Vb2Sql(gPorcentajeDR, 5))
        _sql = _sql.Replace("$SUBTOTAL$", Vb2Sql(gSubTotal, 5))
        _sql = _sql.Replace("$IMPUESTO$", Vb2Sql(gImpuesto, 5))
        _sql = _sql.Replace("$NETO$", Vb2Sql(gNeto, 5))
        _sql = _sql.Replace("$DRGLOBAL$", Vb2Sql(gDRGlobal, 5))
        _sql = _sql.Replace("$COSTO$", Vb2Sql(gCosto, 5))
        _sql = _sql.Replace("$TOTAL$", Vb2Sql(gTotal, 5))
        _sql = _sql.Replace("$PRECIOAJUSTADO$", Vb2Sql(gPrecioAjustado, 5))
        ' UnidadIngreso is the only quoted slot inside the Ingreso run. It takes 8, while the
        ' amounts around it take 5.
        _sql = _sql.Replace("$UNIDADINGRESO$", Vb2Sql(gUnidadIngreso, 8))
        _sql = _sql.Replace("$CANTIDADINGRESO$", Vb2Sql(gCantidadIngreso, 5))
        _sql = _sql.Replace("$PRECIOINGRESO$", Vb2Sql(gPrecioIngreso, 5))
        _sql = _sql.Replace("$SUBTOTALINGRESO$", Vb2Sql(gSubTotalIngreso, 5))
        _sql = _sql.Replace("$IMPUESTOINGRESO$", Vb2Sql(gImpuestoIngreso, 5))
        _sql = _sql.Replace("$NETOINGRESO$", Vb2Sql(gNetoIngreso, 5))
        _sql = _sql.Replace("$DRGLOBALINGRESO$", Vb2Sql(gDRGlobalIngreso, 5))
        _sql = _sql.Replace("$TOTALINGRESO$", Vb2Sql(gTotalIngreso, 5))
        _sql = _sql.Replace("$SERIE$", Vb2Sql(gSerie, 8))
        _sql = _sql.Replace("$LOTE$", Vb2Sql(gLote, 8))
        ' FechaVcto is quoted in the template and passed 7. This is the same pairing used by
        ' FechaEntrega, Fecha, FechaModif and FechaVigenciaLp.
        _sql = _sql.Replace("$FECHAVCTO$", Vb2Sql(gFechaVcto, 7))
        _sql = _sql.Replace("$TIPODOCTOORIGEN$", Vb2Sql(gTipoDoctoOrigen, 8))
        _sql = _sql.Replace("$CORRELATIVOORIGEN$", Vb2Sql(gCorrelativoOrigen, 20))
        _sql = _sql.Replace("$SECUENCIAORIGEN$", Vb2Sql(gSecuenciaOrigen, 20))
        _sql = _sql.Replace("$BODEGA$", Vb2Sql(gBodega, 8))
        _sql = _sql.Replace("$CENTROCOSTO$", Vb2Sql(gCentroCosto, 8))
        _sql = _sql.Replace("$PROCESO$", Vb2Sql(gProceso, 8))
        ' The two inventory factor slots are unquoted and passed 20, like Correlativo and
        ' Secuencia, rather than 5 like the amounts.
        _sql = _sql.Replace("$FACTORINVENTARIO$", Vb2Sql(gFactorInventario, 20))
        _sql = _sql.Replace("$FACTORINVPROYECTADO$", Vb2Sql(gFactorInvProyectado, 20))
        _sql = _sql.Replace("$FECHAENTREGA$", Vb2Sql(gFechaEntrega, 7))
        _sql = _sql.Replace("$CANTIDADASIGNADA$", Vb2Sql(gCantidadAsignada, 5))
        _sql = _sql.Replace("$FECHA$", Vb2Sql(gFecha, 7))
        ' Nivel is the only slot passed 3, and it is unquoted in the template.
        _sql = _sql.Replace("$NIVEL$", Vb2Sql(gNivel, 3))
        _sql = _sql.Replace("$SECCIAPROCESO$", Vb2Sql(gSecciaProceso, 20))
        ' Each Replace scans the whole statement built so far, including the values already filled
        ' in. So if the text of gComentario, or of any earlier value, contains a later slot name
        ' such as "$VIGENTE$", the later call replaces it there as well as in its own slot.
        _sql = _sql.Replace("$COMENTARIO$", Vb2Sql(gComentario, 8))
        _sql = _sql.Replace("$VIGENTE$", Vb2Sql(gVigente, 8))
        _sql = _sql.Replace("$FECHAMODIF$", Vb2Sql(gFechaModif, 7))
        ' All twenty Aux_valor slots and all twenty Valor slots below are quoted in the template
        ' and are all passed 8.
        _sql = _sql.Replace("$AUX_VALOR1$", Vb2Sql(gAux_valor1, 8))
        _sql = _sql.Replace("$AUX_VALOR2$", Vb2Sql(gAux_valor2, 8))
        _sql = _sql.Replace("$AUX_VALOR3$", Vb2Sql(gAux_valor3, 8))
        _sql = _sql.Replace("$AUX_VALOR4$", Vb2Sql(gAux_valor4, 8))
        _sql = _sql.Replace("$AUX_VALOR5$", Vb2Sql(gAux_valor5, 8))
        _sql = _sql.Replace("$AUX_VALOR6$", Vb2Sql(gAux_valor6, 8))
        _sql = _sql.Replace("$AUX_VALOR7$", Vb2Sql(gAux_valor7, 8))
        _sql = _sql.Replace("$AUX_VALOR8$", Vb2Sql(gAux_valor8, 8))
        _sql = _sql.Replace("$AUX_VALOR9$", Vb2Sql(gAux_valor9, 8))
        _sql = _sql.Replace("$AUX_VALOR10$", Vb2Sql(gAux_valor10, 8))
        _sql = _sql.Replace("$AUX_VALOR11$", Vb2Sql(gAux_valor11, 8))
        _sql = _sql.Replace("$AUX_VALOR12$", Vb2Sql(gAux_valor12, 8))
        _sql = _sql.Replace("$AUX_VALOR13$", Vb2Sql(gAux_valor13, 8))
        _sql = _sql.Replace("$AUX_VALOR14$", Vb2Sql(gAux_valor14, 8))
        _sql = _sql.Replace("$AUX_VALOR15$", Vb2Sql(gAux_valor15, 8))
        _sql = _sql.Replace("$AUX_VALOR16$", Vb2Sql(gAux_valor16, 8))
        _sql = _sql.Replace("$AUX_VALOR17$", Vb2Sql(gAux_valor17, 8))
        _sql = _sql.Replace("$AUX_VALOR18$", Vb2Sql(gAux_valor18, 8))
        _sql = _sql.Replace("$AUX_VALOR19$", Vb2Sql(gAux_valor19, 8))
        _sql = _sql.Replace("$AUX_VALOR20$", Vb2Sql(gAux_valor20, 8))
        _sql = _sql.Replace("$VALOR1$", Vb2Sql(gValor1, 8))
        _sql = _sql.Replace("$VALOR2$", Vb2Sql(gValor2, 8))
        _sql = _sql.Replace("$VALOR3$", Vb2Sql(gValor3, 8))
        _sql = _sql.Replace("$VALOR4$", Vb2Sql(gValor4, 8))
        _sql = _sql.Replace("$VALOR5$", Vb2Sql(gValor5, 8))
        _sql = _sql.Replace("$VALOR6$", Vb2Sql(gValor6, 8))
        _sql = _sql.Replace("$VALOR7$", Vb2Sql(gValor7, 8))
        _sql = _sql.Replace("$VALOR8$", Vb2Sql(gValor8, 8))
        _sql = _sql.Replace("$VALOR9$", Vb2Sql(gValor9, 8))
        _sql = _sql.Replace("$VALOR10$", Vb2Sql(gValor10, 8))
        _sql = _sql.Replace("$VALOR11$", Vb2Sql(gValor11, 8))
        _sql = _sql.Replace("$VALOR12$", Vb2Sql(gValor12, 8))
        _sql = _sql.Replace("$VALOR13$", Vb2Sql(gValor13, 8))
        _sql = _sql.Replace("$VALOR14$", Vb2Sql(gValor14, 8))
        _sql = _sql.Replace("$VALOR15$", Vb2Sql(gValor15, 8))
        _sql = _sql.Replace("$VALOR16$", Vb2Sql(gValor16, 8))
        _sql = _sql.Replace("$VALOR17$", Vb2Sql(gValor17, 8))
        _sql = _sql.Replace("$VALOR18$", Vb2Sql(gValor18, 8))
        _sql = _sql.Replace("$VALOR19$", Vb2Sql(gValor19, 8))
        _sql = _sql.Replace("$VALOR20$", Vb2Sql(gValor20, 8))
        ' CUP is unquoted in the template and passed 5, the same as the other amount slots,
        ' although it sits among quoted text slots.
        _sql = _sql.Replace("$CUP$", Vb2Sql(gCUP, 5))
        _sql = _sql.Replace("$UBICACION$", Vb2Sql(gUbicacion, 8))
        _sql = _sql.Replace("$UBICACION2$", Vb2Sql(gUbicacion2, 8))
        _sql = _sql.Replace("$CUENTA$", Vb2Sql(gCuenta, 8))
        _sql = _sql.Replace("$RFGRUPO1$", Vb2Sql(gRFGrupo1, 8))
        _sql = _sql.Replace("$RFGRUPO2$", Vb2Sql(gRFGrupo2, 8))
        _sql = _sql.Replace("$RFGRUPO3$", Vb2Sql(gRFGrupo3, 8))
        _sql = _sql.Replace("$ESTADO_PROD$", Vb2Sql(gEstado_Prod, 8))
        _sql = _sql.Replace("$PLACA$", Vb2Sql(gPlaca, 8))
        _sql = _sql.Replace("$TRANSPORTISTA$", Vb2Sql(gTransportista, 8))
        _sql = _sql.Replace("$TIPOPALLET$", Vb2Sql(gTipoPallet, 8))
        _sql = _sql.Replace("$TIPOCAJA$", Vb2Sql(gTipoCaja, 8))
        ' FactorImpto is unquoted and passed 5. Unlike the inventory factors, it does not take 20.
        _sql = _sql.Replace("$FACTORIMPTO$", Vb2Sql(gFactorImpto, 5))
        _sql = _sql.Replace("$SERIEPRINT$", Vb2Sql(gSeriePrint, 8))
        ' The Bimoneda slots repeat Precio, SubTotal, Impuesto, Neto, DRGlobal and Total from
        ' above. They use the same unquoted form and the same second argument, 5.
        _sql = _sql.Replace("$PRECIOBIMONEDA$", Vb2Sql(gPrecioBimoneda, 5))
        _sql = _sql.Replace("$SUBTOTALBIMONEDA$", Vb2Sql(gSubtotalBimoneda, 5))
        _sql = _sql.Replace("$IMPUESTOBIMONEDA$", Vb2Sql(gImpuestoBimoneda, 5))
        _sql = _sql.Replace("$NETOBIMONEDA$", Vb2Sql(gNetoBimoneda, 5))
        _sql = _sql.Replace("$DRGLOBALBIMONEDA$", Vb2Sql(gDrGlobalBimoneda, 5))
        _sql = _sql.Replace("$TOTALBIMONEDA$", Vb2Sql(gTotalBimoneda, 5))
        _sql = _sql.Replace("$PRECIOLISTAP$", Vb2Sql(gPrecioListaP, 5))
        ' Analisis1 through Analisis30 are all quoted in the template and all passed 8. Their
        ' order here does not have to match the column order, because each one is found by its
        ' name.
        _sql = _sql.Replace("$ANALISIS1$", Vb2Sql(gAnalisis1, 8))
        _sql = _sql.Replace("$ANALISIS2$", Vb2Sql(gAnalisis2, 8))
        _sql = _sql.Replace("$ANALISIS3$", Vb2Sql(gAnalisis3, 8))
        _sql = _sql.Replace("$ANALISIS4$", Vb2Sql(gAnalisis4, 8))
        _sql = _sql.Replace("$ANALISIS5$", Vb2Sql(gAnalisis5, 8))
        _sql = _sql.Replace("$ANALISIS6$", Vb2Sql(gAnalisis6, 8))
        _sql = _sql.Replace("$ANALISIS7$", Vb2Sql(gAnalisis7, 8))
        _sql = _sql.Replace("$ANALISIS8$", Vb2Sql(gAnalisis8, 8))
        _sql = _sql.Replace("$ANALISIS9$", Vb2Sql(gAnalisis9, 8))
        _sql = _sql.Replace("$ANALISIS10$", Vb2Sql(gAnalisis10, 8))
        _sql = _sql.Replace("$ANALISIS11$", Vb2Sql(gAnalisis11, 8))
        _sql = _sql.Replace("$ANALISIS12$", Vb2Sql(gAnalisis12, 8))
        _sql = _sql.Replace("$ANALISIS13$", Vb2Sql(gAnalisis13, 8))
        _sql = _sql.Replace("$ANALISIS14$", Vb2Sql(gAnalisis14, 8))
        _sql = _sql.Replace("$ANALISIS15$", Vb2Sql(gAnalisis15, 8))
        _sql = _sql.Replace("$ANALISIS16$", Vb2Sql(gAnalisis16, 8))
        _sql = _sql.Replace("$ANALISIS17$", Vb2Sql(gAnalisis17, 8))
        _sql = _sql.Replace("$ANALISIS18$", Vb2Sql(gAnalisis18, 8))
        _sql = _sql.Replace("$ANALISIS19$", Vb2Sql(gAnalisis19, 8))
        _sql = _sql.Replace("$ANALISIS20$", Vb2Sql(gAnalisis20, 8))
        _sql = _sql.Replace("$ANALISIS21$", Vb2Sql(gAnalisis21, 8))
        _sql = _sql.Replace("$ANALISIS22$", Vb2Sql(gAnalisis22, 8))
        _sql = _sql.Replace("$ANALISIS23$", Vb2Sql(gAnalisis23, 8))
        _sql = _sql.Replace("$ANALISIS24$", Vb2Sql(gAnalisis24, 8))
        _sql = _sql.Replace("$ANALISIS25$", Vb2Sql(gAnalisis25, 8))
        _sql = _sql.Replace("$ANALISIS26$", Vb2Sql(gAnalisis26, 8))
        _sql = _sql.Replace("$ANALISIS27$", Vb2Sql(gAnalisis27, 8))
        _sql = _sql.Replace("$ANALISIS28$", Vb2Sql(gAnalisis28, 8))
        _sql = _sql.Replace("$ANALISIS29$", Vb2Sql(gAnalisis29, 8))
        _sql = _sql.Replace("$ANALISIS30$", Vb2Sql(gAnalisis30, 8))
        ' FechaVigenciaLp follows the date pattern: quoted in the template and passed 7.
        _sql = _sql.Replace("$FECHAVIGENCIALP$", Vb2Sql(gFechaVigenciaLp, 7))
        _sql = _sql.Replace("$LOTEDESTINO$", Vb2Sql(gLoteDestino, 8))
        _sql = _sql.Replace("$SERIEDESTINO$", Vb2Sql(gSerieDestino, 8))
        ' UniMedDynamic is unquoted and passed 5, so it follows the numeric pattern even though
        ' its neighbours LoteDestino, SerieDestino and ProdAlias are quoted text.
        _sql = _sql.Replace("$UNIMEDDYNAMIC$", Vb2Sql(gUniMedDynamic, 5))
        _sql = _sql.Replace("$PRODALIAS$", Vb2Sql(gProdAlias, 8))
        _sql = _sql.Replace("$DOCTOORIGENVAL$", Vb2Sql(gDoctoOrigenVal, 8))
        ' DRGlobal1 to DRGlobal5 fill their own columns, separate from the single DRGlobal slot
        ' filled earlier. The closing dollar sign keeps "$DRGLOBAL1$" from matching the start of
        ' "$DRGLOBAL1INGRESO$" or "$DRGLOBAL1BIMONEDA$".
        _sql = _sql.Replace("$DRGLOBAL1$", Vb2Sql(gDRGlobal1, 5))
        _sql = _sql.Replace("$DRGLOBAL2$", Vb2Sql(gDRGlobal2, 5))
        _sql = _sql.Replace("$DRGLOBAL3$", Vb2Sql(gDRGlobal3, 5))
        _sql = _sql.Replace("$DRGLOBAL4$", Vb2Sql(gDRGlobal4, 5))
        _sql = _sql.Replace("$DRGLOBAL5$", Vb2Sql(gDRGlobal5, 5))
        _sql = _sql.Replace("$DRGLOBAL1INGRESO$", Vb2Sql(gDRGlobal1Ingreso, 5))
        _sql = _sql.Replace("$DRGLOBAL2INGRESO$", Vb2Sql(gDRGlobal2Ingreso, 5))
        _sql = _sql.Replace("$DRGLOBAL3INGRESO$", Vb2Sql(gDRGlobal3Ingreso, 5))
        _sql = _sql.Replace("$DRGLOBAL4INGRESO$", Vb2Sql(gDRGlobal4Ingreso, 5))
        _sql = _sql.Replace("$DRGLOBAL5INGRESO$", Vb2Sql(gDRGlobal5Ingreso, 5))
        _sql = _sql.Replace("$DRGLOBAL1BIMONEDA$", Vb2Sql(gDRGlobal1Bimoneda, 5))
        _sql = _sql.Replace("$DRGLOBAL2BIMONEDA$", Vb2Sql(gDRGlobal2Bimoneda, 5))
        _sql = _sql.Replace("$DRGLOBAL3BIMONEDA$", Vb2Sql(gDRGlobal3Bimoneda, 5))
        _sql = _sql.Replace("$DRGLOBAL4BIMONEDA$", Vb2Sql(gDRGlobal4Bimoneda, 5))
        _sql = _sql.Replace("$DRGLOBAL5BIMONEDA$", Vb2Sql(gDRGlobal5Bimoneda, 5))
        ' The percentage slots here start at 2 because the first percentage column, PorcentajeDR,
        ' is filled by the $PORCENTAJEDR$ slot near the top. The ValPorcentajeDr slots that follow
        ' run from 1 to 5.
        _sql = _sql.Replace("$PORCENTAJEDR2$", Vb2Sql(gPorcentajeDr2, 5))
        _sql = _sql.Replace("$PORCENTAJEDR3$", Vb2Sql(gPorcentajeDr3, 5))
        _sql = _sql.Replace("$PORCENTAJEDR4$", Vb2Sql(gPorcentajeDr4, 5))
        _sql = _sql.Replace("$PORCENTAJEDR5$", Vb2Sql(gPorcentajeDr5, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR1$", Vb2Sql(gValPorcentajeDr1, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR2$", Vb2Sql(gValPorcentajeDr2, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR3$", Vb2Sql(gValPorcentajeDr3, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR4$", Vb2Sql(gValPorcentajeDr4, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR5$", Vb2Sql(gValPorcentajeDr5, 5))
        ' The Ingreso and Bimoneda variants of ValPorcentajeDr keep the same five-slot layout and
        ' the same second argument as the plain ones.
        _sql = _sql.Replace("$VALPORCENTAJEDR1INGRESO$", Vb2Sql(gValPorcentajeDr1Ingreso, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR2INGRESO$", Vb2Sql(gValPorcentajeDr2Ingreso, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR3INGRESO$", Vb2Sql(gValPorcentajeDr3Ingreso, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR4INGRESO$", Vb2Sql(gValPorcentajeDr4Ingreso, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR5INGRESO$", Vb2Sql(gValPorcentajeDr5Ingreso, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR1BIMONEDA$", Vb2Sql(gValPorcentajeDr1Bimoneda, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR2BIMONEDA$", Vb2Sql(gValPorcentajeDr2Bimoneda, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR3BIMONEDA$", Vb2Sql(gValPorcentajeDr3Bimoneda, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR4BIMONEDA$", Vb2Sql(gValPorcentajeDr4Bimoneda, 5))
        _sql = _sql.Replace("$VALPORCENTAJEDR5BIMONEDA$", Vb2Sql(gValPorcentajeDr5Bimoneda, 5))
        ' CostoBimoneda, CupBimoneda and MontoAsignado are the last unquoted slots. They fill the
        ' three numeric columns just before the two Origen columns.
        _sql = _sql.Replace("$COSTOBIMONEDA$", Vb2Sql(gCostoBimoneda, 5))
        _sql = _sql.Replace("$CUPBIMONEDA$", Vb2Sql(gCupBimoneda, 5))
        _sql = _sql.Replace("$MONTOASIGNADO$", Vb2Sql(gMontoAsignado, 5))
        ' These two slot names are in mixed case, unlike all the others, and the template writes
        ' them the same way. Spelling one in upper case here would match nothing and leave the
        ' slot text in place. The space before OrigenCodigo in the template is only whitespace to
        ' SQL.
        _sql = _sql.Replace("$OrigenIngreso$", Vb2Sql(gOrigenIngreso, 8))
        _sql = _sql.Replace("$OrigenCodigo$", Vb2Sql(gOrigenCodigo, 8))

        ' Assigning to the function name sets the return value. Any slot that found no matching
        ' Replace call is returned as literal $NAME$ text inside the SQL.
        GetSqlInsert = _sql
    End Function

End Class
