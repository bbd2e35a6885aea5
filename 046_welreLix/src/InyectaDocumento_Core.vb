' Holds the working state for loading documents into a database: a SQL connection, a source file
' path, a document collection, four public DataTables and a process message string. Most of the
' class is private string fields that hold column names. They fall into groups with the prefixes
' E, D, P and V, which match the initials of dtEncabezado, dtDetalle, dtPagos and dtValores. The
' constructor records company, connection string, query timeout and user in g-prefixed fields, and
' the Empresa and Usuario properties read and write those same fields, so a later assignment
' replaces the constructor's value. Nothing here opens the connection, creates the tables or fills
' the collection, so each stays Nothing until other code assigns it.
Imports InyectaDocumento_DA

Partial Public Class InyectaDocumento_Core

    ''' <summary>
    ''' Public and set to an empty string, so it reads as "" rather than Nothing before anything
    ''' writes a message; callers read it directly as a field after a run.
    ''' </summary>
    Public MensajeProceso As String = ""

    ''' <summary>
    ''' Declared but not created here, so it is Nothing until assigned. It is the classic VB
    ''' Collection, whose items are indexed from 1 and may also be keyed by string, unlike
    ''' zero-based .NET lists.
    ''' </summary>
    Public oCollDocumentos As Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' Backing store for Archivo; it has no initializer, so Archivo returns Nothing until something
    ''' sets it.
    ''' </summary>
    Private gArchivo As String

    ''' <summary>
    ''' Backing store for ConexionGL, kept apart from the connection string the constructor stores
    ''' in gStrConexion; construction does not fill this field, so it stays Nothing until the
    ''' property is assigned.
    ''' </summary>
    Private pConexionGL As SqlClient.SqlConnection
    ''' <summary>
    ''' The four tables are public fields with no initializer, so each is Nothing after construction
    ''' and must be assigned before any row or column can be read from it.
    ''' </summary>
    Public dtEncabezado As DataTable
    Public dtDetalle As DataTable
    Public dtPagos As DataTable
    Public dtValores As DataTable

    ''' <summary>
    ''' Column names for the E group. Each field holds its own name without the leading E, for
    ''' example EFecha holds "Fecha". They are instance fields rather than constants, so every
    ''' instance carries its own copies and code in the class could reassign one; nothing in this
    ''' file does.
    ''' </summary>
    Private EEmpresa As String = "Empresa"
    Private ETipoDocto As String = "TipoDocto"
    Private ECorrelativo As String = "Correlativo"
    Private ECtaCte As String = "CtaCte"
    Private ENumero As String = "Numero"
    Private EFecha As String = "Fecha"
    Private EProveedor As String = "Proveedor"
    Private ECliente As String = "Cliente"
    Private EBodega As String = "Bodega"
    Private EBodega2 As String = "Bodega2"
    Private ELocal As String = "Local"
    Private EComprador As String = "Comprador"
    Private EVendedor As String = "Vendedor"
    Private ECentroCosto As String = "CentroCosto"
    Private EFechaVcto As String = "FechaVcto"
    Private EListaPrecio As String = "ListaPrecio"
    Private EAnalisis As String = "Analisis"
    Private EZona As String = "Zona"
    Private ETipoCta As String = "TipoCta"
    Private EMoneda As String = "Moneda"
    Private EParidad As String = "Paridad"
    Private ERefTipoDocto As String = "RefTipoDocto"
    Private ERefCorrelativo As String = "RefCorrelativo"
    Private EReferenciaExterna As String = "ReferenciaExterna"
    Private ENeto As String = "Neto"
    Private ESubTotal As String = "SubTotal"
    Private ETotal As String = "Total"
    Private ENetoIngreso As String = "NetoIngreso"
    Private ESubTotalIngreso As String = "SubTotalIngreso"
    Private ETotalIngreso As String = "TotalIngreso"
    Private ECentraliza As String = "Centraliza"
    Private EValoriza As Object = "Valoriza"
    Private ECosteo As String = "Costeo"
    Private EAprobacion As String = "Aprobacion"
    Private ETipoComprobante As String = "TipoComprobante"
    Private ENroComprobante As String = "NroComprobante"
    Private EFechaComprobante As String = "FechaComprobante"
    Private EPeriodoLibro As String = "PeriodoLibro"
    Private EFactorMonto As String = "FactorMonto"
    Private EFactorMontoProyectado As String = "FactorMontoProyectado"
    Private ETipoCtaCte As String = "TipoCtaCte"
    Private EIdCtaCte As String = "IdCtaCte"
    Private EGlosa As String = "Glosa"
    Private EComentario1 As String = "Comentario1"
    Private EComentario2 As String = "Comentario2"
    Private EComentario3 As String = "Comentario3"
    Private EComentario4 As String = "Comentario4"
    Private EEstado As String = "Estado"
    Private EFechaEstado As String = "FechaEstado"
    Private ENroMensaje As String = "NroMensaje"
    Private EVigencia As String = "Vigencia"
    Private EEmitido As String = "Emitido"
    Private EPorcentajeAsignado As String = "PorcentajeAsignado"
    Private EAdjuntos As String = "Adjuntos"
    Private EDireccion As String = "Direccion"
    Private ECiudad As String = "Ciudad"
    Private EComuna As String = "Comuna"
    Private EEstadoDir As String = "EstadoDir"
    Private EPais As String = "Pais"
    Private EContacto As String = "Contacto"
    Private EFechaModif As String = "FechaModif"
    Private EFechaUModif As String = "FechaUModif"
    Private EUsuarioModif As String = "UsuarioModif"
    Private EComisionCantidad As String = "ComisionCantidad"
    Private EComisionLPrecio As String = "ComisionLPrecio"
    Private EComisionMonto As String = "ComisionMonto"
    Private EHora As String = "Hora"
    Private ECaja As String = "Caja"
    Private EPago As String = "Pago"
    Private EDonacion As String = "Donacion"
    Private EIdApertura As String = "IdApertura"
    Private EDrCondPago As String = "DrCondPago"
    Private EPorcDr1 As String = "PorcDr1"
    Private EPorcDr2 As String = "PorcDr2"
    Private EPorcDr3 As String = "PorcDr3"
    Private EPorcDr4 As String = "PorcDr4"
    Private EMultipagina As String = "Multipagina"
    Private ENetoBimoneda As String = "NetoBimoneda"
    Private ESubtotalBimoneda As String = "SubtotalBimoneda"
    Private ETotalBimoneda As String = "TotalBimoneda"
    Private EParidadBimoneda As String = "ParidadBimoneda"
    Private EParidadAdic As String = "ParidadAdic"
    ''' <summary>
    ''' AnalisisE1 to AnalisisE4 use mixed case, while ANALISISE5 to ANALISISE20 that follow are
    ''' upper case; in each case the value repeats the field name's casing, so a consumer receives
    ''' exactly that spelling.
    ''' </summary>
    Private EAnalisisE1 As String = "AnalisisE1"
    Private EAnalisisE2 As String = "AnalisisE2"
    Private EAnalisisE3 As String = "AnalisisE3"
    Private EAnalisisE4 As String = "AnalisisE4"
    Private EUsuarioAprueba As String = "UsuarioAprueba"
    Private EANALISISE5 As String = "ANALISISE5"
    Private EANALISISE6 As String = "ANALISISE6"
    Private EANALISISE7 As String = "ANALISISE7"
    Private EANALISISE8 As String = "ANALISISE8"
    Private EANALISISE9 As String = "ANALISISE9"
    Private EANALISISE10 As String = "ANALISISE10"
    Private EANALISISE11 As String = "ANALISISE11"
    Private EANALISISE12 As String = "ANALISISE12"
    Private EANALISISE13 As String = "ANALISISE13"
    Private EANALISISE14 As String = "ANALISISE14"
    Private EANALISISE15 As String = "ANALISISE15"
    Private EANALISISE16 As String = "ANALISISE16"
    Private EANALISISE17 As String = "ANALISISE17"
    Private EANALISISE18 As String = "ANALISISE18"
    Private EANALISISE19 As String = "ANALISISE19"
    Private EANALISISE20 As String = "ANALISISE20"
    Private EIdFolioSucursal As String = "IdFolioSucursal"
    Private ESUPER_DR As String = "SUPER_DR"
    ''' <summary>
    ''' Lower-case in both field name and value, unlike the neighbouring FechaCierre.
    ''' </summary>
    Private Eusuariocierre As String = "usuariocierre"
    Private EFechaCierre As String = "FechaCierre"
    ''' <summary>
    ''' The numbered analysis names resume here at 21 and run to 30, then FechaAprueba sits between
    ''' them and 31 to 60, giving sixty numbered analysis names in this group: 4 + 16 + 10 + 30.
    ''' </summary>
    Private EAnalisisE21 As String = "AnalisisE21"
    Private EAnalisisE22 As String = "AnalisisE22"
    Private EAnalisisE23 As String = "AnalisisE23"
    Private EAnalisisE24 As String = "AnalisisE24"
    Private EAnalisisE25 As String = "AnalisisE25"
    Private EAnalisisE26 As String = "AnalisisE26"
    Private EAnalisisE27 As String = "AnalisisE27"
    Private EAnalisisE28 As String = "AnalisisE28"
    Private EAnalisisE29 As String = "AnalisisE29"
    Private EAnalisisE30 As String = "AnalisisE30"
    Private EFechaAprueba As String = "FechaAprueba"
    Private EAnalisisE31 As String = "AnalisisE31"
    Private EAnalisisE32 As String = "AnalisisE32"
    Private EAnalisisE33 As String = "AnalisisE33"
    Private EAnalisisE34 As String = "AnalisisE34"
    Private EAnalisisE35 As String = "AnalisisE35"
    Private EAnalisisE36 As String = "AnalisisE36"
    Private EAnalisisE37 As String = "AnalisisE37"
    Private EAnalisisE38 As String = "AnalisisE38"
    Private EAnalisisE39 As String = "AnalisisE39"
    Private EAnalisisE40 As String = "AnalisisE40"
    Private EAnalisisE41 As String = "AnalisisE41"
    Private EAnalisisE42 As String = "AnalisisE42"
    Private EAnalisisE43 As String = "AnalisisE43"
    Private EAnalisisE44 As String = "AnalisisE44"
    Private EAnalisisE45 As String = "AnalisisE45"
    Private EAnalisisE46 As String = "AnalisisE46"
    Private EAnalisisE47 As String = "AnalisisE47"
    Private EAnalisisE48 As String = "AnalisisE48"
    Private EAnalisisE49 As String = "AnalisisE49"
    Private EAnalisisE50 As String = "AnalisisE50"
    Private EAnalisisE51 As String = "AnalisisE51"
    Private EAnalisisE52 As String = "AnalisisE52"
    Private EAnalisisE53 As String = "AnalisisE53"
    Private EAnalisisE54 As String = "AnalisisE54"
    Private EAnalisisE55 As String = "AnalisisE55"
    Private EAnalisisE56 As String = "AnalisisE56"
    Private EAnalisisE57 As String = "AnalisisE57"
    Private EAnalisisE58 As String = "AnalisisE58"
    Private EAnalisisE59 As String = "AnalisisE59"
    Private EAnalisisE60 As String = "AnalisisE60"

    ''' <summary>
    ''' Column names for the D group. Several values repeat header names, such as "Empresa",
    ''' "TipoDocto", "Correlativo", "SubTotal", "Neto" and "Total", so a column is reached through
    ''' the field of its own group even when the text is the same.
    ''' </summary>
    Private DEmpresa As String = "Empresa"
    Private DTipoDocto As String = "TipoDocto"
    Private DCorrelativo As String = "Correlativo"
    Private DSecuencia As String = "Secuencia"
    Private DLinea As String = "Linea"
    Private DProducto As String = "Producto"
    Private DCantidad As String = "Cantidad"
    Private DPrecio As String = "Precio"
    Private DPorcentajeDR As String = "PorcentajeDR"
    Private DSubTotal As String = "SubTotal"
    Private DImpuesto As String = "Impuesto"
    Private DNeto As String = "Neto"
    Private DDRGlobal As String = "DRGlobal"
    Private DCosto As String = "Costo"
    Private DTotal As String = "Total"
    Private DPrecioAjustado As String = "PrecioAjustado"
    Private DUnidadIngreso As String = "UnidadIngreso"
    Private DCantidadIngreso As String = "CantidadIngreso"
    Private DPrecioIngreso As String = "PrecioIngreso"
    Private DSubTotalIngreso As String = "SubTotalIngreso"
    Private DImpuestoIngreso As String = "ImpuestoIngreso"
    Private DNetoIngreso As String = "NetoIngreso"
    Private DDRGlobalIngreso As String = "DRGlobalIngreso"
    Private DTotalIngreso As String = "TotalIngreso"
    Private DSerie As String = "Serie"
    Private DLote As String = "Lote"
    Private DFechaVcto As String = "FechaVcto"
    Private DTipoDoctoOrigen As String = "TipoDoctoOrigen"
    Private DCorrelativoOrigen As String = "CorrelativoOrigen"
    Private DSecuenciaOrigen As String = "SecuenciaOrigen"
    Private DBodega As String = "Bodega"
    Private DCentroCosto As String = "CentroCosto"
    Private DProceso As String = "Proceso"
    Private DFactorInventario As String = "FactorInventario"
    Private DFactorInvProyectado As String = "FactorInvProyectado"
    Private DFechaEntrega As String = "FechaEntrega"
    Private DCantidadAsignada As String = "CantidadAsignada"
    Private DFecha As String = "Fecha"
    Private DNivel As String = "Nivel"
    Private DSecciaProceso As String = "SecciaProceso"
    Private DComentario As String = "Comentario"
    Private DVigente As String = "Vigente"
    Private DFechaModif As String = "FechaModif"
    ''' <summary>
    ''' Twenty AUX_VALOR names followed by twenty VALOR names, all upper case; the value is the
    ''' field name with the D dropped.
    ''' </summary>
    Private DAUX_VALOR1 As String = "AUX_VALOR1"
    Private DAUX_VALOR2 As String = "AUX_VALOR2"
    Private DAUX_VALOR3 As String = "AUX_VALOR3"
    Private DAUX_VALOR4 As String = "AUX_VALOR4"
    Private DAUX_VALOR5 As String = "AUX_VALOR5"
    Private DAUX_VALOR6 As String = "AUX_VALOR6"
    Private DAUX_VALOR7 As String = "AUX_VALOR7"
    Private DAUX_VALOR8 As String = "AUX_VALOR8"
    Private DAUX_VALOR9 As String = "AUX_VALOR9"
    Private DAUX_VALOR10 As String = "AUX_VALOR10"
    Private DAUX_VALOR11 As String = "AUX_VALOR11"
    Private DAUX_VALOR12 As String = "AUX_VALOR12"
    Private DAUX_VALOR13 As String = "AUX_VALOR13"
    Private DAUX_VALOR14 As String = "AUX_VALOR14"
    Private DAUX_VALOR15 As String = "AUX_VALOR15"
    Private DAUX_VALOR16 As String = "AUX_VALOR16"
    Private DAUX_VALOR17 As String = "AUX_VALOR17"
    Private DAUX_VALOR18 As String = "AUX_VALOR18"
    Private DAUX_VALOR19 As String = "AUX_VALOR19"
    Private DAUX_VALOR20 As String = "AUX_VALOR20"
    Private DVALOR1 As String = "VALOR1"
    Private DVALOR2 As String = "VALOR2"
    Private DVALOR3 As String = "VALOR3"
    Private DVALOR4 As String = "VALOR4"
    Private DVALOR5 As String = "VALOR5"
    Private DVALOR6 As String = "VALOR6"
    Private DVALOR7 As String = "VALOR7"
    Private DVALOR8 As String = "VALOR8"
    Private DVALOR9 As String = "VALOR9"
    Private DVALOR10 As String = "VALOR10"
    Private DVALOR11 As String = "VALOR11"
    Private DVALOR12 As String = "VALOR12"
    Private DVALOR13 As String = "VALOR13"
    Private DVALOR14 As String = "VALOR14"
    Private DVALOR15 As String = "VALOR15"
    Private DVALOR16 As String = "VALOR16"
    Private DVALOR17 As String = "VALOR17"
    Private DVALOR18 As String = "VALOR18"
    Private DVALOR19 As String = "VALOR19"
    Private DVALOR20 As String = "VALOR20"
    Private DCUP As String = "CUP"
    Private DUbicacion As String = "Ubicacion"
    Private DUbicacion2 As String = "Ubicacion2"
    Private DCuenta As String = "Cuenta"
    Private DRFGrupo1 As String = "RFGrupo1"
    Private DRFGrupo2 As String = "RFGrupo2"
    Private DRFGrupo3 As String = "RFGrupo3"
    Private DEstado_Prod As String = "Estado_Prod"
    Private DPlaca As String = "Placa"
    Private DTransportista As String = "Transportista"
    Private DTipoPallet As String = "TipoPallet"
    Private DTipoCaja As String = "TipoCaja"
    Private DFactorImpto As String = "FactorImpto"
    Private DSeriePrint As String = "SeriePrint"
    Private DPrecioBimoneda As String = "PrecioBimoneda"
    Private DSubtotalBimoneda As String = "SubtotalBimoneda"
    Private DImpuestoBimoneda As String = "ImpuestoBimoneda"
    Private DNetoBimoneda As String = "NetoBimoneda"
    Private DDrGlobalBimoneda As String = "DrGlobalBimoneda"
    Private DTotalBimoneda As String = "TotalBimoneda"
    Private DPrecioListaP As String = "PrecioListaP"
    Private DAnalisis1 As String = "Analisis1"
    Private DAnalisis2 As String = "Analisis2"
    Private DAnalisis3 As String = "Analisis3"
    Private DAnalisis4 As String = "Analisis4"
    Private DAnalisis5 As String = "Analisis5"
    Private DAnalisis6 As String = "Analisis6"
    Private DAnalisis7 As String = "Analisis7"
    Private DAnalisis8 As String = "Analisis8"
    Private DAnalisis9 As String = "Analisis9"
    Private DAnalisis10 As String = "Analisis10"
    Private DAnalisis11 As String = "Analisis11"
    Private DAnalisis12 As String = "Analisis12"
    Private DAnalisis13 As String = "Analisis13"
    Private DAnalisis14 As String = "Analisis14"
    Private DAnalisis15 As String = "Analisis15"
    Private DAnalisis16 As String = "Analisis16"
    Private DAnalisis17 As String = "Analisis17"
    Private DAnalisis18 As String = "Analisis18"
    Private DAnalisis19 As String = "Analisis19"
    Private DAnalisis20 As String = "Analisis20"
    Private DUniMedDynamic As String = "UniMedDynamic"
    Private DProdAlias As String = "ProdAlias"
    Private DFechaVigenciaLp As String = "FechaVigenciaLp"
    Private DLoteDestino As String = "LoteDestino"
    Private DSerieDestino As String = "SerieDestino"
    Private DDoctoOrigenVal As String = "DoctoOrigenVal"
    ''' <summary>
    ''' DRGlobal names come in sets numbered 1 to 5, each repeated with Ingreso and Bimoneda
    ''' suffixes, matching the base, Ingreso and Bimoneda forms used for SubTotal, Neto and Total
    ''' above.
    ''' </summary>
    Private DDRGlobal1 As String = "DRGlobal1"
    Private DDRGlobal2 As String = "DRGlobal2"
    Private DDRGlobal3 As String = "DRGlobal3"
    Private DDRGlobal4 As String = "DRGlobal4"
    Private DDRGlobal5 As String = "DRGlobal5"
    Private DDRGlobal1Ingreso As String = "DRGlobal1Ingreso"
    Private DDRGlobal2Ingreso As String = "DRGlobal2Ingreso"
    Private DDRGlobal3Ingreso As String = "DRGlobal3Ingreso"
    Private DDRGlobal4Ingreso As String = "DRGlobal4Ingreso"
    Private DDRGlobal5Ingreso As String = "DRGlobal5Ingreso"
    Private DDRGlobal1Bimoneda As String = "DRGlobal1Bimoneda"
    Private DDRGlobal2Bimoneda As String = "DRGlobal2Bimoneda"
    Private DDRGlobal3Bimoneda As String = "DRGlobal3Bimoneda"
    Private DDRGlobal4Bimoneda As String = "DRGlobal4Bimoneda"
    Private DDRGlobal5Bimoneda As String = "DRGlobal5Bimoneda"
    ''' <summary>
    ''' Numbering starts at 2 here; the unnumbered PorcentajeDR above, spelled with upper-case DR,
    ''' stands before this run, while the ValPorcentajeDr sets below start at 1.
    ''' </summary>
    Private DPorcentajeDr2 As String = "PorcentajeDr2"
    Private DPorcentajeDr3 As String = "PorcentajeDr3"
    Private DPorcentajeDr4 As String = "PorcentajeDr4"
    Private DPorcentajeDr5 As String = "PorcentajeDr5"
    Private DValPorcentajeDr1 As String = "ValPorcentajeDr1"
    Private DValPorcentajeDr2 As String = "ValPorcentajeDr2"
    Private DValPorcentajeDr3 As String = "ValPorcentajeDr3"
    Private DValPorcentajeDr4 As String = "ValPorcentajeDr4"
    Private DValPorcentajeDr5 As String = "ValPorcentajeDr5"
    Private DValPorcentajeDr1Ingreso As String = "ValPorcentajeDr1Ingreso"
    Private DValPorcentajeDr2Ingreso As String = "ValPorcentajeDr2Ingreso"
    Private DValPorcentajeDr3Ingreso As String = "ValPorcentajeDr3Ingreso"
    Private DValPorcentajeDr4Ingreso As String = "ValPorcentajeDr4Ingreso"
    Private DValPorcentajeDr5Ingreso As String = "ValPorcentajeDr5Ingreso"
    Private DValPorcentajeDr1Bimoneda As String = "ValPorcentajeDr1Bimoneda"
    Private DValPorcentajeDr2Bimoneda As String = "ValPorcentajeDr2Bimoneda"
    Private DValPorcentajeDr3Bimoneda As String = "ValPorcentajeDr3Bimoneda"
    Private DValPorcentajeDr4Bimoneda As String = "ValPorcentajeDr4Bimoneda"
    Private DValPorcentajeDr5Bimoneda As String = "ValPorcentajeDr5Bimoneda"
    Private DCostoBimoneda As String = "CostoBimoneda"
    Private DCupBimoneda As String = "CupBimoneda"
    Private DMontoAsignado As String = "MontoAsignado"
    ''' <summary>
    ''' Detail analysis names continue from 21 to 30 after Analisis1 to Analisis20, giving thirty in
    ''' this group against sixty in the E group.
    ''' </summary>
    Private DAnalisis21 As String = "Analisis21"
    Private DAnalisis22 As String = "Analisis22"
    Private DAnalisis23 As String = "Analisis23"
    Private DAnalisis24 As String = "Analisis24"
    Private DAnalisis25 As String = "Analisis25"
    Private DAnalisis26 As String = "Analisis26"
    Private DAnalisis27 As String = "Analisis27"
    Private DAnalisis28 As String = "Analisis28"
    Private DAnalisis29 As String = "Analisis29"
    Private DAnalisis30 As String = "Analisis30"
    Private DReceta As String = "Receta"

    ''' <summary>
    ''' Column names for the P group; like the other groups it begins with "Empresa", "TipoDocto"
    ''' and "Correlativo".
    ''' </summary>
    Private PEmpresa As String = "Empresa"
    Private PTipoDocto As String = "TipoDocto"
    Private PCorrelativo As String = "Correlativo"
    Private PLinea As String = "Linea"
    Private PCodigoPago As String = "CodigoPago"
    Private PTipoPago As String = "TipoPago"
    Private PFechaVcto As String = "FechaVcto"
    Private PMonto As String = "Monto"
    Private PMontoIngreso As String = "MontoIngreso"
    Private PTipoDoctoPago As String = "TipoDoctoPago"
    Private PNroDoctoPago As String = "NroDoctoPago"
    Private PCuenta As String = "Cuenta"
    Private PMontoBimoneda As String = "MontoBimoneda"
    Private PAjusteBimoneda As String = "AjusteBimoneda"
    Private PEntidad As String = "Entidad"
    Private PNumAutoriza As String = "NumAutoriza"
    Private PCuentaPago As String = "CuentaPago"
    Private PFechaVctoTarjeta As String = "FechaVctoTarjeta"
    Private PPropietarioTarjeta As String = "PropietarioTarjeta"
    Private PFechaVctoDocto As String = "FechaVctoDocto"
    Private PRutComprador As String = "RutComprador"
    Private PRutGirador As String = "RutGirador"
    Private PMonedaPago As String = "MonedaPago"
    Private PMontoPago As String = "MontoPago"
    Private PParidadPago As String = "ParidadPago"
    Private PValorGenerico As String = "ValorGenerico"
    Private PLineaTipo As String = "LineaTipo"

    ''' <summary>
    ''' Column names for the V group, with the same three leading names as every other group, then
    ''' Monto and Ajuste each in base, Ingreso and Bimoneda forms.
    ''' </summary>
    Private VEmpresa As String = "Empresa"
    Private VTipoDocto As String = "TipoDocto"
    Private VCorrelativo As String = "Correlativo"
    Private VNombre As String = "Nombre"
    Private VOrden As String = "Orden"
    Private VFactor As String = "Factor"
    Private VMonto As String = "Monto"
    Private VMontoIngreso As String = "MontoIngreso"
    Private VAjuste As String = "Ajuste"
    Private VAjusteIngreso As String = "AjusteIngreso"
    Private VTexto As String = "Texto"
    Private VPorcentaje As String = "Porcentaje"
    Private VMontoBimoneda As String = "MontoBimoneda"
    Private VAjusteBimoneda As String = "AjusteBimoneda"

    ''' <summary>
    ''' XML message template with two tokens, $TIPO$ inside TIPO and $DESCRIPCION$ inside
    ''' DESCRIPCION. Replacing them, for example with ERROR and a message text, yields one MENSAJE
    ''' element carrying both; any token left unreplaced stays in the output as literal text.
    ''' </summary>
    Private sResultado As String = "<MENSAJE><TIPO>$TIPO$</TIPO><DESCRIPCION>$DESCRIPCION$</DESCRIPCION></MENSAJE>"

    ''' <summary>
    ''' Plain pass-through to pConexionGL with no check and no open or close, so callers get back
    ''' the connection in whatever state it was assigned.
    ''' </summary>
    Public Property ConexionGL As SqlClient.SqlConnection
        Get
            Return pConexionGL
        End Get
        Set(ByVal value As SqlClient.SqlConnection)
            pConexionGL = value
        End Set
    End Property

    ''' <summary>
    ''' Plain pass-through to gArchivo; the path is stored as given, with no check that the file
    ''' exists.
    ''' </summary>
    Public Property Archivo() As String
        Get
            Return gArchivo
        End Get
        Set(ByVal Value As String)
            gArchivo = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes gEmpresa, the same field the constructor fills, so setting Empresa
    ''' afterwards replaces the company passed to New.
    ''' </summary>
    Public Property Empresa() As String
        Get
            Return gEmpresa
        End Get
        Set(ByVal Value As String)
            gEmpresa = Value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as Empresa over gUsuario: a later assignment overrides the Usuario argument
    ''' given to the constructor.
    ''' </summary>
    Public Property Usuario() As String
        Get
            Return gUsuario
        End Get
        Set(ByVal Value As String)
            gUsuario = Value
        End Set
    End Property
    ''' <summary>
    ''' Requires all four arguments and only records them in fields; it opens no connection, creates
    ''' none of the DataTables and leaves ConexionGL, Archivo and oCollDocumentos at Nothing.
    ''' </summary>
    Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal QueryTimeOut As Integer, ByVal Usuario As String)
        gEmpresa = Empresa
        ' Only the connection string is kept; no SqlConnection is built from it here, so
        ' pConexionGL is untouched.
        gStrConexion = StrConexion
        ' Stored as given with no range check, so a zero or negative timeout passes unchanged into
        ' gTimeOut.
        gTimeOut = QueryTimeOut
        gUsuario = Usuario
    End Sub
End Class
