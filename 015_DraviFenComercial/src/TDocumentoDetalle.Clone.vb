' Adds copying and database write helpers to a document detail row held as one field per column,
' with a second gSave_ set of fields alongside most of them. Clone builds a new instance through
' the constructor with the same timeout, then copies every listed current field, every listed
' gSave_ field and the connection string by plain assignment. Create, Delete and Update each get
' SQL text from their own builder, pass it to the caller's SQL object through Write, and return
' what Write returns. GetSqlDelete fills a text template with the row's empresa, tipo docto,
' correlativo and secuencia. GetColumnNumber turns an ANALISIS column name into its position from
' 1 to 30. With Option Strict Off, several of these methods depend on implicit conversions, such
' as a SQL.Results value returned as Long and a non-string value passed to String.Replace.
Option Strict Off
Option Explicit On

Imports DraviFen.AccesoDatos

Partial Public Class TDocumentoDetalle

    ''' <summary>
    ''' Returns a separate TDocumentoDetalle with the same field values. Each field is copied by
    ''' assignment, so value-type fields are independent afterwards, but any reference-type field
    ''' ends up pointing at the same object in both instances. A field left off this list keeps
    ''' whatever the constructor gives it, so a new field added to the class must also be added here
    ''' or the clone will silently lose it.
    ''' </summary>
    Public Function Clone() As TDocumentoDetalle
        ' The timeout goes in through the constructor rather than the assignment block, so the
        ' clone starts with the same timeout before any other field is set.
        Dim detalleClone As New TDocumentoDetalle(Me.gTimeOut)
        With detalleClone
            ' The clone gets the same empresa, tipo docto, correlativo and secuencia that
            ' GetSqlDelete puts in its WHERE clause. Calling Delete on the clone therefore targets
            ' the source row unless those key fields are changed first.
            .gEmpresa = Me.gEmpresa
            .gLinea = Me.gLinea
            .gSecuencia = Me.gSecuencia
            .gTipoDocto = Me.gTipoDocto
            .gCorrelativo = Me.gCorrelativo
            ' The quantity, price, tax, discount and cost figures are copied as stored values and
            ' are not recalculated, so the clone keeps whatever totals the source held, even if
            ' they no longer match its inputs.
            .gCantidad = Me.gCantidad
            .gPrecio = Me.gPrecio
            .gPorcentajeDR = Me.gPorcentajeDR
            .gSubTotal = Me.gSubTotal
            .gImpuesto = Me.gImpuesto
            .gNeto = Me.gNeto
            .gDRGlobal = Me.gDRGlobal
            .gCosto = Me.gCosto
            .gTotal = Me.gTotal
            .gPrecioAjustado = Me.gPrecioAjustado
            .gUnidadIngreso = Me.gUnidadIngreso
            .gCantidadIngreso = Me.gCantidadIngreso
            .gPrecioIngreso = Me.gPrecioIngreso
            .gSubTotalIngreso = Me.gSubTotalIngreso
            .gImpuestoIngreso = Me.gImpuestoIngreso
            .gNetoIngreso = Me.gNetoIngreso
            .gDRGlobalIngreso = Me.gDRGlobalIngreso
            .gTotalIngreso = Me.gTotalIngreso
            .gSerie = Me.gSerie
            .gLote = Me.gLote
            .gFechaVcto = Me.gFechaVcto
            .gTipoDoctoOrigen = Me.gTipoDoctoOrigen
            .gCorrelativoOrigen = Me.gCorrelativoOrigen
            .gSecuenciaOrigen = Me.gSecuenciaOrigen
            .gBodega = Me.gBodega
            .gCentroCosto = Me.gCentroCosto
            .gProceso = Me.gProceso
            .gFactorInventario = Me.gFactorInventario
            .gFactorInvProyectado = Me.gFactorInvProyectado
            .gFechaEntrega = Me.gFechaEntrega
            .gCantidadAsignada = Me.gCantidadAsignada
            .gFecha = Me.gFecha
            .gNivel = Me.gNivel
            .gSecciaProceso = Me.gSecciaProceso
            .gComentario = Me.gComentario
            .gVigente = Me.gVigente
            .gFechaModif = Me.gFechaModif
            .gAux_valor1 = Me.gAux_valor1
            .gAux_valor2 = Me.gAux_valor2
            .gAux_valor3 = Me.gAux_valor3
            .gAux_valor4 = Me.gAux_valor4
            .gAux_valor5 = Me.gAux_valor5
            .gAux_valor6 = Me.gAux_valor6
            .gAux_valor7 = Me.gAux_valor7
            .gAux_valor8 = Me.gAux_valor8
            .gAux_valor9 = Me.gAux_valor9
            .gAux_valor10 = Me.gAux_valor10
            .gAux_valor11 = Me.gAux_valor11
            .gAux_valor12 = Me.gAux_valor12
            .gAux_valor13 = Me.gAux_valor13
            .gAux_valor14 = Me.gAux_valor14
            .gAux_valor15 = Me.gAux_valor15
            .gAux_valor16 = Me.gAux_valor16
            .gAux_valor17 = Me.gAux_valor17
            .gAux_valor18 = Me.gAux_valor18
            .gAux_valor19 = Me.gAux_valor19
            .gAux_valor20 = Me.gAux_valor20
            ' The Valor1 to Valor20 fields are copied in the same order as the Aux_valor group
            ' above. Keep the two groups lined up when adding a slot so that none is missed.
            .gValor1 = Me.gValor1
            .gValor2 = Me.gValor2
            .gValor3 = Me.gValor3
            .gValor4 = Me.gValor4
            .gValor5 = Me.gValor5
            .gValor6 = Me.gValor6
            .gValor7 = Me.gValor7
            .gValor8 = Me.gValor8
            .gValor9 = Me.gValor9
            .gValor10 = Me.gValor10
            .gValor11 = Me.gValor11
            .gValor12 = Me.gValor12
            .gValor13 = Me.gValor13
            .gValor14 = Me.gValor14
            .gValor15 = Me.gValor15
            .gValor16 = Me.gValor16
            .gValor17 = Me.gValor17
            .gValor18 = Me.gValor18
            .gValor19 = Me.gValor19
            .gValor20 = Me.gValor20
            .gCUP = Me.gCUP
            .gUbicacion = Me.gUbicacion
            .gUbicacion2 = Me.gUbicacion2
            .gCuenta = Me.gCuenta
            .gRFGrupo1 = Me.gRFGrupo1
            .gRFGrupo2 = Me.gRFGrupo2
            .gRFGrupo3 = Me.gRFGrupo3
            .gEstado_Prod = Me.gEstado_Prod
            .gPlaca = Me.gPlaca
            .gTransportista = Me.gTransportista
            .gTipoPallet = Me.gTipoPallet
            .gTipoCaja = Me.gTipoCaja
            .gFactorImpto = Me.gFactorImpto
            .gSeriePrint = Me.gSeriePrint
            .gPrecioBimoneda = Me.gPrecioBimoneda
            .gSubtotalBimoneda = Me.gSubtotalBimoneda
            .gImpuestoBimoneda = Me.gImpuestoBimoneda
            .gNetoBimoneda = Me.gNetoBimoneda
            .gDrGlobalBimoneda = Me.gDrGlobalBimoneda
            .gTotalBimoneda = Me.gTotalBimoneda
            .gPrecioListaP = Me.gPrecioListaP
            ' The thirty Analisis fields match the numbers that GetColumnNumber returns for
            ' ANALISIS1 through ANALISIS30.
            .gAnalisis1 = Me.gAnalisis1
            .gAnalisis2 = Me.gAnalisis2
            .gAnalisis3 = Me.gAnalisis3
            .gAnalisis4 = Me.gAnalisis4
            .gAnalisis5 = Me.gAnalisis5
            .gAnalisis6 = Me.gAnalisis6
            .gAnalisis7 = Me.gAnalisis7
            .gAnalisis8 = Me.gAnalisis8
            .gAnalisis9 = Me.gAnalisis9
            .gAnalisis10 = Me.gAnalisis10
            .gAnalisis11 = Me.gAnalisis11
            .gAnalisis12 = Me.gAnalisis12
            .gAnalisis13 = Me.gAnalisis13
            .gAnalisis14 = Me.gAnalisis14
            .gAnalisis15 = Me.gAnalisis15
            .gAnalisis16 = Me.gAnalisis16
            .gAnalisis17 = Me.gAnalisis17
            .gAnalisis18 = Me.gAnalisis18
            .gAnalisis19 = Me.gAnalisis19
            .gAnalisis20 = Me.gAnalisis20
            .gAnalisis21 = Me.gAnalisis21
            .gAnalisis22 = Me.gAnalisis22
            .gAnalisis23 = Me.gAnalisis23
            .gAnalisis24 = Me.gAnalisis24
            .gAnalisis25 = Me.gAnalisis25
            .gAnalisis26 = Me.gAnalisis26
            .gAnalisis27 = Me.gAnalisis27
            .gAnalisis28 = Me.gAnalisis28
            .gAnalisis29 = Me.gAnalisis29
            .gAnalisis30 = Me.gAnalisis30
            .gFechaVigenciaLp = Me.gFechaVigenciaLp
            .gLoteDestino = Me.gLoteDestino
            .gSerieDestino = Me.gSerieDestino
            .gUniMedDynamic = Me.gUniMedDynamic
            .gProdAlias = Me.gProdAlias
            .gDoctoOrigenVal = Me.gDoctoOrigenVal
            ' The five DRGlobal slots come in three parallel sets: plain, Ingreso and Bimoneda.
            ' The same holds for the ValPorcentajeDr groups below. Each set has to be copied in
            ' full or the clone's discount breakdown will be partial.
            .gDRGlobal1 = Me.gDRGlobal1
            .gDRGlobal2 = Me.gDRGlobal2
            .gDRGlobal3 = Me.gDRGlobal3
            .gDRGlobal4 = Me.gDRGlobal4
            .gDRGlobal5 = Me.gDRGlobal5
            .gDRGlobal1Ingreso = Me.gDRGlobal1Ingreso
            .gDRGlobal2Ingreso = Me.gDRGlobal2Ingreso
            .gDRGlobal3Ingreso = Me.gDRGlobal3Ingreso
            .gDRGlobal4Ingreso = Me.gDRGlobal4Ingreso
            .gDRGlobal5Ingreso = Me.gDRGlobal5Ingreso
            .gDRGlobal1Bimoneda = Me.gDRGlobal1Bimoneda
            .gDRGlobal2Bimoneda = Me.gDRGlobal2Bimoneda
            .gDRGlobal3Bimoneda = Me.gDRGlobal3Bimoneda
            .gDRGlobal4Bimoneda = Me.gDRGlobal4Bimoneda
            .gDRGlobal5Bimoneda = Me.gDRGlobal5Bimoneda
            .gPorcentajeDr2 = Me.gPorcentajeDr2
            .gPorcentajeDr3 = Me.gPorcentajeDr3
            .gPorcentajeDr4 = Me.gPorcentajeDr4
            .gPorcentajeDr5 = Me.gPorcentajeDr5
            .gValPorcentajeDr1 = Me.gValPorcentajeDr1
            .gValPorcentajeDr2 = Me.gValPorcentajeDr2
            .gValPorcentajeDr3 = Me.gValPorcentajeDr3
            .gValPorcentajeDr4 = Me.gValPorcentajeDr4
            .gValPorcentajeDr5 = Me.gValPorcentajeDr5
            .gValPorcentajeDr1Ingreso = Me.gValPorcentajeDr1Ingreso
            .gValPorcentajeDr2Ingreso = Me.gValPorcentajeDr2Ingreso
            .gValPorcentajeDr3Ingreso = Me.gValPorcentajeDr3Ingreso
            .gValPorcentajeDr4Ingreso = Me.gValPorcentajeDr4Ingreso
            .gValPorcentajeDr5Ingreso = Me.gValPorcentajeDr5Ingreso
            .gValPorcentajeDr1Bimoneda = Me.gValPorcentajeDr1Bimoneda
            .gValPorcentajeDr2Bimoneda = Me.gValPorcentajeDr2Bimoneda
            .gValPorcentajeDr3Bimoneda = Me.gValPorcentajeDr3Bimoneda
            .gValPorcentajeDr4Bimoneda = Me.gValPorcentajeDr4Bimoneda
            .gValPorcentajeDr5Bimoneda = Me.gValPorcentajeDr5Bimoneda
            .gCostoBimoneda = Me.gCostoBimoneda
            .gCupBimoneda = Me.gCupBimoneda
            .gMontoAsignado = Me.gMontoAsignado
            ' The gSave_ group repeats most current fields, and it is copied as well, so any
            ' comparison between a field and its gSave_ counterpart comes out the same on the
            ' clone as on the source. No gSave_ counterpart is copied for empresa, tipo docto or
            ' correlativo, because the list starts at Linea.
            .gSave_Linea = Me.gSave_Linea
            .gSave_Secuencia = Me.gSave_Secuencia
            .gSave_Cantidad = Me.gSave_Cantidad
            .gSave_Precio = Me.gSave_Precio
            .gSave_PorcentajeDR = Me.gSave_PorcentajeDR
            .gSave_SubTotal = Me.gSave_SubTotal
            .gSave_Impuesto = Me.gSave_Impuesto
            .gSave_Neto = Me.gSave_Neto
            .gSave_DRGlobal = Me.gSave_DRGlobal
            .gSave_Costo = Me.gSave_Costo
            .gSave_Total = Me.gSave_Total
            .gSave_PrecioAjustado = Me.gSave_PrecioAjustado
            .gSave_UnidadIngreso = Me.gSave_UnidadIngreso
            .gSave_CantidadIngreso = Me.gSave_CantidadIngreso
            .gSave_PrecioIngreso = Me.gSave_PrecioIngreso
            .gSave_SubTotalIngreso = Me.gSave_SubTotalIngreso
            .gSave_ImpuestoIngreso = Me.gSave_ImpuestoIngreso
            .gSave_NetoIngreso = Me.gSave_NetoIngreso
            .gSave_DRGlobalIngreso = Me.gSave_DRGlobalIngreso
            .gSave_TotalIngreso = Me.gSave_TotalIngreso
            .gSave_Serie = Me.gSave_Serie
            .gSave_Lote = Me.gSave_Lote
            .gSave_FechaVcto = Me.gSave_FechaVcto
            .gSave_TipoDoctoOrigen = Me.gSave_TipoDoctoOrigen
            .gSave_CorrelativoOrigen = Me.gSave_CorrelativoOrigen
            .gSave_SecuenciaOrigen = Me.gSave_SecuenciaOrigen
            .gSave_Bodega = Me.gSave_Bodega
            .gSave_CentroCosto = Me.gSave_CentroCosto
            .gSave_Proceso = Me.gSave_Proceso
            .gSave_FactorInventario = Me.gSave_FactorInventario
            .gSave_FactorInvProyectado = Me.gSave_FactorInvProyectado
            .gSave_FechaEntrega = Me.gSave_FechaEntrega
            .gSave_CantidadAsignada = Me.gSave_CantidadAsignada
            .gSave_Fecha = Me.gSave_Fecha
            .gSave_Nivel = Me.gSave_Nivel
            .gSave_SecciaProceso = Me.gSave_SecciaProceso
            .gSave_Comentario = Me.gSave_Comentario
            .gSave_Vigente = Me.gSave_Vigente
            .gSave_FechaModif = Me.gSave_FechaModif
            .gSave_Aux_valor1 = Me.gSave_Aux_valor1
            .gSave_Aux_valor2 = Me.gSave_Aux_valor2
            .gSave_Aux_valor3 = Me.gSave_Aux_valor3
            .gSave_Aux_valor4 = Me.gSave_Aux_valor4
            .gSave_Aux_valor5 = Me.gSave_Aux_valor5
            .gSave_Aux_valor6 = Me.gSave_Aux_valor6
            .gSave_Aux_valor7 = Me.gSave_Aux_valor7
            .gSave_Aux_valor8 = Me.gSave_Aux_valor8
            .gSave_Aux_valor9 = Me.gSave_Aux_valor9
            .gSave_Aux_valor10 = Me.gSave_Aux_valor10
            .gSave_Aux_valor11 = Me.gSave_Aux_valor11
            .gSave_Aux_valor12 = Me.gSave_Aux_valor12
            .gSave_Aux_valor13 = Me.gSave_Aux_valor13
            .gSave_Aux_valor14 = Me.gSave_Aux_valor14
            .gSave_Aux_valor15 = Me.gSave_Aux_valor15
            .gSave_Aux_valor16 = Me.gSave_Aux_valor16
            .gSave_Aux_valor17 = Me.gSave_Aux_valor17
            .gSave_Aux_valor18 = Me.gSave_Aux_valor18
            .gSave_Aux_valor19 = Me.gSave_Aux_valor19
            .gSave_Aux_valor20 = Me.gSave_Aux_valor20
            .gSave_Valor1 = Me.gSave_Valor1
            .gSave_Valor2 = Me.gSave_Valor2
            .gSave_Valor3 = Me.gSave_Valor3
            .gSave_Valor4 = Me.gSave_Valor4
            .gSave_Valor5 = Me.gSave_Valor5
            .gSave_Valor6 = Me.gSave_Valor6
            .gSave_Valor7 = Me.gSave_Valor7
            .gSave_Valor8 = Me.gSave_Valor8
            .gSave_Valor9 = Me.gSave_Valor9
            .gSave_Valor10 = Me.gSave_Valor10
            .gSave_Valor11 = Me.gSave_Valor11
            .gSave_Valor12 = Me.gSave_Valor12
            .gSave_Valor13 = Me.gSave_Valor13
            .gSave_Valor14 = Me.gSave_Valor14
            .gSave_Valor15 = Me.gSave_Valor15
            .gSave_Valor16 = Me.gSave_Valor16
            .gSave_Valor17 = Me.gSave_Valor17
            .gSave_Valor18 = Me.gSave_Valor18
            .gSave_Valor19 = Me.gSave_Valor19
            .gSave_Valor20 = Me.gSave_Valor20
            .gSave_CUP = Me.gSave_CUP
            .gSave_Ubicacion = Me.gSave_Ubicacion
            .gSave_Ubicacion2 = Me.gSave_Ubicacion2
            .gSave_Cuenta = Me.gSave_Cuenta
            .gSave_RFGrupo1 = Me.gSave_RFGrupo1
            .gSave_RFGrupo2 = Me.gSave_RFGrupo2
            .gSave_RFGrupo3 = Me.gSave_RFGrupo3
            .gSave_Estado_Prod = Me.gSave_Estado_Prod
            .gSave_Placa = Me.gSave_Placa
            .gSave_Transportista = Me.gSave_Transportista
            .gSave_TipoPallet = Me.gSave_TipoPallet
            .gSave_TipoCaja = Me.gSave_TipoCaja
            .gSave_FactorImpto = Me.gSave_FactorImpto
            .gSave_SeriePrint = Me.gSave_SeriePrint
            .gSave_PrecioBimoneda = Me.gSave_PrecioBimoneda
            .gSave_SubtotalBimoneda = Me.gSave_SubtotalBimoneda
            .gSave_ImpuestoBimoneda = Me.gSave_ImpuestoBimoneda
            .gSave_NetoBimoneda = Me.gSave_NetoBimoneda
            .gSave_DrGlobalBimoneda = Me.gSave_DrGlobalBimoneda
            .gSave_TotalBimoneda = Me.gSave_TotalBimoneda
            .gSave_PrecioListaP = Me.gSave_PrecioListaP
            .gSave_Analisis1 = Me.gSave_Analisis1
            .gSave_Analisis2 = Me.gSave_Analisis2
            .gSave_Analisis3 = Me.gSave_Analisis3
            .gSave_Analisis4 = Me.gSave_Analisis4
            .gSave_Analisis5 = Me.gSave_Analisis5
            .gSave_Analisis6 = Me.gSave_Analisis6
            .gSave_Analisis7 = Me.gSave_Analisis7
            .gSave_Analisis8 = Me.gSave_Analisis8
            .gSave_Analisis9 = Me.gSave_Analisis9
            .gSave_Analisis10 = Me.gSave_Analisis10
            .gSave_Analisis11 = Me.gSave_Analisis11
            .gSave_Analisis12 = Me.gSave_Analisis12
            .gSave_Analisis13 = Me.gSave_Analisis13
            .gSave_Analisis14 = Me.gSave_Analisis14
            .gSave_Analisis15 = Me.gSave_Analisis15
            .gSave_Analisis16 = Me.gSave_Analisis16
            .gSave_Analisis17 = Me.gSave_Analisis17
            .gSave_Analisis18 = Me.gSave_Analisis18
            .gSave_Analisis19 = Me.gSave_Analisis19
            .gSave_Analisis20 = Me.gSave_Analisis20
            .gSave_Analisis21 = Me.gSave_Analisis21
            .gSave_Analisis22 = Me.gSave_Analisis22
            .gSave_Analisis23 = Me.gSave_Analisis23
            .gSave_Analisis24 = Me.gSave_Analisis24
            .gSave_Analisis25 = Me.gSave_Analisis25
            .gSave_Analisis26 = Me.gSave_Analisis26
            .gSave_Analisis27 = Me.gSave_Analisis27
            .gSave_Analisis28 = Me.gSave_Analisis28
            .gSave_Analisis29 = Me.gSave_Analisis29
            .gSave_Analisis30 = Me.gSave_Analisis30
            .gSave_FechaVigenciaLp = Me.gSave_FechaVigenciaLp
            .gSave_LoteDestino = Me.gSave_LoteDestino
            .gSave_SerieDestino = Me.gSave_SerieDestino
            .gSave_UniMedDynamic = Me.gSave_UniMedDynamic
            .gSave_ProdAlias = Me.gSave_ProdAlias
            .gSave_DoctoOrigenVal = Me.gSave_DoctoOrigenVal
            .gSave_DRGlobal1 = Me.gSave_DRGlobal1
            .gSave_DRGlobal2 = Me.gSave_DRGlobal2
            .gSave_DRGlobal3 = Me.gSave_DRGlobal3
            .gSave_DRGlobal4 = Me.gSave_DRGlobal4
            .gSave_DRGlobal5 = Me.gSave_DRGlobal5
            .gSave_DRGlobal1Ingreso = Me.gSave_DRGlobal1Ingreso
            .gSave_DRGlobal2Ingreso = Me.gSave_DRGlobal2Ingreso
            .gSave_DRGlobal3Ingreso = Me.gSave_DRGlobal3Ingreso
            .gSave_DRGlobal4Ingreso = Me.gSave_DRGlobal4Ingreso
            .gSave_DRGlobal5Ingreso = Me.gSave_DRGlobal5Ingreso
            .gSave_DRGlobal1Bimoneda = Me.gSave_DRGlobal1Bimoneda
            .gSave_DRGlobal2Bimoneda = Me.gSave_DRGlobal2Bimoneda
            .gSave_DRGlobal3Bimoneda = Me.gSave_DRGlobal3Bimoneda
            .gSave_DRGlobal4Bimoneda = Me.gSave_DRGlobal4Bimoneda
            .gSave_DRGlobal5Bimoneda = Me.gSave_DRGlobal5Bimoneda
            .gSave_PorcentajeDr2 = Me.gSave_PorcentajeDr2
            .gSave_PorcentajeDr3 = Me.gSave_PorcentajeDr3
            .gSave_PorcentajeDr4 = Me.gSave_PorcentajeDr4
            .gSave_PorcentajeDr5 = Me.gSave_PorcentajeDr5
            .gSave_ValPorcentajeDr1 = Me.gSave_ValPorcentajeDr1
            .gSave_ValPorcentajeDr2 = Me.gSave_ValPorcentajeDr2
            .gSave_ValPorcentajeDr3 = Me.gSave_ValPorcentajeDr3
            .gSave_ValPorcentajeDr4 = Me.gSave_ValPorcentajeDr4
            .gSave_ValPorcentajeDr5 = Me.gSave_ValPorcentajeDr5
            .gSave_ValPorcentajeDr1Ingreso = Me.gSave_ValPorcentajeDr1Ingreso
            .gSave_ValPorcentajeDr2Ingreso = Me.gSave_ValPorcentajeDr2Ingreso
            .gSave_ValPorcentajeDr3Ingreso = Me.gSave_ValPorcentajeDr3Ingreso
            .gSave_ValPorcentajeDr4Ingreso = Me.gSave_ValPorcentajeDr4Ingreso
            .gSave_ValPorcentajeDr5Ingreso = Me.gSave_ValPorcentajeDr5Ingreso
            .gSave_ValPorcentajeDr1Bimoneda = Me.gSave_ValPorcentajeDr1Bimoneda
            .gSave_ValPorcentajeDr2Bimoneda = Me.gSave_ValPorcentajeDr2Bimoneda
            .gSave_ValPorcentajeDr3Bimoneda = Me.gSave_ValPorcentajeDr3Bimoneda
            .gSave_ValPorcentajeDr4Bimoneda = Me.gSave_ValPorcentajeDr4Bimoneda
            .gSave_ValPorcentajeDr5Bimoneda = Me.gSave_ValPorcentajeDr5Bimoneda
            .gSave_CostoBimoneda = Me.gSave_CostoBimoneda
            .gSave_CupBimoneda = Me.gSave_CupBimoneda
            .gSave_MontoAsignado = Me.gSave_MontoAsignado
            ' Copying the connection string lets the clone build and run its own statements
            ' against the same database without further setup.
            .gStrConexion = Me.gStrConexion
        End With
        ' The source instance is not changed by Clone. Only the new object is written inside the
        ' With block.
        Return detalleClone
    End Function


    ''' <summary>
    ''' Runs the insert statement from GetSqlInsert through the caller's SQL object. On failure it
    ''' rethrows without calling Rollback or ConnectionClose, unlike Update, so the caller still
    ''' owns the connection and any open transaction and must clean them up.
    ''' </summary>
    Public Function Create(ByVal oSql As SQL) As Long
        Dim res As SQL.Results
        Dim Datos As SQL.Registros
        Dim Linea, Secuencia As Long
        Try
            Dim sSQL As String
            ' Builds the statement from the row's current field values at call time, so all fields
            ' must be set before Create is called.
            sSQL = GetSqlInsert()
            ' Linea is a fresh local that starts at 0 and is passed into Write. Whatever Write
            ' does with it does not reach any field of this row.
            res = oSql.Write(sSQL, Linea)
            ' Under Option Strict Off, the SQL.Results value is converted to Long implicitly on
            ' return. That conversion is the only link between Write's result and the number the
            ' caller receives.
            Return res
        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Deletes the single detail row identified by the key that GetSqlDelete uses. Like Create, it
    ''' rethrows any exception and leaves the connection and transaction state to the caller.
    ''' </summary>
    Public Function Delete(ByVal oSQL As SQL) As Long
        Dim Res As SQL.Results
        Dim Datos As SQL.Registros
        Dim Linea As Long

        Try
            Dim Sql As String

            ' The key values are read when this line runs, so changing empresa, tipo docto,
            ' correlativo or secuencia before calling Delete changes which row is targeted.
            Sql = GetSqlDelete()
            ' Write receives a local Linea set to 0, just as Create and Update pass theirs.
            Res = oSQL.Write(Sql, Linea)

            ' The Results value returns as Long through the same implicit conversion that Create
            ' relies on.
            Return Res
        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Runs the statement from GetSqlUpdate through the caller's SQL object. Unlike Create and
    ''' Delete, it calls Rollback and then ConnectionClose on that same object before rethrowing.
    ''' </summary>
    Public Function Update(ByVal osql As SQL) As Long
        Dim res As SQL.Results
        Dim Datos As SQL.Registros
        Dim Linea As Long
        Try
            Dim sSQL As String
            ' The update text comes from the current field values. Changing a field after this
            ' line has no effect on the statement that is sent.
            sSQL = GetSqlUpdate()
            res = osql.Write(sSQL, Linea)
            Return res
        Catch e As Exception
            ' Rollback is called before ConnectionClose, and both act on the caller's own oSql.
            ' After Update throws, the caller must not assume that its transaction or connection
            ' is still usable. This includes any other rows it wrote through the same object.
            osql.Rollback()
            osql.ConnectionClose()
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Matches the name without regard to case because UCase is applied first, so "analisis7" and
    ''' "Analisis7" both give 7. No trimming is done, so " ANALISIS7" or "ANALISIS07" match no case.
    ''' Any unmatched name, including an empty string, falls out of the Select with no Return, so
    ''' the function gives the Integer default of 0. Callers can treat 0 as "not an Analisis column"
    ''' because valid results run only from 1 to 30.
    ''' </summary>
    Public Function GetColumnNumber(ByVal Column As String) As Integer
        Select Case UCase(Column)
            Case "ANALISIS1"
                Return 1
            Case "ANALISIS2"
                Return 2
            Case "ANALISIS3"
                Return 3
            Case "ANALISIS4"
                Return 4
            Case "ANALISIS5"
                Return 5
            Case "ANALISIS6"
                Return 6
            Case "ANALISIS7"
                Return 7
            Case "ANALISIS8"
                Return 8
            Case "ANALISIS9"
                Return 9
            Case "ANALISIS10"
                Return 10
            Case "ANALISIS11"
                Return 11
            Case "ANALISIS12"
                Return 12
            Case "ANALISIS13"
                Return 13
            Case "ANALISIS14"
                Return 14
            Case "ANALISIS15"
                Return 15
            Case "ANALISIS16"
                Return 16
            Case "ANALISIS17"
                Return 17
            Case "ANALISIS18"
                Return 18
            Case "ANALISIS19"
                Return 19
            Case "ANALISIS20"
                Return 20
            Case "ANALISIS21"
                Return 21
            Case "ANALISIS22"
                Return 22
            Case "ANALISIS23"
                Return 23
            Case "ANALISIS24"
                Return 24
            Case "ANALISIS25"
                Return 25
            Case "ANALISIS26"
                Return 26
            Case "ANALISIS27"
                Return 27
            Case "ANALISIS28"
                Return 28
            Case "ANALISIS29"
                Return 29
            Case "ANALISIS30"
                Return 30
        End Select
    End Function

    ''' <summary>
    ''' Builds the delete text by replacing $NAME$ placeholders in a fixed template. The \@ marker
    ''' is then swapped for a CR LF pair. For example, with tipo docto FV, correlativo 120 and
    ''' secuencia 3, the second line reads "and correlativo=120 and secuencia=3" after a line break.
    ''' The empresa value is run through Vb2Sql with 8 as its second argument before it goes into
    ''' its quoted slot.
    ''' </summary>
    Private Function GetSqlDelete() As String
        Dim Sql As String
        ' Tipo docto sits between single quotes in the template, but correlativo and secuencia do
        ' not. Those two values must render as plain numbers for the WHERE clause to parse.
        Sql = "delete documentod where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' " & _
                        "\@and correlativo=$CORRELATIVO$ and secuencia=$SECUENCIA$ "
        'Reemplación de variables
        Sql = Sql.Replace("$EMPRESA$", Vb2Sql(gEmpresa, 8))
        ' Doubling each single quote keeps a value containing one inside its quoted literal. A
        ' tipo docto of O'K becomes O''K, which the database reads back as O'K.
        Sql = Sql.Replace("$TIPODOCTO$", gTipoDocto.ToString.Replace("'", "''"))
        ' ToString uses the current culture. A value with a decimal part could render with a comma
        ' and break the unquoted comparison.
        Sql = Sql.Replace("$CORRELATIVO$", gCorrelativo.ToString)
        ' Under Option Strict Off, gSecuencia is converted to String implicitly to match Replace's
        ' parameter, so no explicit ToString is needed here.
        Sql = Sql.Replace("$SECUENCIA$", gSecuencia)
        'Fin de reemplación
        Sql = Sql.Replace("\@", vbCrLf)
        'Retorno
        Return Sql
    End Function

End Class
'******** Fin generacion de Clase 
