' Reports whether any field of the object has changed since a baseline was recorded, by comparing
' every working field (prefix g) against its saved copy (prefix gSave_). The baseline values must
' already be in place before this property is read. Otherwise the comparison measures against
' whatever the saved fields last held, not against the stored record. The property only reads
' state and never resets the baseline, so it keeps returning True until the saved fields are
' brought back into line with the working ones. With Option Strict Off, each comparison may rely
' on implicit conversions between the paired fields.
Option Strict Off
Option Explicit On

Imports System.Math
Imports DraviFen.AccesoDatos
Imports DraviFen.AccesoDatos.Persistencia
Imports DraviFen.Comercial.Contable

Partial Public Class TDocumentoDetalle

    ''' <summary>
    ''' Read-only change flag, rebuilt on every read from the field pairs rather than cached. It
    ''' starts as False and turns True only when at least one pair differs. No field is written, so
    ''' reading it any number of times leaves the object unchanged. Detection covers exactly the
    ''' pairs listed in the condition below. A new persisted field must be added here as a g/gSave_
    ''' pair, or edits to it alone will report no change and may be treated as nothing to save.
    ''' </summary>
    Public ReadOnly Property RecordModified() As Boolean
        Get
            'Returns TRUE if changed
            RecordModified = False
            ' One long Or chain over every saved/working pair. Unlike OrElse, Or evaluates every
            ' comparison even after an earlier one is already True, so each read touches all
            ' listed pairs. The result is the same either way. For example, if gCantidad and
            ' gSave_Cantidad are both 5 but gPrecio is 120 while gSave_Precio is 100, the chain
            ' evaluates to True. If every pair holds equal values, it stays False. The final pair
            ' is written current-first (gProducto <> gSave_Producto) instead of saved-first like
            ' the others. Because <> is symmetric, the operand order does not change the outcome.
            If gSave_Linea <> gLinea Or _
               gSave_Secuencia <> gSecuencia Or _
               gSave_Cantidad <> gCantidad Or _
               gSave_Precio <> gPrecio Or _
               gSave_PorcentajeDR <> gPorcentajeDR Or _
               gSave_SubTotal <> gSubTotal Or _
               gSave_Impuesto <> gImpuesto Or _
               gSave_Neto <> gNeto Or _
               gSave_DRGlobal <> gDRGlobal Or _
               gSave_Costo <> gCosto Or _
               gSave_Total <> gTotal Or _
               gSave_PrecioAjustado <> gPrecioAjustado Or _
               gSave_UnidadIngreso <> gUnidadIngreso Or _
               gSave_CantidadIngreso <> gCantidadIngreso Or _
               gSave_PrecioIngreso <> gPrecioIngreso Or _
               gSave_SubTotalIngreso <> gSubTotalIngreso Or _
               gSave_ImpuestoIngreso <> gImpuestoIngreso Or _
               gSave_NetoIngreso <> gNetoIngreso Or _
               gSave_DRGlobalIngreso <> gDRGlobalIngreso Or _
               gSave_TotalIngreso <> gTotalIngreso Or _
               gSave_Serie <> gSerie Or _
               gSave_Lote <> gLote Or _
               gSave_FechaVcto <> gFechaVcto Or _
               gSave_TipoDoctoOrigen <> gTipoDoctoOrigen Or _
               gSave_CorrelativoOrigen <> gCorrelativoOrigen Or _
               gSave_SecuenciaOrigen <> gSecuenciaOrigen Or _
               gSave_Bodega <> gBodega Or _
               gSave_CentroCosto <> gCentroCosto Or _
               gSave_Proceso <> gProceso Or _
               gSave_FactorInventario <> gFactorInventario Or _
               gSave_FactorInvProyectado <> gFactorInvProyectado Or _
               gSave_FechaEntrega <> gFechaEntrega Or _
               gSave_CantidadAsignada <> gCantidadAsignada Or _
               gSave_Fecha <> gFecha Or _
               gSave_Nivel <> gNivel Or _
               gSave_SecciaProceso <> gSecciaProceso Or _
               gSave_Comentario <> gComentario Or _
               gSave_Vigente <> gVigente Or _
               gSave_FechaModif <> gFechaModif Or _
               gSave_Aux_valor1 <> gAux_valor1 Or _
               gSave_Aux_valor2 <> gAux_valor2 Or _
               gSave_Aux_valor3 <> gAux_valor3 Or _
               gSave_Aux_valor4 <> gAux_valor4 Or _
               gSave_Aux_valor5 <> gAux_valor5 Or _
               gSave_Aux_valor6 <> gAux_valor6 Or _
               gSave_Aux_valor7 <> gAux_valor7 Or _
               gSave_Aux_valor8 <> gAux_valor8 Or _
               gSave_Aux_valor9 <> gAux_valor9 Or _
               gSave_Aux_valor10 <> gAux_valor10 Or _
               gSave_Aux_valor11 <> gAux_valor11 Or _
               gSave_Aux_valor12 <> gAux_valor12 Or _
               gSave_Aux_valor13 <> gAux_valor13 Or _
               gSave_Aux_valor14 <> gAux_valor14 Or _
               gSave_Aux_valor15 <> gAux_valor15 Or _
               gSave_Aux_valor16 <> gAux_valor16 Or _
               gSave_Aux_valor17 <> gAux_valor17 Or _
               gSave_Aux_valor18 <> gAux_valor18 Or _
               gSave_Aux_valor19 <> gAux_valor19 Or _
               gSave_Aux_valor20 <> gAux_valor20 Or _
               gSave_Valor1 <> gValor1 Or _
               gSave_Valor2 <> gValor2 Or _
               gSave_Valor3 <> gValor3 Or _
               gSave_Valor4 <> gValor4 Or _
               gSave_Valor5 <> gValor5 Or _
               gSave_Valor6 <> gValor6 Or _
               gSave_Valor7 <> gValor7 Or _
               gSave_Valor8 <> gValor8 Or _
               gSave_Valor9 <> gValor9 Or _
               gSave_Valor10 <> gValor10 Or _
               gSave_Valor11 <> gValor11 Or _
               gSave_Valor12 <> gValor12 Or _
               gSave_Valor13 <> gValor13 Or _
               gSave_Valor14 <> gValor14 Or _
               gSave_Valor15 <> gValor15 Or _
               gSave_Valor16 <> gValor16 Or _
               gSave_Valor17 <> gValor17 Or _
               gSave_Valor18 <> gValor18 Or _
               gSave_Valor19 <> gValor19 Or _
               gSave_Valor20 <> gValor20 Or _
               gSave_CUP <> gCUP Or _
               gSave_Ubicacion <> gUbicacion Or _
               gSave_Ubicacion2 <> gUbicacion2 Or _
               gSave_Cuenta <> gCuenta Or _
               gSave_RFGrupo1 <> gRFGrupo1 Or _
               gSave_RFGrupo2 <> gRFGrupo2 Or _
               gSave_RFGrupo3 <> gRFGrupo3 Or _
               gSave_Estado_Prod <> gEstado_Prod Or _
               gSave_Placa <> gPlaca Or _
               gSave_Transportista <> gTransportista Or _
               gSave_TipoPallet <> gTipoPallet Or _
               gSave_TipoCaja <> gTipoCaja Or _
               gSave_FactorImpto <> gFactorImpto Or _
               gSave_SeriePrint <> gSeriePrint Or _
               gSave_PrecioBimoneda <> gPrecioBimoneda Or _
               gSave_SubtotalBimoneda <> gSubtotalBimoneda Or _
               gSave_ImpuestoBimoneda <> gImpuestoBimoneda Or _
               gSave_NetoBimoneda <> gNetoBimoneda Or _
               gSave_DrGlobalBimoneda <> gDrGlobalBimoneda Or _
               gSave_TotalBimoneda <> gTotalBimoneda Or _
               gSave_PrecioListaP <> gPrecioListaP Or _
               gSave_Analisis1 <> gAnalisis1 Or _
               gSave_Analisis2 <> gAnalisis2 Or _
               gSave_Analisis3 <> gAnalisis3 Or _
               gSave_Analisis4 <> gAnalisis4 Or _
               gSave_Analisis5 <> gAnalisis5 Or _
               gSave_Analisis6 <> gAnalisis6 Or _
               gSave_Analisis7 <> gAnalisis7 Or _
               gSave_Analisis8 <> gAnalisis8 Or _
               gSave_Analisis9 <> gAnalisis9 Or _
               gSave_Analisis10 <> gAnalisis10 Or _
               gSave_Analisis11 <> gAnalisis11 Or _
               gSave_Analisis12 <> gAnalisis12 Or _
               gSave_Analisis13 <> gAnalisis13 Or _
               gSave_Analisis14 <> gAnalisis14 Or _
               gSave_Analisis15 <> gAnalisis15 Or _
               gSave_Analisis16 <> gAnalisis16 Or _
               gSave_Analisis17 <> gAnalisis17 Or _
               gSave_Analisis18 <> gAnalisis18 Or _
               gSave_Analisis19 <> gAnalisis19 Or _
               gSave_Analisis20 <> gAnalisis20 Or _
               gSave_Analisis21 <> gAnalisis21 Or _
               gSave_Analisis22 <> gAnalisis22 Or _
               gSave_Analisis23 <> gAnalisis23 Or _
               gSave_Analisis24 <> gAnalisis24 Or _
               gSave_Analisis25 <> gAnalisis25 Or _
               gSave_Analisis26 <> gAnalisis26 Or _
               gSave_Analisis27 <> gAnalisis27 Or _
               gSave_Analisis28 <> gAnalisis28 Or _
               gSave_Analisis29 <> gAnalisis29 Or _
               gSave_Analisis30 <> gAnalisis30 Or _
               gSave_FechaVigenciaLp <> gFechaVigenciaLp Or _
               gSave_LoteDestino <> gLoteDestino Or _
               gSave_SerieDestino <> gSerieDestino Or _
               gSave_UniMedDynamic <> gUniMedDynamic Or _
               gSave_ProdAlias <> gProdAlias Or _
               gSave_DoctoOrigenVal <> gDoctoOrigenVal Or _
               gSave_DRGlobal1 <> gDRGlobal1 Or _
               gSave_DRGlobal2 <> gDRGlobal2 Or _
               gSave_DRGlobal3 <> gDRGlobal3 Or _
               gSave_DRGlobal4 <> gDRGlobal4 Or _
               gSave_DRGlobal5 <> gDRGlobal5 Or _
               gSave_DRGlobal1Ingreso <> gDRGlobal1Ingreso Or _
               gSave_DRGlobal2Ingreso <> gDRGlobal2Ingreso Or _
               gSave_DRGlobal3Ingreso <> gDRGlobal3Ingreso Or _
               gSave_DRGlobal4Ingreso <> gDRGlobal4Ingreso Or _
               gSave_DRGlobal5Ingreso <> gDRGlobal5Ingreso Or _
               gSave_DRGlobal1Bimoneda <> gDRGlobal1Bimoneda Or _
               gSave_DRGlobal2Bimoneda <> gDRGlobal2Bimoneda Or _
               gSave_DRGlobal3Bimoneda <> gDRGlobal3Bimoneda Or _
               gSave_DRGlobal4Bimoneda <> gDRGlobal4Bimoneda Or _
               gSave_DRGlobal5Bimoneda <> gDRGlobal5Bimoneda Or _
               gSave_PorcentajeDr2 <> gPorcentajeDr2 Or _
               gSave_PorcentajeDr3 <> gPorcentajeDr3 Or _
               gSave_PorcentajeDr4 <> gPorcentajeDr4 Or _
               gSave_PorcentajeDr5 <> gPorcentajeDr5 Or _
               gSave_ValPorcentajeDr1 <> gValPorcentajeDr1 Or _
               gSave_ValPorcentajeDr2 <> gValPorcentajeDr2 Or _
               gSave_ValPorcentajeDr3 <> gValPorcentajeDr3 Or _
               gSave_ValPorcentajeDr4 <> gValPorcentajeDr4 Or _
               gSave_ValPorcentajeDr5 <> gValPorcentajeDr5 Or _
               gSave_ValPorcentajeDr1Ingreso <> gValPorcentajeDr1Ingreso Or _
               gSave_ValPorcentajeDr2Ingreso <> gValPorcentajeDr2Ingreso Or _
               gSave_ValPorcentajeDr3Ingreso <> gValPorcentajeDr3Ingreso Or _
               gSave_ValPorcentajeDr4Ingreso <> gValPorcentajeDr4Ingreso Or _
               gSave_ValPorcentajeDr5Ingreso <> gValPorcentajeDr5Ingreso Or _
               gSave_ValPorcentajeDr1Bimoneda <> gValPorcentajeDr1Bimoneda Or _
               gSave_ValPorcentajeDr2Bimoneda <> gValPorcentajeDr2Bimoneda Or _
               gSave_ValPorcentajeDr3Bimoneda <> gValPorcentajeDr3Bimoneda Or _
               gSave_ValPorcentajeDr4Bimoneda <> gValPorcentajeDr4Bimoneda Or _
               gSave_ValPorcentajeDr5Bimoneda <> gValPorcentajeDr5Bimoneda Or _
               gSave_CostoBimoneda <> gCostoBimoneda Or _
               gSave_CupBimoneda <> gCupBimoneda Or _
               gSave_MontoAsignado <> gMontoAsignado Or _
               gProducto <> gSave_Producto Then
                ' Reached when one or more pairs differ. The property never reports which field
                ' changed or how many did, only that the object no longer matches its baseline.
                ' Callers needing detail must compare the individual fields themselves. Since the
                ' default set just before the If is False, an unchanged object skips this branch
                ' and the getter returns False.
                RecordModified = True
            End If
        End Get
    End Property

End Class
