Partial Public Class TDocumentoDetalle

#Region " Domain Properties "

	'Local Variable

	'Local Old Variable

#End Region

#Region " User Method "

    'Clear Procedure
    Public Sub Clear()
        ' Resets every current and saved field of the line. gAuxNull is never assigned, so it
        ' keeps the default DateTime (DateTime.MinValue), and every date field in both sets
        ' receives that value.
        Dim gAuxNull As DateTime

        ' All resets run inside one Try. If any assignment throws, the fields reset before it stay
        ' cleared and every field after it keeps its old value. The object is left half cleared,
        ' and the exception still reaches the caller.
        Try
            ' gLinea and gSecuencia go back to 0. A cleared object carries no line or sequence
            ' number from its previous contents until the caller assigns new ones.
            gLinea = 0
            gSecuencia = 0
            ' Assigning 0 to a String field relies on implicit conversion with Option Strict off.
            ' gCantidad becomes "0", not "", so after Clear the text amounts read "0" while
            ' descriptive text reads "". Before the first Clear, String fields are Nothing.
            gCantidad = 0
            ' The amounts from gPrecio to gPrecioAjustado are each set to 0. None of them keeps a
            ' figure from the line that was loaded before.
            gPrecio = 0
            gPorcentajeDR = 0
            gSubTotal = 0
            gImpuesto = 0
            gNeto = 0
            gDRGlobal = 0
            gCosto = 0
            gTotal = 0
            gPrecioAjustado = 0
            ' gUnidadIngreso is the only field in the Ingreso group reset with "" instead of 0.
            ' The seven fields from gCantidadIngreso to gTotalIngreso are set to 0.
            gUnidadIngreso = ""
            gCantidadIngreso = 0
            gPrecioIngreso = 0
            gSubTotalIngreso = 0
            gImpuestoIngreso = 0
            gNetoIngreso = 0
            gDRGlobalIngreso = 0
            gTotalIngreso = 0
            ' gSerie and gLote are cleared here. Their counterparts gLoteDestino and gSerieDestino
            ' are cleared further down, so every serie/lote field is empty after Clear.
            gSerie = ""
            gLote = ""
            ' Every date field, current and saved, goes through gAuxNull rather than a literal, so
            ' all of them end up with the same value.
            gFechaVcto = gAuxNull
            ' gTipoDoctoOrigen, gCorrelativoOrigen and gSecuenciaOrigen are cleared together, the
            ' text to "" and both numbers to 0. A cleared line keeps no partial origin reference,
            ' and gDoctoOrigenVal is emptied later as well.
            gTipoDoctoOrigen = ""
            gCorrelativoOrigen = 0
            gSecuenciaOrigen = 0
            gBodega = ""
            gCentroCosto = ""
            gProceso = ""
            ' gFactorInventario and gFactorInvProyectado are both reset to 0, not 1.
            gFactorInventario = 0
            gFactorInvProyectado = 0
            gFechaEntrega = gAuxNull
            gCantidadAsignada = 0
            gFecha = gAuxNull
            gNivel = 0
            gSecciaProceso = 0
            gComentario = ""
            ' gVigente gets the empty text rather than any flag value. A cleared line holds no
            ' vigente setting until one is assigned.
            gVigente = ""
            gFechaModif = gAuxNull
            ' The 20 gAux_valor fields and the 20 gValor fields are each cleared to "" in their
            ' own statement. A new numbered field needs a reset line here and a gSave_ twin in the
            ' second block, or it would survive Clear.
            gAux_valor1 = ""
            gAux_valor2 = ""
            gAux_valor3 = ""
            gAux_valor4 = ""
            gAux_valor5 = ""
            gAux_valor6 = ""
            gAux_valor7 = ""
            gAux_valor8 = ""
            gAux_valor9 = ""
            gAux_valor10 = ""
            gAux_valor11 = ""
            gAux_valor12 = ""
            gAux_valor13 = ""
            gAux_valor14 = ""
            gAux_valor15 = ""
            gAux_valor16 = ""
            gAux_valor17 = ""
            gAux_valor18 = ""
            gAux_valor19 = ""
            gAux_valor20 = ""
            gValor1 = ""
            gValor2 = ""
            gValor3 = ""
            gValor4 = ""
            gValor5 = ""
            gValor6 = ""
            gValor7 = ""
            gValor8 = ""
            gValor9 = ""
            gValor10 = ""
            gValor11 = ""
            gValor12 = ""
            gValor13 = ""
            gValor14 = ""
            gValor15 = ""
            gValor16 = ""
            gValor17 = ""
            gValor18 = ""
            gValor19 = ""
            gValor20 = ""
            ' gCUP is reset here, and its Bimoneda counterpart gCupBimoneda is reset near the end
            ' of this block.
            gCUP = 0
            gUbicacion = ""
            gUbicacion2 = ""
            gCuenta = ""
            gRFGrupo1 = ""
            gRFGrupo2 = ""
            gRFGrupo3 = ""
            gEstado_Prod = ""
            gPlaca = ""
            gTransportista = ""
            gTipoPallet = ""
            gTipoCaja = ""
            gFactorImpto = 0
            gSeriePrint = ""
            ' The Bimoneda amounts run from gPrecioBimoneda to gTotalBimoneda, with gCostoBimoneda
            ' and gCupBimoneda further down. All of them are set to 0.
            gPrecioBimoneda = 0
            gSubtotalBimoneda = 0
            gImpuestoBimoneda = 0
            gNetoBimoneda = 0
            gDrGlobalBimoneda = 0
            gTotalBimoneda = 0
            gPrecioListaP = 0
            ' The 30 gAnalisis fields are all cleared to "", each in its own statement.
            gAnalisis1 = ""
            gAnalisis2 = ""
            gAnalisis3 = ""
            gAnalisis4 = ""
            gAnalisis5 = ""
            gAnalisis6 = ""
            gAnalisis7 = ""
            gAnalisis8 = ""
            gAnalisis9 = ""
            gAnalisis10 = ""
            gAnalisis11 = ""
            gAnalisis12 = ""
            gAnalisis13 = ""
            gAnalisis14 = ""
            gAnalisis15 = ""
            gAnalisis16 = ""
            gAnalisis17 = ""
            gAnalisis18 = ""
            gAnalisis19 = ""
            gAnalisis20 = ""
            gAnalisis21 = ""
            gAnalisis22 = ""
            gAnalisis23 = ""
            gAnalisis24 = ""
            gAnalisis25 = ""
            gAnalisis26 = ""
            gAnalisis27 = ""
            gAnalisis28 = ""
            gAnalisis29 = ""
            gAnalisis30 = ""
            ' gFechaVigenciaLp is the fifth and last date field in this block, after gFechaVcto,
            ' gFechaEntrega, gFecha and gFechaModif.
            gFechaVigenciaLp = gAuxNull
            gLoteDestino = ""
            gSerieDestino = ""
            gUniMedDynamic = 0
            gProdAlias = ""
            gDoctoOrigenVal = ""
            ' The numbered global discounts come in three sets of five (base, Ingreso and
            ' Bimoneda), 15 fields in all. Each is set to 0, and the same 15 appear in the saved
            ' block.
            gDRGlobal1 = 0
            gDRGlobal2 = 0
            gDRGlobal3 = 0
            gDRGlobal4 = 0
            gDRGlobal5 = 0
            gDRGlobal1Ingreso = 0
            gDRGlobal2Ingreso = 0
            gDRGlobal3Ingreso = 0
            gDRGlobal4Ingreso = 0
            gDRGlobal5Ingreso = 0
            gDRGlobal1Bimoneda = 0
            gDRGlobal2Bimoneda = 0
            gDRGlobal3Bimoneda = 0
            gDRGlobal4Bimoneda = 0
            gDRGlobal5Bimoneda = 0
            ' The gPorcentajeDr series starts at 2 because the unnumbered gPorcentajeDR was reset
            ' earlier with the main amounts. The gValPorcentajeDr series that follows runs 1 to 5
            ' in base, Ingreso and Bimoneda sets, another 15 fields.
            gPorcentajeDr2 = 0
            gPorcentajeDr3 = 0
            gPorcentajeDr4 = 0
            gPorcentajeDr5 = 0
            gValPorcentajeDr1 = 0
            gValPorcentajeDr2 = 0
            gValPorcentajeDr3 = 0
            gValPorcentajeDr4 = 0
            gValPorcentajeDr5 = 0
            gValPorcentajeDr1Ingreso = 0
            gValPorcentajeDr2Ingreso = 0
            gValPorcentajeDr3Ingreso = 0
            gValPorcentajeDr4Ingreso = 0
            gValPorcentajeDr5Ingreso = 0
            gValPorcentajeDr1Bimoneda = 0
            gValPorcentajeDr2Bimoneda = 0
            gValPorcentajeDr3Bimoneda = 0
            gValPorcentajeDr4Bimoneda = 0
            gValPorcentajeDr5Bimoneda = 0
            gCostoBimoneda = 0
            gCupBimoneda = 0
            ' gMontoAsignado is the last current field. The saved block below resets the same list
            ' in the same order with a gSave_ prefix, so the two lists can be compared line by
            ' line when one is edited.
            gMontoAsignado = 0

			' The saved copies are reset in the same call. After Clear, neither set keeps any
			' value from the line held before.
			gSave_Linea = 0
			gSave_Secuencia = 0
			' Here 0 is a Double zero. The matching current field holds the text "0".
			gSave_Cantidad = 0
			gSave_Precio = 0
			gSave_PorcentajeDR = 0
			gSave_SubTotal = 0
			gSave_Impuesto = 0
			gSave_Neto = 0
			gSave_DRGlobal = 0
			gSave_Costo = 0
			gSave_Total = 0
			gSave_PrecioAjustado = 0
			gSave_UnidadIngreso = ""
			gSave_CantidadIngreso = 0
			gSave_PrecioIngreso = 0
			gSave_SubTotalIngreso = 0
			gSave_ImpuestoIngreso = 0
			gSave_NetoIngreso = 0
			gSave_DRGlobalIngreso = 0
			gSave_TotalIngreso = 0
			gSave_Serie = ""
			gSave_Lote = ""
			' gSave_FechaVcto is the first of the five saved date fields. Like the current ones,
			' each takes gAuxNull.
			gSave_FechaVcto = gAuxNull
			gSave_TipoDoctoOrigen = ""
			gSave_CorrelativoOrigen = 0
			gSave_SecuenciaOrigen = 0
			gSave_Bodega = ""
			gSave_CentroCosto = ""
			gSave_Proceso = ""
			gSave_FactorInventario = 0
			gSave_FactorInvProyectado = 0
			gSave_FechaEntrega = gAuxNull
			gSave_CantidadAsignada = 0
			gSave_Fecha = gAuxNull
			gSave_Nivel = 0
			gSave_SecciaProceso = 0
			gSave_Comentario = ""
			gSave_Vigente = ""
			gSave_FechaModif = gAuxNull
			gSave_Aux_valor1 = ""
			gSave_Aux_valor2 = ""
			gSave_Aux_valor3 = ""
			gSave_Aux_valor4 = ""
			gSave_Aux_valor5 = ""
			gSave_Aux_valor6 = ""
			gSave_Aux_valor7 = ""
			gSave_Aux_valor8 = ""
			gSave_Aux_valor9 = ""
			gSave_Aux_valor10 = ""
			gSave_Aux_valor11 = ""
			gSave_Aux_valor12 = ""
			gSave_Aux_valor13 = ""
			gSave_Aux_valor14 = ""
			gSave_Aux_valor15 = ""
			gSave_Aux_valor16 = ""
			gSave_Aux_valor17 = ""
			gSave_Aux_valor18 = ""
			gSave_Aux_valor19 = ""
			gSave_Aux_valor20 = ""
			gSave_Valor1 = ""
			gSave_Valor2 = ""
			gSave_Valor3 = ""
			gSave_Valor4 = ""
			gSave_Valor5 = ""
			gSave_Valor6 = ""
			gSave_Valor7 = ""
			gSave_Valor8 = ""
			gSave_Valor9 = ""
			gSave_Valor10 = ""
			gSave_Valor11 = ""
			gSave_Valor12 = ""
			gSave_Valor13 = ""
			gSave_Valor14 = ""
			gSave_Valor15 = ""
			gSave_Valor16 = ""
			gSave_Valor17 = ""
			gSave_Valor18 = ""
			gSave_Valor19 = ""
			gSave_Valor20 = ""
			' gSave_CUP pairs with gCUP above. Its Bimoneda twin gSave_CupBimoneda comes at the
			' end of the block.
			gSave_CUP = 0
			gSave_Ubicacion = ""
			gSave_Ubicacion2 = ""
			gSave_Cuenta = ""
			gSave_RFGrupo1 = ""
			gSave_RFGrupo2 = ""
			gSave_RFGrupo3 = ""
			gSave_Estado_Prod = ""
			gSave_Placa = ""
			gSave_Transportista = ""
			gSave_TipoPallet = ""
			gSave_TipoCaja = ""
			gSave_FactorImpto = 0
			gSave_SeriePrint = ""
			gSave_PrecioBimoneda = 0
			gSave_SubtotalBimoneda = 0
			gSave_ImpuestoBimoneda = 0
			gSave_NetoBimoneda = 0
			gSave_DrGlobalBimoneda = 0
			gSave_TotalBimoneda = 0
			gSave_PrecioListaP = 0
			gSave_Analisis1 = ""
			gSave_Analisis2 = ""
			gSave_Analisis3 = ""
			gSave_Analisis4 = ""
			gSave_Analisis5 = ""
			gSave_Analisis6 = ""
			gSave_Analisis7 = ""
			gSave_Analisis8 = ""
			gSave_Analisis9 = ""
			gSave_Analisis10 = ""
			gSave_Analisis11 = ""
			gSave_Analisis12 = ""
			gSave_Analisis13 = ""
			gSave_Analisis14 = ""
			gSave_Analisis15 = ""
			gSave_Analisis16 = ""
			gSave_Analisis17 = ""
			gSave_Analisis18 = ""
			gSave_Analisis19 = ""
			gSave_Analisis20 = ""
			gSave_Analisis21 = ""
			gSave_Analisis22 = ""
			gSave_Analisis23 = ""
			gSave_Analisis24 = ""
			gSave_Analisis25 = ""
			gSave_Analisis26 = ""
			gSave_Analisis27 = ""
			gSave_Analisis28 = ""
			gSave_Analisis29 = ""
			gSave_Analisis30 = ""
			gSave_FechaVigenciaLp = gAuxNull
			gSave_LoteDestino = ""
			gSave_SerieDestino = ""
			gSave_UniMedDynamic = 0
			gSave_ProdAlias = ""
			gSave_DoctoOrigenVal = ""
			' The saved global discounts repeat the base, Ingreso and Bimoneda sets of five, all
			' set to 0.
			gSave_DRGlobal1 = 0
			gSave_DRGlobal2 = 0
			gSave_DRGlobal3 = 0
			gSave_DRGlobal4 = 0
			gSave_DRGlobal5 = 0
			gSave_DRGlobal1Ingreso = 0
			gSave_DRGlobal2Ingreso = 0
			gSave_DRGlobal3Ingreso = 0
			gSave_DRGlobal4Ingreso = 0
			gSave_DRGlobal5Ingreso = 0
			gSave_DRGlobal1Bimoneda = 0
			gSave_DRGlobal2Bimoneda = 0
			gSave_DRGlobal3Bimoneda = 0
			gSave_DRGlobal4Bimoneda = 0
			gSave_DRGlobal5Bimoneda = 0
			gSave_PorcentajeDr2 = 0
			gSave_PorcentajeDr3 = 0
			gSave_PorcentajeDr4 = 0
			gSave_PorcentajeDr5 = 0
			gSave_ValPorcentajeDr1 = 0
			gSave_ValPorcentajeDr2 = 0
			gSave_ValPorcentajeDr3 = 0
			gSave_ValPorcentajeDr4 = 0
			gSave_ValPorcentajeDr5 = 0
			gSave_ValPorcentajeDr1Ingreso = 0
			gSave_ValPorcentajeDr2Ingreso = 0
			gSave_ValPorcentajeDr3Ingreso = 0
			gSave_ValPorcentajeDr4Ingreso = 0
			gSave_ValPorcentajeDr5Ingreso = 0
			gSave_ValPorcentajeDr1Bimoneda = 0
			gSave_ValPorcentajeDr2Bimoneda = 0
			gSave_ValPorcentajeDr3Bimoneda = 0
			gSave_ValPorcentajeDr4Bimoneda = 0
			gSave_ValPorcentajeDr5Bimoneda = 0
			gSave_CostoBimoneda = 0
			gSave_CupBimoneda = 0
			' This is the last saved field. Once this line runs without an exception, both sets
			' are fully reset.
			gSave_MontoAsignado = 0

        Catch ex As Exception

            ' The Catch adds no handling or rollback of its own and only passes the exception on.
            Throw ex

        End Try

    End Sub
#End Region

End Class
