' Fills one document line object from the current row of a SqlDataReader. Load works in three
' steps: it reads each column by name into its g field, then copies every one of those fields into
' a matching gSave_ field, and only then sets gRecordFound to True. The caller must have already
' moved the reader onto a row; Load neither calls Read nor closes the reader, so the reader stays
' the caller's to advance and dispose. The Producto value read last is the code that
' TDocumento.Linea passes as @producto when it fetches the product row for a line.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports DraviFen.AccesoDatos

Partial Public Class TDocumentoDetalle
#Region " Data Access Methods "

    ''' <summary>
    ''' Expects oDataReader to be open and positioned on a row whose result set includes every
    ''' column named below. Each lookup goes by column name through the reader's indexer, so the
    ''' column order of the query does not matter. A column absent from the query raises
    ''' IndexOutOfRangeException, and a reader not on a row raises InvalidOperationException.
    ''' </summary>
    Public Sub Load(ByVal oDataReader As SqlDataReader)
        ' The Try block adds no handling of its own, so a failure anywhere below leaves the object
        ' partly filled. Fields assigned before the failing column hold the new row's values,
        ' those after it keep what they had, and gRecordFound is not set.
        Try

            ' The first 38 columns, Linea through Vigente, are assigned straight from the reader
            ' without Sql2Vb. With Option Strict Off, each one relies on Visual Basic's runtime
            ' conversion from Object to the field's declared type, so what a DBNull in one of
            ' these columns does depends on that conversion, not on Sql2Vb.
            gLinea = oDataReader("Linea")
            gSecuencia = oDataReader("Secuencia")
            gCantidad = oDataReader("Cantidad")
            gPrecio = oDataReader("Precio")
            gPorcentajeDR = oDataReader("PorcentajeDR")
            gSubTotal = oDataReader("SubTotal")
            gImpuesto = oDataReader("Impuesto")
            gNeto = oDataReader("Neto")
            ' The reader string is DRglobal while the field is gDRGlobal. The reader's name lookup
            ' falls back to a case-insensitive match, so case differences between the query's
            ' column names and these strings do not stop the read.
            gDRGlobal = oDataReader("DRglobal")
            gCosto = oDataReader("Costo")
            gTotal = oDataReader("Total")
            gPrecioAjustado = oDataReader("PrecioAjustado")
            ' The Ingreso columns, from UnidadIngreso to TotalIngreso, give a second set of unit,
            ' quantity and amount figures beside Cantidad, Precio and the rest, and they are read
            ' in the same direct way.
            gUnidadIngreso = oDataReader("UnidadIngreso")
            gCantidadIngreso = oDataReader("CantidadIngreso")
            gPrecioIngreso = oDataReader("PrecioIngreso")
            gSubTotalIngreso = oDataReader("SubTotalIngreso")
            gImpuestoIngreso = oDataReader("ImpuestoIngreso")
            gNetoIngreso = oDataReader("NetoIngreso")
            gDRGlobalIngreso = oDataReader("DRglobalIngreso")
            gTotalIngreso = oDataReader("TotalIngreso")
            gSerie = oDataReader("Serie")
            gLote = oDataReader("Lote")
            gFechaVcto = oDataReader("FechaVcto")
            ' TipoDoctoOrigen, CorrelativoOrigen and SecuenciaOrigen are stored as they come; this
            ' method does not look up or check the origin line they point to.
            gTipoDoctoOrigen = oDataReader("TipoDoctoOrigen")
            gCorrelativoOrigen = oDataReader("CorrelativoOrigen")
            gSecuenciaOrigen = oDataReader("SecuenciaOrigen")
            gBodega = oDataReader("Bodega")
            gCentroCosto = oDataReader("CentroCosto")
            gProceso = oDataReader("Proceso")
            gFactorInventario = oDataReader("FactorInventario")
            gFactorInvProyectado = oDataReader("FactorInvProyectado")
            gFechaEntrega = oDataReader("FechaEntrega")
            gCantidadAsignada = oDataReader("CantidadAsignada")
            gFecha = oDataReader("Fecha")
            gNivel = oDataReader("Nivel")
            gSecciaProceso = oDataReader("SecciaProceso")
            gComentario = oDataReader("Comentario")
            gVigente = oDataReader("Vigente")
            ' From FechaModif on, every value passes through Sql2Vb with the VariantType that
            ' matches the field: Date here, String for text columns and Double for amounts. The
            ' conversion for these columns is therefore decided in that one helper rather than by
            ' the runtime cast used above.
            gFechaModif = Sql2Vb(oDataReader("FechaModif"), VariantType.Date)
            ' The twenty Aux_valor columns and the twenty valor columns after them are all read as
            ' String. A new numbered column needs its own read here and its own gSave_ copy
            ' further down.
            gAux_valor1 = Sql2Vb(oDataReader("Aux_valor1"), VariantType.String)
            gAux_valor2 = Sql2Vb(oDataReader("Aux_valor2"), VariantType.String)
            gAux_valor3 = Sql2Vb(oDataReader("Aux_valor3"), VariantType.String)
            gAux_valor4 = Sql2Vb(oDataReader("Aux_valor4"), VariantType.String)
            gAux_valor5 = Sql2Vb(oDataReader("Aux_valor5"), VariantType.String)
            gAux_valor6 = Sql2Vb(oDataReader("Aux_valor6"), VariantType.String)
            gAux_valor7 = Sql2Vb(oDataReader("Aux_valor7"), VariantType.String)
            gAux_valor8 = Sql2Vb(oDataReader("Aux_valor8"), VariantType.String)
            gAux_valor9 = Sql2Vb(oDataReader("Aux_valor9"), VariantType.String)
            gAux_valor10 = Sql2Vb(oDataReader("Aux_valor10"), VariantType.String)
            gAux_valor11 = Sql2Vb(oDataReader("Aux_valor11"), VariantType.String)
            gAux_valor12 = Sql2Vb(oDataReader("Aux_valor12"), VariantType.String)
            gAux_valor13 = Sql2Vb(oDataReader("Aux_valor13"), VariantType.String)
            gAux_valor14 = Sql2Vb(oDataReader("Aux_valor14"), VariantType.String)
            gAux_valor15 = Sql2Vb(oDataReader("Aux_valor15"), VariantType.String)
            gAux_valor16 = Sql2Vb(oDataReader("Aux_valor16"), VariantType.String)
            gAux_valor17 = Sql2Vb(oDataReader("Aux_valor17"), VariantType.String)
            gAux_valor18 = Sql2Vb(oDataReader("Aux_valor18"), VariantType.String)
            gAux_valor19 = Sql2Vb(oDataReader("Aux_valor19"), VariantType.String)
            gAux_valor20 = Sql2Vb(oDataReader("Aux_valor20"), VariantType.String)
            gValor1 = Sql2Vb(oDataReader("valor1"), VariantType.String)
            gValor2 = Sql2Vb(oDataReader("valor2"), VariantType.String)
            gValor3 = Sql2Vb(oDataReader("valor3"), VariantType.String)
            gValor4 = Sql2Vb(oDataReader("valor4"), VariantType.String)
            gValor5 = Sql2Vb(oDataReader("valor5"), VariantType.String)
            gValor6 = Sql2Vb(oDataReader("valor6"), VariantType.String)
            gValor7 = Sql2Vb(oDataReader("valor7"), VariantType.String)
            gValor8 = Sql2Vb(oDataReader("valor8"), VariantType.String)
            gValor9 = Sql2Vb(oDataReader("valor9"), VariantType.String)
            gValor10 = Sql2Vb(oDataReader("valor10"), VariantType.String)
            gValor11 = Sql2Vb(oDataReader("valor11"), VariantType.String)
            gValor12 = Sql2Vb(oDataReader("valor12"), VariantType.String)
            gValor13 = Sql2Vb(oDataReader("valor13"), VariantType.String)
            gValor14 = Sql2Vb(oDataReader("valor14"), VariantType.String)
            gValor15 = Sql2Vb(oDataReader("valor15"), VariantType.String)
            gValor16 = Sql2Vb(oDataReader("valor16"), VariantType.String)
            gValor17 = Sql2Vb(oDataReader("valor17"), VariantType.String)
            gValor18 = Sql2Vb(oDataReader("valor18"), VariantType.String)
            gValor19 = Sql2Vb(oDataReader("valor19"), VariantType.String)
            gValor20 = Sql2Vb(oDataReader("valor20"), VariantType.String)
            ' CUP is the first column converted with VariantType.Double; the Ubicacion, Cuenta,
            ' RFgrupo, Estado_Prod, Placa, Transportista and packaging columns after it are text
            ' again.
            gCUP = Sql2Vb(oDataReader("CUP"), VariantType.Double)
            gUbicacion = Sql2Vb(oDataReader("Ubicacion"), VariantType.String)
            gUbicacion2 = Sql2Vb(oDataReader("Ubicacion2"), VariantType.String)
            gCuenta = Sql2Vb(oDataReader("Cuenta"), VariantType.String)
            gRFGrupo1 = Sql2Vb(oDataReader("RFgrupo1"), VariantType.String)
            gRFGrupo2 = Sql2Vb(oDataReader("RFgrupo2"), VariantType.String)
            gRFGrupo3 = Sql2Vb(oDataReader("RFgrupo3"), VariantType.String)
            gEstado_Prod = Sql2Vb(oDataReader("Estado_Prod"), VariantType.String)
            gPlaca = Sql2Vb(oDataReader("Placa"), VariantType.String)
            gTransportista = Sql2Vb(oDataReader("Transportista"), VariantType.String)
            gTipoPallet = Sql2Vb(oDataReader("TipoPallet"), VariantType.String)
            gTipoCaja = Sql2Vb(oDataReader("TipoCaja"), VariantType.String)
            gFactorImpto = Sql2Vb(oDataReader("FactorImpto"), VariantType.Double)
            gSeriePrint = Sql2Vb(oDataReader("SeriePrint"), VariantType.String)
            ' The Bimoneda columns repeat Precio, Subtotal, Impuesto, Neto, Drglobal and Total as
            ' Double. Their reader strings use different letter case from the field names, which
            ' the case-insensitive lookup accepts.
            gPrecioBimoneda = Sql2Vb(oDataReader("PrecioBimoneda"), VariantType.Double)
            gSubtotalBimoneda = Sql2Vb(oDataReader("SubtotalBimoneda"), VariantType.Double)
            gImpuestoBimoneda = Sql2Vb(oDataReader("ImpuestoBimoneda"), VariantType.Double)
            gNetoBimoneda = Sql2Vb(oDataReader("NetoBimoneda"), VariantType.Double)
            gDrGlobalBimoneda = Sql2Vb(oDataReader("DrglobalBimoneda"), VariantType.Double)
            gTotalBimoneda = Sql2Vb(oDataReader("TotalBimoneda"), VariantType.Double)
            gPrecioListaP = Sql2Vb(oDataReader("PrecioListaP"), VariantType.Double)
            ' Thirty Analisis columns, each read as String.
            gAnalisis1 = Sql2Vb(oDataReader("Analisis1"), VariantType.String)
            gAnalisis2 = Sql2Vb(oDataReader("Analisis2"), VariantType.String)
            gAnalisis3 = Sql2Vb(oDataReader("Analisis3"), VariantType.String)
            gAnalisis4 = Sql2Vb(oDataReader("Analisis4"), VariantType.String)
            gAnalisis5 = Sql2Vb(oDataReader("Analisis5"), VariantType.String)
            gAnalisis6 = Sql2Vb(oDataReader("Analisis6"), VariantType.String)
            gAnalisis7 = Sql2Vb(oDataReader("Analisis7"), VariantType.String)
            gAnalisis8 = Sql2Vb(oDataReader("Analisis8"), VariantType.String)
            gAnalisis9 = Sql2Vb(oDataReader("Analisis9"), VariantType.String)
            gAnalisis10 = Sql2Vb(oDataReader("Analisis10"), VariantType.String)
            gAnalisis11 = Sql2Vb(oDataReader("Analisis11"), VariantType.String)
            gAnalisis12 = Sql2Vb(oDataReader("Analisis12"), VariantType.String)
            gAnalisis13 = Sql2Vb(oDataReader("Analisis13"), VariantType.String)
            gAnalisis14 = Sql2Vb(oDataReader("Analisis14"), VariantType.String)
            gAnalisis15 = Sql2Vb(oDataReader("Analisis15"), VariantType.String)
            gAnalisis16 = Sql2Vb(oDataReader("Analisis16"), VariantType.String)
            gAnalisis17 = Sql2Vb(oDataReader("Analisis17"), VariantType.String)
            gAnalisis18 = Sql2Vb(oDataReader("Analisis18"), VariantType.String)
            gAnalisis19 = Sql2Vb(oDataReader("Analisis19"), VariantType.String)
            gAnalisis20 = Sql2Vb(oDataReader("Analisis20"), VariantType.String)
            gAnalisis21 = Sql2Vb(oDataReader("Analisis21"), VariantType.String)
            gAnalisis22 = Sql2Vb(oDataReader("Analisis22"), VariantType.String)
            gAnalisis23 = Sql2Vb(oDataReader("Analisis23"), VariantType.String)
            gAnalisis24 = Sql2Vb(oDataReader("Analisis24"), VariantType.String)
            gAnalisis25 = Sql2Vb(oDataReader("Analisis25"), VariantType.String)
            gAnalisis26 = Sql2Vb(oDataReader("Analisis26"), VariantType.String)
            gAnalisis27 = Sql2Vb(oDataReader("Analisis27"), VariantType.String)
            gAnalisis28 = Sql2Vb(oDataReader("Analisis28"), VariantType.String)
            gAnalisis29 = Sql2Vb(oDataReader("Analisis29"), VariantType.String)
            gAnalisis30 = Sql2Vb(oDataReader("Analisis30"), VariantType.String)
            ' FechaVigenciaLp is converted as Date through Sql2Vb like FechaModif, while
            ' FechaVcto, FechaEntrega and Fecha, read earlier, use the plain runtime conversion.
            gFechaVigenciaLp = Sql2Vb(oDataReader("FechaVigenciaLp"), VariantType.Date)
            gLoteDestino = Sql2Vb(oDataReader("LoteDestino"), VariantType.String)
            gSerieDestino = Sql2Vb(oDataReader("SerieDestino"), VariantType.String)
            gUniMedDynamic = Sql2Vb(oDataReader("UniMedDynamic"), VariantType.Double)
            gProdAlias = Sql2Vb(oDataReader("ProdAlias"), VariantType.String)
            gDoctoOrigenVal = Sql2Vb(oDataReader("DoctoOrigenVal"), VariantType.String)
            ' Five numbered DRglobal amounts follow, each repeated in Ingreso and Bimoneda forms,
            ' making fifteen Double fields in all.
            gDRGlobal1 = Sql2Vb(oDataReader("DRglobal1"), VariantType.Double)
            gDRGlobal2 = Sql2Vb(oDataReader("DRglobal2"), VariantType.Double)
            gDRGlobal3 = Sql2Vb(oDataReader("DRglobal3"), VariantType.Double)
            gDRGlobal4 = Sql2Vb(oDataReader("DRglobal4"), VariantType.Double)
            gDRGlobal5 = Sql2Vb(oDataReader("DRglobal5"), VariantType.Double)
            gDRGlobal1Ingreso = Sql2Vb(oDataReader("DRglobal1Ingreso"), VariantType.Double)
            gDRGlobal2Ingreso = Sql2Vb(oDataReader("DRglobal2Ingreso"), VariantType.Double)
            gDRGlobal3Ingreso = Sql2Vb(oDataReader("DRglobal3Ingreso"), VariantType.Double)
            gDRGlobal4Ingreso = Sql2Vb(oDataReader("DRglobal4Ingreso"), VariantType.Double)
            gDRGlobal5Ingreso = Sql2Vb(oDataReader("DRglobal5Ingreso"), VariantType.Double)
            gDRGlobal1Bimoneda = Sql2Vb(oDataReader("DRglobal1Bimoneda"), VariantType.Double)
            gDRGlobal2Bimoneda = Sql2Vb(oDataReader("DRglobal2Bimoneda"), VariantType.Double)
            gDRGlobal3Bimoneda = Sql2Vb(oDataReader("DRglobal3Bimoneda"), VariantType.Double)
            gDRGlobal4Bimoneda = Sql2Vb(oDataReader("DRglobal4Bimoneda"), VariantType.Double)
            gDRGlobal5Bimoneda = Sql2Vb(oDataReader("DRglobal5Bimoneda"), VariantType.Double)
            ' The numbered PorcentajeDr columns start at 2; the first percentage is the
            ' PorcentajeDR column read near the top without Sql2Vb.
            gPorcentajeDr2 = Sql2Vb(oDataReader("PorcentajeDr2"), VariantType.Double)
            gPorcentajeDr3 = Sql2Vb(oDataReader("PorcentajeDr3"), VariantType.Double)
            gPorcentajeDr4 = Sql2Vb(oDataReader("PorcentajeDr4"), VariantType.Double)
            gPorcentajeDr5 = Sql2Vb(oDataReader("PorcentajeDr5"), VariantType.Double)
            ' ValPorcentajeDr1 to ValPorcentajeDr5 again come in three forms, plain, Ingreso and
            ' Bimoneda, all read as Double.
            gValPorcentajeDr1 = Sql2Vb(oDataReader("ValPorcentajeDr1"), VariantType.Double)
            gValPorcentajeDr2 = Sql2Vb(oDataReader("ValPorcentajeDr2"), VariantType.Double)
            gValPorcentajeDr3 = Sql2Vb(oDataReader("ValPorcentajeDr3"), VariantType.Double)
            gValPorcentajeDr4 = Sql2Vb(oDataReader("ValPorcentajeDr4"), VariantType.Double)
            gValPorcentajeDr5 = Sql2Vb(oDataReader("ValPorcentajeDr5"), VariantType.Double)
            gValPorcentajeDr1Ingreso = Sql2Vb(oDataReader("ValPorcentajeDr1Ingreso"), VariantType.Double)
            gValPorcentajeDr2Ingreso = Sql2Vb(oDataReader("ValPorcentajeDr2Ingreso"), VariantType.Double)
            gValPorcentajeDr3Ingreso = Sql2Vb(oDataReader("ValPorcentajeDr3Ingreso"), VariantType.Double)
            gValPorcentajeDr4Ingreso = Sql2Vb(oDataReader("ValPorcentajeDr4Ingreso"), VariantType.Double)
            gValPorcentajeDr5Ingreso = Sql2Vb(oDataReader("ValPorcentajeDr5Ingreso"), VariantType.Double)
            gValPorcentajeDr1Bimoneda = Sql2Vb(oDataReader("ValPorcentajeDr1Bimoneda"), VariantType.Double)
            gValPorcentajeDr2Bimoneda = Sql2Vb(oDataReader("ValPorcentajeDr2Bimoneda"), VariantType.Double)
            gValPorcentajeDr3Bimoneda = Sql2Vb(oDataReader("ValPorcentajeDr3Bimoneda"), VariantType.Double)
            gValPorcentajeDr4Bimoneda = Sql2Vb(oDataReader("ValPorcentajeDr4Bimoneda"), VariantType.Double)
            gValPorcentajeDr5Bimoneda = Sql2Vb(oDataReader("ValPorcentajeDr5Bimoneda"), VariantType.Double)
            gCostoBimoneda = Sql2Vb(oDataReader("CostoBimoneda"), VariantType.Double)
            gCupBimoneda = Sql2Vb(oDataReader("CupBimoneda"), VariantType.Double)
            gMontoAsignado = Sql2Vb(oDataReader("MontoAsignado"), VariantType.Double)
            ' Producto is read last. TDocumento.Linea uses this value, together with the
            ' document's Empresa, as the key of its product query; when no producto row matches,
            ' Fila returns an empty string for every column.
            gProducto = Sql2Vb(oDataReader("Producto"), VariantType.String)

            ' The gSave_ copies start only after every column has been read, so a read that throws
            ' leaves all of them at their earlier values. Right after a successful Load, each g
            ' field equals its gSave_ twin: a row with Cantidad 12, for example, leaves both
            ' gCantidad and gSave_Cantidad at 12. Any later difference between the two comes from
            ' assignments made after the load.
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
            ' gSave_FechaModif receives the value already converted by Sql2Vb, not the raw reader
            ' value, and the same holds for every copy below whose field was read through Sql2Vb.
            gSave_FechaModif = gFechaModif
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
            gSave_PrecioBimoneda = gPrecioBimoneda
            gSave_SubtotalBimoneda = gSubtotalBimoneda
            gSave_ImpuestoBimoneda = gImpuestoBimoneda
            gSave_NetoBimoneda = gNetoBimoneda
            gSave_DrGlobalBimoneda = gDrGlobalBimoneda
            gSave_TotalBimoneda = gTotalBimoneda
            gSave_PrecioListaP = gPrecioListaP
            ' The Analisis copies keep the String produced by Sql2Vb for each of the thirty
            ' fields.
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
            ' The fifteen DRglobal copies follow the same plain, Ingreso and Bimoneda grouping as
            ' their reads.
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
            gSave_MontoAsignado = gMontoAsignado
            ' gSave_Producto is copied last, so the copy list ends in the same order as the reads.
            ' Adding a column means adding both its read and its copy; a read with no copy leaves
            ' that gSave_ field out of step with its g field.
            gSave_Producto = gProducto

            ' gRecordFound becomes True only after both the reads and the copies have finished.
            ' Load never sets it to False, so a failed call leaves whatever value it had before.
            gRecordFound = True
        Catch excepcion As Exception
            ' Passes the caught exception object to the caller, so the caller sees the original
            ' error type, such as IndexOutOfRangeException for a missing column or a cast error
            ' from a conversion.
            Throw excepcion
        End Try
    End Sub

#End Region ' Data Access Methods
End Class
