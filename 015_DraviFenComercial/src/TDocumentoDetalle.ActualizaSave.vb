' Copies the line's current working values, the fields prefixed g, into their matching gSave_
' fields, so the object holds a snapshot of itself beside the live values. The method takes no
' arguments, returns nothing and only reads the g fields, so calling it twice in a row gives the
' same snapshot. It can be called at any time; each call overwrites the previous snapshot as a
' whole. With Option Strict Off, a pair of fields with different declared types is converted
' implicitly at run time instead of being rejected when compiling.
Option Strict Off

Partial Public Class TDocumentoDetalle

    ''' <summary>
    ''' Plain field-to-field assignments with no checks or branches. A value that is zero, empty or
    ''' Nothing is copied as it stands, and no field is skipped or recalculated. If an implicit
    ''' conversion throws, the fields above that line already hold the new snapshot and those below
    ''' keep the old one.
    ''' </summary>
    Public Sub ActualizaSave()
        ' Identity and main amount fields come first. The assignments do not depend on each other,
        ' so their order has no effect on the result unless a conversion fails partway.
        gSave_Linea = gLinea
        gSave_Secuencia = gSecuencia
        gSave_Cantidad = gCantidad
        gSave_Precio = gPrecio
        gSave_PorcentajeDR = gPorcentajeDR
        gSave_SubTotal = gSubTotal
        gSave_Impuesto = gImpuesto
        gSave_Neto = gNeto
        gSave_DRGlobal = gDRGlobal
        gSave_Costo = gCosto
        gSave_Total = gTotal
        gSave_PrecioAjustado = gPrecioAjustado
        ' The Ingreso fields form a parallel set of unit, quantity and amounts beside the main
        ' ones. They are copied apart from them, so a snapshot keeps both sets even when they
        ' disagree.
        gSave_UnidadIngreso = gUnidadIngreso
        gSave_CantidadIngreso = gCantidadIngreso
        gSave_PrecioIngreso = gPrecioIngreso
        gSave_SubTotalIngreso = gSubTotalIngreso
        gSave_ImpuestoIngreso = gImpuestoIngreso
        gSave_NetoIngreso = gNetoIngreso
        gSave_DRGlobalIngreso = gDRGlobalIngreso
        gSave_TotalIngreso = gTotalIngreso
        gSave_Serie = gSerie
        gSave_Lote = gLote
        gSave_FechaVcto = gFechaVcto
        ' The origin-document fields are copied as plain values. Nothing here checks that the
        ' referenced document still exists.
        gSave_TipoDoctoOrigen = gTipoDoctoOrigen
        gSave_CorrelativoOrigen = gCorrelativoOrigen
        gSave_SecuenciaOrigen = gSecuenciaOrigen
        gSave_Bodega = gBodega
        gSave_CentroCosto = gCentroCosto
        gSave_Proceso = gProceso
        gSave_FactorInventario = gFactorInventario
        gSave_FactorInvProyectado = gFactorInvProyectado
        gSave_FechaEntrega = gFechaEntrega
        gSave_CantidadAsignada = gCantidadAsignada
        gSave_Fecha = gFecha
        gSave_Nivel = gNivel
        gSave_SecciaProceso = gSecciaProceso
        gSave_Comentario = gComentario
        gSave_Vigente = gVigente
        gSave_FechaModif = gFechaModif
        ' Aux_valor1 to Aux_valor20 are copied one by one. Changing how many there are means
        ' adding or removing a matching gSave_ field and its line here.
        gSave_Aux_valor1 = gAux_valor1
        gSave_Aux_valor2 = gAux_valor2
        gSave_Aux_valor3 = gAux_valor3
        gSave_Aux_valor4 = gAux_valor4
        gSave_Aux_valor5 = gAux_valor5
        gSave_Aux_valor6 = gAux_valor6
        gSave_Aux_valor7 = gAux_valor7
        gSave_Aux_valor8 = gAux_valor8
        gSave_Aux_valor9 = gAux_valor9
        gSave_Aux_valor10 = gAux_valor10
        gSave_Aux_valor11 = gAux_valor11
        gSave_Aux_valor12 = gAux_valor12
        gSave_Aux_valor13 = gAux_valor13
        gSave_Aux_valor14 = gAux_valor14
        gSave_Aux_valor15 = gAux_valor15
        gSave_Aux_valor16 = gAux_valor16
        gSave_Aux_valor17 = gAux_valor17
        gSave_Aux_valor18 = gAux_valor18
        gSave_Aux_valor19 = gAux_valor19
        gSave_Aux_valor20 = gAux_valor20
        ' Valor1 to Valor20 are copied the same way as the Aux_valor set just above.
        gSave_Valor1 = gValor1
        gSave_Valor2 = gValor2
        gSave_Valor3 = gValor3
        gSave_Valor4 = gValor4
        gSave_Valor5 = gValor5
        gSave_Valor6 = gValor6
        gSave_Valor7 = gValor7
        gSave_Valor8 = gValor8
        gSave_Valor9 = gValor9
        gSave_Valor10 = gValor10
        gSave_Valor11 = gValor11
        gSave_Valor12 = gValor12
        gSave_Valor13 = gValor13
        gSave_Valor14 = gValor14
        gSave_Valor15 = gValor15
        gSave_Valor16 = gValor16
        gSave_Valor17 = gValor17
        gSave_Valor18 = gValor18
        gSave_Valor19 = gValor19
        gSave_Valor20 = gValor20
        gSave_CUP = gCUP
        gSave_Ubicacion = gUbicacion
        gSave_Ubicacion2 = gUbicacion2
        gSave_Cuenta = gCuenta
        gSave_RFGrupo1 = gRFGrupo1
        gSave_RFGrupo2 = gRFGrupo2
        gSave_RFGrupo3 = gRFGrupo3
        gSave_Estado_Prod = gEstado_Prod
        gSave_Placa = gPlaca
        gSave_Transportista = gTransportista
        gSave_TipoPallet = gTipoPallet
        gSave_TipoCaja = gTipoCaja
        gSave_FactorImpto = gFactorImpto
        gSave_SeriePrint = gSeriePrint
        ' The Bimoneda amounts are a third parallel set of price and totals. They are snapshotted
        ' independently of the main and Ingreso amounts.
        gSave_PrecioBimoneda = gPrecioBimoneda
        gSave_SubtotalBimoneda = gSubtotalBimoneda
        gSave_ImpuestoBimoneda = gImpuestoBimoneda
        gSave_NetoBimoneda = gNetoBimoneda
        gSave_DrGlobalBimoneda = gDrGlobalBimoneda
        gSave_TotalBimoneda = gTotalBimoneda
        gSave_PrecioListaP = gPrecioListaP
        ' Analisis1 to Analisis30 are copied in numeric order. A field left out of this list would
        ' keep its previous saved value after the call.
        gSave_Analisis1 = gAnalisis1
        gSave_Analisis2 = gAnalisis2
        gSave_Analisis3 = gAnalisis3
        gSave_Analisis4 = gAnalisis4
        gSave_Analisis5 = gAnalisis5
        gSave_Analisis6 = gAnalisis6
        gSave_Analisis7 = gAnalisis7
        gSave_Analisis8 = gAnalisis8
        gSave_Analisis9 = gAnalisis9
        gSave_Analisis10 = gAnalisis10
        gSave_Analisis11 = gAnalisis11
        gSave_Analisis12 = gAnalisis12
        gSave_Analisis13 = gAnalisis13
        gSave_Analisis14 = gAnalisis14
        gSave_Analisis15 = gAnalisis15
        gSave_Analisis16 = gAnalisis16
        gSave_Analisis17 = gAnalisis17
        gSave_Analisis18 = gAnalisis18
        gSave_Analisis19 = gAnalisis19
        gSave_Analisis20 = gAnalisis20
        gSave_Analisis21 = gAnalisis21
        gSave_Analisis22 = gAnalisis22
        gSave_Analisis23 = gAnalisis23
        gSave_Analisis24 = gAnalisis24
        gSave_Analisis25 = gAnalisis25
        gSave_Analisis26 = gAnalisis26
        gSave_Analisis27 = gAnalisis27
        gSave_Analisis28 = gAnalisis28
        gSave_Analisis29 = gAnalisis29
        gSave_Analisis30 = gAnalisis30
        gSave_FechaVigenciaLp = gFechaVigenciaLp
        gSave_LoteDestino = gLoteDestino
        gSave_SerieDestino = gSerieDestino
        gSave_UniMedDynamic = gUniMedDynamic
        gSave_ProdAlias = gProdAlias
        gSave_DoctoOrigenVal = gDoctoOrigenVal
        ' DRGlobal1 to DRGlobal5 appear in main, Ingreso and Bimoneda forms, giving fifteen
        ' assignments. This matches the three parallel amount sets above.
        gSave_DRGlobal1 = gDRGlobal1
        gSave_DRGlobal2 = gDRGlobal2
        gSave_DRGlobal3 = gDRGlobal3
        gSave_DRGlobal4 = gDRGlobal4
        gSave_DRGlobal5 = gDRGlobal5
        gSave_DRGlobal1Ingreso = gDRGlobal1Ingreso
        gSave_DRGlobal2Ingreso = gDRGlobal2Ingreso
        gSave_DRGlobal3Ingreso = gDRGlobal3Ingreso
        gSave_DRGlobal4Ingreso = gDRGlobal4Ingreso
        gSave_DRGlobal5Ingreso = gDRGlobal5Ingreso
        gSave_DRGlobal1Bimoneda = gDRGlobal1Bimoneda
        gSave_DRGlobal2Bimoneda = gDRGlobal2Bimoneda
        gSave_DRGlobal3Bimoneda = gDRGlobal3Bimoneda
        gSave_DRGlobal4Bimoneda = gDRGlobal4Bimoneda
        gSave_DRGlobal5Bimoneda = gDRGlobal5Bimoneda
        ' This list starts at PorcentajeDr2 because the first percentage is copied earlier under
        ' the name gPorcentajeDR. The ValPorcentajeDr fields below do start at 1.
        gSave_PorcentajeDr2 = gPorcentajeDr2
        gSave_PorcentajeDr3 = gPorcentajeDr3
        gSave_PorcentajeDr4 = gPorcentajeDr4
        gSave_PorcentajeDr5 = gPorcentajeDr5
        gSave_ValPorcentajeDr1 = gValPorcentajeDr1
        gSave_ValPorcentajeDr2 = gValPorcentajeDr2
        gSave_ValPorcentajeDr3 = gValPorcentajeDr3
        gSave_ValPorcentajeDr4 = gValPorcentajeDr4
        gSave_ValPorcentajeDr5 = gValPorcentajeDr5
        gSave_ValPorcentajeDr1Ingreso = gValPorcentajeDr1Ingreso
        gSave_ValPorcentajeDr2Ingreso = gValPorcentajeDr2Ingreso
        gSave_ValPorcentajeDr3Ingreso = gValPorcentajeDr3Ingreso
        gSave_ValPorcentajeDr4Ingreso = gValPorcentajeDr4Ingreso
        gSave_ValPorcentajeDr5Ingreso = gValPorcentajeDr5Ingreso
        gSave_ValPorcentajeDr1Bimoneda = gValPorcentajeDr1Bimoneda
        gSave_ValPorcentajeDr2Bimoneda = gValPorcentajeDr2Bimoneda
        gSave_ValPorcentajeDr3Bimoneda = gValPorcentajeDr3Bimoneda
        gSave_ValPorcentajeDr4Bimoneda = gValPorcentajeDr4Bimoneda
        gSave_ValPorcentajeDr5Bimoneda = gValPorcentajeDr5Bimoneda
        gSave_CostoBimoneda = gCostoBimoneda
        gSave_CupBimoneda = gCupBimoneda
        ' This is the last pair. A new g field added to the class is only part of the snapshot
        ' once a gSave_ counterpart exists and is assigned in this method.
        gSave_MontoAsignado = gMontoAsignado
    End Sub

End Class
