' Detects whether a document detail line has changed by comparing each current g field with its
' gSave_ counterpart, and stores the connection context the rest of the partial class works from.
' RecordModified2 checks the broad set of line fields. RecordModified_Totales checks only the nine
' total fields across the base, Ingreso and Bimoneda groups, so callers can tell a general edit
' from one that moved totals. Both read the same snapshot fields, so their answers depend on what
' the gSave_ fields last received. The constructors only store company, connection string,
' optional document keys and the query timeout; nothing is loaded or queried here.
Imports DraviFen.Generales
Partial Public Class TDocumentoDetalle

    '////////////////////////// PROPIEDADES ///////////////////////////
    '//////////////////////////////////////////////////////////////////

#Region "Propiedades"

#Region "Lectura y Escritura"

    ''' <summary>
    ''' True when at least one compared pair differs. The list covers line identity, quantities,
    ''' prices, discounts, taxes, the Ingreso and Bimoneda amount groups, origin references, storage
    ''' and logistics data, the Valor, Aux_valor and Analisis slots, and the discount breakdowns. A
    ''' field left out of this list can change without this property noticing, so any new g/gSave_
    ''' pair must be added here to count as a change.
    ''' </summary>
    Public ReadOnly Property RecordModified2() As Boolean
        Get

            ' In VB, Or does not short-circuit, so every comparison is evaluated on each read even
            ' after a difference is found, and the order of the terms does not affect the result.
            ' Example: if gComentario changed but every amount still equals its saved value, this
            ' condition is True while RecordModified_Totales stays False.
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
                gSave_CupBimoneda <> gCupBimoneda Then
                ' Assigning to the property name sets the return value. When no pair differs, the
                ' Else branch assigns nothing, so the getter returns the Boolean default, False.
                RecordModified2 = True
            Else


            End If

        End Get
    End Property


    ''' <summary>
    ''' Narrower check limited to SubTotal, Neto and Total in each of the three amount groups (base,
    ''' Ingreso, Bimoneda). Impuesto, DRGlobal, Precio and Costo are not in this list, so a change
    ''' to any of them alone yields False here even though RecordModified2 yields True.
    ''' </summary>
    Public ReadOnly Property RecordModified_Totales() As Boolean
        Get

            ' Example: gSave_SubTotal at 100 and gSubTotal at 120 make this True regardless of the
            ' other eight pairs. If every pair matches, for instance when only gPrecio changed and
            ' no total was recalculated, the result is False.
            If gSave_SubTotal <> gSubTotal Or _
               gSave_Neto <> gNeto Or _
               gSave_Total <> gTotal Or _
               gSave_SubTotalIngreso <> gSubTotalIngreso Or _
               gSave_NetoIngreso <> gNetoIngreso Or _
               gSave_TotalIngreso <> gTotalIngreso Or _
               gSave_SubtotalBimoneda <> gSubtotalBimoneda Or _
               gSave_NetoBimoneda <> gNetoBimoneda Or _
               gSave_TotalBimoneda <> gTotalBimoneda Then
                ' Follows the same convention as RecordModified2: only the True case is assigned,
                ' and the unassigned path returns False.
                RecordModified_Totales = True
            Else


            End If

        End Get
    End Property

#End Region

#Region "Solo Lectura"

    ''' <summary>
    ''' Exposes the snapshot sequence rather than the current gSecuencia. Callers get the value the
    ''' comparisons above treat as saved, which can differ from gSecuencia after the sequence has
    ''' been edited.
    ''' </summary>
    Public ReadOnly Property Save_Secuencia() As Long
        Get
            Save_Secuencia = gSave_Secuencia
        End Get
    End Property

#End Region

#End Region

#Region "Constructores"

    ''' <summary>
    ''' Stores only the timeout. Company, connection string, document type and correlative keep
    ''' their field defaults unless they are set some other way.
    ''' </summary>
    Public Sub New(ByVal QueryTimeOut As Integer)
        gTimeOut = QueryTimeOut
    End Sub

    ''' <summary>
    ''' Supplies company and connection string alongside the timeout, leaving document type and
    ''' correlative at their defaults.
    ''' </summary>
    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal QueryTimeOut As Integer)
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gTimeOut = QueryTimeOut
    End Sub

    ''' <summary>
    ''' Also records the document type and correlative, so the object starts with both the
    ''' connection context and the document keys. Each parameter is stored exactly as given, with no
    ''' checks on empty strings or zero values.
    ''' </summary>
    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal TipoDocto As String, ByVal Correlativo As Long, ByVal QueryTimeOut As Integer)
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gTipoDocto = TipoDocto
        gCorrelativo = Correlativo
        gTimeOut = QueryTimeOut
    End Sub

#End Region

End Class
