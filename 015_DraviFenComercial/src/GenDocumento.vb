' Holds one document's header values in memory, where each property reads or writes a private
' field with no validation, rules or side effects. The sixty numbered analysis fields have no
' named properties and are reached through one default indexed property keyed by a Cols value. A
' second block of gSave_ fields repeats most working fields with the same names and types, but no
' property here reads or writes them. Option Strict Off is what lets the many Object-typed
' properties store into String and Date fields, and lets the indexer's fallback return the integer
' 0 as a String. Turning it On would stop those lines from compiling. Lists of related items sit
' in VB Collection fields and two public DataTables, and none of them is created here.
Option Strict Off

Partial Public Class GenDocumento

#Region " Private Variables "

       ''' <summary>
       ''' Empresa and Usuario have properties but no gSave_ copy. Like every String field here,
       ''' they stay Nothing until a setter or class code assigns them.
       ''' </summary>
       Private gEmpresa As String
       Private gUsuario As String
       ''' <summary>
       ''' No property exposes this field, so only code inside the class can give it a value. It
       ''' stays Nothing until then.
       ''' </summary>
       Private gStrConexion As String

       ''' <summary>
       ''' TipoDocto, Correlativo, CtaCte and Numero are kept as text and have no gSave_ copy.
       ''' Correlativo's property takes Object, so assigning the integer 105 stores the string
       ''' "105".
       ''' </summary>
       Private gTipoDocto As String
       Private gCorrelativo As String
       Private gCtaCte As String
       Private gNumero As String
       ''' <summary>
       ''' Date fields start at Date.MinValue (year 1, midnight), not Nothing. An unset date
       ''' therefore cannot be told apart from that value, and code that looks for an unset date has
       ''' to compare against it.
       ''' </summary>
       Private gFecha As Date
       Private gProveedor As String
	Private gCliente As String
       Private gBodega As String
       Private gBodega2 As String
       Private gLocal As String
	Private gComprador As String
	Private gVendedor As String
	Private gCentroCosto As String
	''' <summary>
	''' Like gFecha, this Date field is exposed through an Object-typed property, so the conversion
	''' to Date happens inside the setter, not at the caller.
	''' </summary>
	Private gFechaVcto As Date
	Private gListaPrecio As String
	Private gAnalisis As String
       Private gZona As String
       Private gTipoCta As String
	Private gMoneda As String
	''' <summary>
	''' Parity values are text. Reading Paridad returns a String boxed as Object, never a Double,
	''' even when a Double was assigned.
	''' </summary>
	Private gParidad As String
	Private gRefTipoDocto As String
	Private gRefCorrelativo As String
	Private gReferenciaExterna As String
	''' <summary>
	''' Amounts are kept as String, so any sum or comparison needs an explicit numeric conversion
	''' first. Compared as text, "100" &lt; "9" is True because '1' sorts before '9'.
	''' </summary>
	Private gNeto As String
	Private gSubTotal As String
	Private gTotal As String
	Private gNetoIngreso As String
	Private gSubTotalIngreso As String
       Private gTotalIngreso As String
	Private gCentraliza As String
	Private gValoriza As String
	Private gCosteo As String
	Private gAprobacion As String
	Private gTipoComprobante As String
	Private gNroComprobante As String
	''' <summary>
	''' One of several Date fields whose properties differ in type: FechaComprobante, FechaEstado
	''' and FechaUModif take Date, while Fecha, FechaVcto, FechaModif, FechaCierre and FechaAprueba
	''' take Object.
	''' </summary>
	Private gFechaComprobante As Date
	Private gPeriodoLibro As String
	Private gFactorMonto As String
	Private gFactorMontoProyectado As String
	Private gTipoCtaCte As String
	Private gIdCtaCte As String

	''' <summary>
	''' Glosa and the four comments take Object but store String, so a non-text value is converted
	''' to its text form on assignment.
	''' </summary>
	Private gGlosa As String
	Private gComentario1 As String
	Private gComentario2 As String
	Private gComentario3 As String
	Private gComentario4 As String

	''' <summary>
	''' Estado is stored exactly as given; FechaEstado is a separate field, and setting one does not
	''' touch the other.
	''' </summary>
	Private gEstado As String
	Private gFechaEstado As Date
	Private gNroMensaje As String
	Private gVigencia As String
	Private gEmitido As String
	Private gPorcentajeAsignado As String
	''' <summary>
	''' String field behind an Object property. Whatever is assigned to Adjuntos is converted to
	''' text before it is stored.
	''' </summary>
	Private gAdjuntos As String

	''' <summary>
	''' Address parts are independent fields. No property combines them or keeps them consistent
	''' with each other.
	''' </summary>
	Private gDireccion As String
	Private gCiudad As String
	Private gComuna As String
	Private gEstadoDir As String
	Private gPais As String
	Private gContacto As String

	''' <summary>
	''' FechaModif (Object property) and FechaUModif (Date property) are separate Date fields, and
	''' neither is set automatically when other fields change.
	''' </summary>
	Private gFechaModif As Date
	Private gFechaUModif As Date
	Private gUsuarioModif As String
	Private gComisionCantidad As String
	Private gComisionLPrecio As String
	Private gComisionMonto As String
	''' <summary>
	''' Hora is text, not a Date, so it carries no link to gFecha's time part.
	''' </summary>
	Private gHora As String
	Private gCaja As String
	Private gPago As String
	Private gDonacion As String
	Private gIdApertura As String
	Private gDrCondPago As String
	''' <summary>
	''' The four percentages are stored as text exactly as given, with no range check and no
	''' requirement that they add up to any total.
	''' </summary>
	Private gPorcDr1 As String
	Private gPorcDr2 As String
	Private gPorcDr3 As String
	Private gPorcDr4 As String
	Private gMultipagina As String
	Private gParidadAdic As String
	''' <summary>
	''' The Bimoneda amounts are independent of Neto, Subtotal and Total. Nothing here derives one
	''' set from the other through ParidadBimoneda.
	''' </summary>
	Private gNetoBimoneda As String
	Private gSubtotalBimoneda As String
	Private gTotalBimoneda As String
       Private gParidadBimoneda As String

       ''' <summary>
       ''' AnalisisE1 to AnalisisE60 have no named properties. TextValue maps each Cols member to
       ''' exactly one of these fields.
       ''' </summary>
       Private gAnalisisE1 As String
       Private gAnalisisE2 As String
       Private gAnalisisE3 As String
       Private gAnalisisE4 As String
	''' <summary>
	''' Declared among the analysis fields but reached through its own UsuarioAprueba property,
	''' never through TextValue.
	''' </summary>
	Private gUsuarioAprueba As String
       Private gAnalisisE5 As String
       Private gAnalisisE6 As String
       Private gAnalisisE7 As String
       Private gAnalisisE8 As String
       Private gAnalisisE9 As String
       Private gAnalisisE10 As String
       Private gAnalisisE11 As String
       Private gAnalisisE12 As String
       Private gAnalisisE13 As String
       Private gAnalisisE14 As String
       Private gAnalisisE15 As String
       Private gAnalisisE16 As String
       Private gAnalisisE17 As String
	Private gAnalisisE18 As String
	Private gAnalisisE19 As String
	''' <summary>
	''' Exposed as SUPER_DR with an Object type. VB names are case-insensitive, so Super_DR and
	''' SUPER_DR refer to the same property.
	''' </summary>
	Private gSuper_DR As String
	Private gUsuarioCierre As String
	Private gFechaCierre As Date
	Private gAnalisisE20 As String
	Private gAnalisisE21 As String
	Private gAnalisisE22 As String
	Private gAnalisisE23 As String
	Private gAnalisisE24 As String
	Private gAnalisisE25 As String
	Private gAnalisisE26 As String
	Private gAnalisisE27 As String
	Private gAnalisisE28 As String
	Private gAnalisisE29 As String
	Private gAnalisisE30 As String
	''' <summary>
	''' FechaAprueba is a Date field behind an Object property. Assigning Nothing leaves it at
	''' Date.MinValue rather than clearing it.
	''' </summary>
	Private gFechaAprueba As Date
	Private gNroImprimir As String
	Private gTelefono As String
	Private gFax As String
	Private gClasificacion As String

	''' <summary>
	''' E31 to E60 follow the same pattern as E1 to E30: each is String, has a gSave_ twin, and is
	''' read and written only through TextValue.
	''' </summary>
	Private gAnalisisE31 As String
	Private gAnalisisE32 As String
	Private gAnalisisE33 As String
	Private gAnalisisE34 As String
	Private gAnalisisE35 As String
	Private gAnalisisE36 As String
	Private gAnalisisE37 As String
	Private gAnalisisE38 As String
	Private gAnalisisE39 As String
	Private gAnalisisE40 As String
	Private gAnalisisE41 As String
	Private gAnalisisE42 As String
	Private gAnalisisE43 As String
	Private gAnalisisE44 As String
	Private gAnalisisE45 As String
	Private gAnalisisE46 As String
	Private gAnalisisE47 As String
	Private gAnalisisE48 As String
	Private gAnalisisE49 As String
	Private gAnalisisE50 As String
	Private gAnalisisE51 As String
	Private gAnalisisE52 As String
	Private gAnalisisE53 As String
	Private gAnalisisE54 As String
	Private gAnalisisE55 As String
	Private gAnalisisE56 As String
	Private gAnalisisE57 As String
	Private gAnalisisE58 As String
	Private gAnalisisE59 As String
	Private gAnalisisE60 As String

	''' <summary>
	''' IdFolioSucursal takes Object but stores String, so a numeric id such as 7 reads back as "7".
	''' </summary>
	Private gIdFolioSucursal As String

	''' <summary>
	''' Tag has no link to any other field and no gSave_ copy. It holds whatever text a caller
	''' chooses.
	''' </summary>
	Private gTag As String

       ''' <summary>
       ''' Both Record flags start False and have read-only properties, so only code inside this
       ''' class can change them.
       ''' </summary>
       Private gRecordEnabled As Boolean
	Private gRecordFound As Boolean
	''' <summary>
	''' Recalcular starts False. It is the only Boolean a caller can set.
	''' </summary>
	Private gRecalcular As Boolean
	''' <summary>
	''' Text field with no property. Only class code can set it, and it stays Nothing until then.
	''' </summary>
	Private gTimeOut As String

       ''' <summary>
       ''' These Microsoft.VisualBasic.Collection fields start as Nothing and are never instantiated
       ''' in this code, so any path that adds to or iterates them needs an instance assigned first.
       ''' Keep in mind that this Collection type indexes from 1, not 0.
       ''' </summary>
       Private oDocumentos As Collection
       Private oDocumentosReferencian As Collection
       Private oOTs As Collection
       Private ocotizaciones As Collection
       Private oDetalle As Collection
       Private opagos As Collection
       Private oValores As Collection

       ''' <summary>
       ''' Public fields rather than properties, so any caller can replace or clear them directly
       ''' with no notification to the class. Both start as Nothing.
       ''' </summary>
       Public oDataTable As DataTable
       Public oDataTableOrden As DataTable


	'Save Private variables

	Private gSave_Fecha As Date
	''' <summary>
	''' The gSave_ fields match their working counterparts in name and type: Date where the working
	''' field is Date, String elsewhere. There are none for Empresa, Usuario, the connection field,
	''' TipoDocto, Correlativo, CtaCte, Numero, Tag, TimeOut, the flags or the collections. No code
	''' in these properties copies values between the two sets.
	''' </summary>
	Private gSave_Proveedor As String
	Private gSave_Cliente As String
	Private gSave_Bodega As String
	Private gSave_Bodega2 As String
	Private gSave_Local As String
	Private gSave_Comprador As String
	Private gSave_Vendedor As String
	Private gSave_CentroCosto As String
	Private gSave_FechaVcto As Date
	Private gSave_ListaPrecio As String
	Private gSave_Analisis As String
	Private gSave_Zona As String
	Private gSave_TipoCta As String
	Private gSave_Moneda As String
	Private gSave_Paridad As String
	Private gSave_RefTipoDocto As String
	Private gSave_RefCorrelativo As String
	Private gSave_ReferenciaExterna As String
	Private gSave_Neto As String
	Private gSave_SubTotal As String
	Private gSave_Total As String
	Private gSave_NetoIngreso As String
	Private gSave_SubTotalIngreso As String
	Private gSave_TotalIngreso As String
	Private gSave_Centraliza As String
	Private gSave_Valoriza As String
	Private gSave_Costeo As String
	Private gSave_Aprobacion As String
	Private gSave_TipoComprobante As String
	Private gSave_NroComprobante As String
	Private gSave_FechaComprobante As Date
	Private gSave_PeriodoLibro As String
	Private gSave_FactorMonto As String
	Private gSave_FactorMontoProyectado As String
	Private gSave_TipoCtaCte As String
	Private gSave_IdCtaCte As String
	Private gSave_Glosa As String
	Private gSave_Comentario1 As String
	Private gSave_Comentario2 As String
	Private gSave_Comentario3 As String
	Private gSave_Comentario4 As String
	Private gSave_Estado As String
	Private gSave_FechaEstado As Date
	Private gSave_NroMensaje As String
	Private gSave_Vigencia As String
	Private gSave_Emitido As String
	Private gSave_PorcentajeAsignado As String
	Private gSave_Adjuntos As String
	Private gSave_Direccion As String
	Private gSave_Ciudad As String
	Private gSave_Comuna As String
	Private gSave_EstadoDir As String
	Private gSave_Pais As String
	Private gSave_Contacto As String
	Private gSave_FechaModif As Date
	Private gSave_FechaUModif As Date
	Private gSave_UsuarioModif As String
	Private gSave_ComisionCantidad As String
	Private gSave_ComisionLPrecio As String
	Private gSave_ComisionMonto As String
	Private gSave_Hora As String
	Private gSave_Caja As String
	Private gSave_Pago As String
	Private gSave_Donacion As String
	Private gSave_IdApertura As String
	Private gSave_DrCondPago As String
	Private gSave_PorcDr1 As String
	Private gSave_PorcDr2 As String
	Private gSave_PorcDr3 As String
	Private gSave_PorcDr4 As String
	Private gSave_Multipagina As String
	Private gSave_ParidadAdic As String
	Private gSave_NetoBimoneda As String
	Private gSave_SubtotalBimoneda As String
	Private gSave_TotalBimoneda As String
	Private gSave_ParidadBimoneda As String


       ''' <summary>
       ''' The saved analysis values also have no properties. TextValue reads and writes only the
       ''' working gAnalisisE fields and never these.
       ''' </summary>
       Private gSave_AnalisisE1 As String
       Private gSave_AnalisisE2 As String
       Private gSave_AnalisisE3 As String
       Private gSave_AnalisisE4 As String
	''' <summary>
	''' Kept in the same position relative to the analysis fields as gUsuarioAprueba is among the
	''' working fields. Position has no effect in VB, since fields are addressed by name.
	''' </summary>
	Private gSave_UsuarioAprueba As String
       Private gSave_AnalisisE5 As String
       Private gSave_AnalisisE6 As String
       Private gSave_AnalisisE7 As String
       Private gSave_AnalisisE8 As String
       Private gSave_AnalisisE9 As String
       Private gSave_AnalisisE10 As String
       Private gSave_AnalisisE11 As String
       Private gSave_AnalisisE12 As String
       Private gSave_AnalisisE13 As String
       Private gSave_AnalisisE14 As String
       Private gSave_AnalisisE15 As String
       Private gSave_AnalisisE16 As String
       Private gSave_AnalisisE17 As String
	Private gSave_AnalisisE18 As String
	Private gSave_AnalisisE19 As String
	Private gSave_AnalisisE20 As String
	Private gSave_Super_DR As String
	Private gSave_UsuarioCierre As String
	''' <summary>
	''' Date like its working counterpart gFechaCierre. Any copy between the two must keep Date type
	''' or go through a conversion.
	''' </summary>
	Private gSave_FechaCierre As Date
	Private gSave_AnalisisE21 As String
	Private gSave_AnalisisE22 As String
	Private gSave_AnalisisE23 As String
	Private gSave_AnalisisE24 As String
	Private gSave_AnalisisE25 As String
	Private gSave_AnalisisE26 As String
	Private gSave_AnalisisE27 As String
	Private gSave_AnalisisE28 As String
	Private gSave_AnalisisE29 As String
	Private gSave_AnalisisE30 As String
	Private gSave_AnalisisE31 As String
	Private gSave_AnalisisE32 As String
	Private gSave_AnalisisE33 As String
	Private gSave_AnalisisE34 As String
	Private gSave_AnalisisE35 As String
	Private gSave_AnalisisE36 As String
	Private gSave_AnalisisE37 As String
	Private gSave_AnalisisE38 As String
	Private gSave_AnalisisE39 As String
	Private gSave_AnalisisE40 As String
	Private gSave_AnalisisE41 As String
	Private gSave_AnalisisE42 As String
	Private gSave_AnalisisE43 As String
	Private gSave_AnalisisE44 As String
	Private gSave_AnalisisE45 As String
	Private gSave_AnalisisE46 As String
	Private gSave_AnalisisE47 As String
	Private gSave_AnalisisE48 As String
	Private gSave_AnalisisE49 As String
	Private gSave_AnalisisE50 As String
	Private gSave_AnalisisE51 As String
	Private gSave_AnalisisE52 As String
	Private gSave_AnalisisE53 As String
	Private gSave_AnalisisE54 As String
	Private gSave_AnalisisE55 As String
	Private gSave_AnalisisE56 As String
	Private gSave_AnalisisE57 As String
	Private gSave_AnalisisE58 As String
	Private gSave_AnalisisE59 As String
	Private gSave_AnalisisE60 As String
	''' <summary>
	''' Declared as Date to match gFechaAprueba, whose property is Object-typed.
	''' </summary>
	Private gSave_FechaAprueba As Date
	Private gSave_IdFolioSucursal As String
	Private gSave_NroImprimir As String
	Private gSave_Telefono As String
	Private gSave_Fax As String
	''' <summary>
	''' Last of the gSave_ block. Telefono, Fax, Clasificacion and NroImprimir each have a saved
	''' twin here.
	''' </summary>
	Private gSave_Clasificacion As String

#End Region

#Region " Properties "

       ''' <summary>
       ''' A plain pass-through, as is every property in this region except TextValue. There is no
       ''' validation, no change tracking and no effect on the gSave_ fields.
       ''' </summary>
       Property Empresa() As String
           Get
               Return Me.gEmpresa
           End Get
           Set(ByVal Value As String)
               gEmpresa = Value
           End Set
       End Property
       ''' <summary>
       ''' Stores the caller's value as is. Nothing here relates Usuario to UsuarioModif,
       ''' UsuarioAprueba or usuariocierre.
       ''' </summary>
       Property Usuario() As String
           Get
               Return Me.gUsuario
           End Get
           Set(ByVal Value As String)
               gUsuario = Value
           End Set
       End Property

       ''' <summary>
       ''' String-typed, unlike Cliente, which takes Object even though both fields are String.
       ''' </summary>
       Property Proveedor() As String
           Get
               Return Me.gProveedor
           End Get
           Set(ByVal Value As String)
               gProveedor = Value
           End Set
       End Property

       Property Vendedor() As String
           Get
               Return Me.gVendedor
           End Get
           Set(ByVal Value As String)
               gVendedor = Value
           End Set
       End Property

       Property CentroCosto() As String
           Get
               Return Me.gCentroCosto
           End Get
           Set(ByVal Value As String)
               gCentroCosto = Value
           End Set
       End Property

       Property Analisis() As String
           Get
               Return Me.gAnalisis
           End Get
           Set(ByVal Value As String)
               gAnalisis = Value
           End Set
       End Property

       ''' <summary>
       ''' Lowercase name has no effect, because VB is case-insensitive and callers may write Zona.
       ''' </summary>
       Property zona() As String
           Get
               Return Me.gZona
           End Get
           Set(ByVal Value As String)
               gZona = Value
           End Set
       End Property

       Property TipoCta() As String
           Get
               Return Me.gTipoCta
           End Get
           Set(ByVal Value As String)
               gTipoCta = Value
           End Set
       End Property

       Property Comprador() As String
           Get
               Return Me.gComprador
           End Get
           Set(ByVal Value As String)
               gComprador = Value
           End Set
       End Property

       Property ReferenciaExterna() As String
           Get
               Return Me.gReferenciaExterna
           End Get
           Set(ByVal Value As String)
               gReferenciaExterna = Value
           End Set
       End Property

       Property Centraliza() As String
           Get
               Return Me.gCentraliza
           End Get
           Set(ByVal Value As String)
               gCentraliza = Value
           End Set
       End Property

       Property Valoriza() As String
           Get
               Return Me.gValoriza
           End Get
           Set(ByVal Value As String)
               gValoriza = Value
           End Set
       End Property

       ''' <summary>
       ''' As with zona, the lowercase spelling does not matter to callers. Costeo resolves to this
       ''' same property.
       ''' </summary>
       Property costeo() As String
           Get
               Return Me.gCosteo
           End Get
           Set(ByVal Value As String)
               gCosteo = Value
           End Set
       End Property

       Property TipoComprobante() As String
           Get
               Return Me.gTipoComprobante
           End Get
           Set(ByVal Value As String)
               gTipoComprobante = Value
           End Set
       End Property

       Property NroComprobante() As String
           Get
               Return Me.gNroComprobante
           End Get
           Set(ByVal Value As String)
               gNroComprobante = Value
           End Set
       End Property

       ''' <summary>
       ''' Typed as Date, so with Option Strict Off a String argument is converted at the call site
       ''' before the setter runs. Text that is not a date fails there with InvalidCastException.
       ''' </summary>
       Property FechaComprobante() As Date
           Get
               Return Me.gFechaComprobante
           End Get
           Set(ByVal Value As Date)
               gFechaComprobante = Value
           End Set
       End Property
       Property FechaEstado() As Date
           Get
               Return Me.gFechaEstado
           End Get
           Set(ByVal Value As Date)
               gFechaEstado = Value
           End Set
       End Property

       ''' <summary>
       ''' Estado takes String directly. Compare Vigencia and Emitido, which take Object for similar
       ''' single-value flags.
       ''' </summary>
       Property Estado() As String
           Get
               Return Me.gEstado
           End Get
           Set(ByVal Value As String)
               gEstado = Value
           End Set
       End Property

       Property NroMensaje() As String
           Get
               Return Me.gNroMensaje
           End Get
           Set(ByVal Value As String)
               gNroMensaje = Value
           End Set
       End Property

       Property PorcentajeAsignado() As String
           Get
               Return Me.gPorcentajeAsignado
           End Get
           Set(ByVal Value As String)
               gPorcentajeAsignado = Value
           End Set
       End Property
       ''' <summary>
       ''' Object in, String field. Assigning 3 stores "3", and reading returns a String boxed as
       ''' Object, not the original type. Assigning DBNull.Value, as read from a DataRow, raises
       ''' InvalidCastException, because DBNull has no String conversion.
       ''' </summary>
       Property Adjuntos() As Object
           Get
               Return Me.gAdjuntos
           End Get
           Set(ByVal Value As Object)
               gAdjuntos = Value
           End Set
       End Property

       ''' <summary>
       ''' Lowercase property name over gDireccion. Callers can write Direccion, since VB is
       ''' case-insensitive.
       ''' </summary>
       Property direccion() As String
           Get
               Return Me.gDireccion
           End Get
           Set(ByVal Value As String)
               gDireccion = Value
           End Set
       End Property

       Property comuna() As String
           Get
               Return Me.gComuna
           End Get
           Set(ByVal Value As String)
               gComuna = Value
           End Set
       End Property

       Property Ciudad() As String
           Get
               Return Me.gCiudad
           End Get
           Set(ByVal Value As String)
               gCiudad = Value
           End Set
       End Property

       Property EstadoDir() As String
           Get
               Return Me.gEstadoDir
           End Get
           Set(ByVal Value As String)
               gEstadoDir = Value
           End Set
       End Property

       Property Pais() As String
           Get
               Return Me.gPais
           End Get
           Set(ByVal Value As String)
               gPais = Value
           End Set
       End Property

       Property Contacto() As String
           Get
               Return Me.gContacto
           End Get
           Set(ByVal Value As String)
               gContacto = Value
           End Set
       End Property

	''' <summary>
	''' The setter converts through late binding. A Date passes through, date text is parsed,
	''' Nothing becomes Date.MinValue, and DBNull or non-date text raises InvalidCastException.
	''' </summary>
	Property FechaModif() As Object
		Get
			Return Me.gFechaModif
		End Get
		Set(ByVal Value As Object)
			gFechaModif = Value
		End Set
	End Property
	''' <summary>
	''' Commission values are kept as text even though the property accepts any Object. A Decimal
	''' such as 12.5 is stored in its string form.
	''' </summary>
	Property ComisionCantidad() As Object
		Get
			Return Me.gComisionCantidad
		End Get
		Set(ByVal Value As Object)
			gComisionCantidad = Value
		End Set
       End Property
	Property ComisionMonto() As Object
		Get
			Return Me.gComisionMonto
		End Get
		Set(ByVal Value As Object)
			gComisionMonto = Value
		End Set
       End Property
	''' <summary>
	''' Backed by gComisionLPrecio. The lowercase first letter is irrelevant to callers.
	''' </summary>
	Property comisionLPrecio() As Object
		Get
			Return Me.gComisionLPrecio
		End Get
		Set(ByVal Value As Object)
			gComisionLPrecio = Value
		End Set
	End Property

	''' <summary>
	''' Date-typed, while FechaModif is Object-typed over the same kind of field. Code that sets
	''' both passes values through two different conversion points.
	''' </summary>
	Property FechaUModif() As Date
		Get
			Return Me.gFechaUModif
		End Get
		Set(ByVal Value As Date)
			gFechaUModif = Value
		End Set
	End Property
	''' <summary>
	''' Pago, Caja, Donacion and IdApertura are independent text fields, with no check linking a
	''' payment to a cash register or opening.
	''' </summary>
	Property Pago() As String
		Get
			Return Me.gPago
		End Get
		Set(ByVal Value As String)
			gPago = Value
		End Set
	End Property

	Property Caja() As String
		Get
			Return Me.gCaja
		End Get
		Set(ByVal Value As String)
			gCaja = Value
		End Set
	End Property


	Property Donacion() As String
		Get
			Return Me.gDonacion
		End Get
		Set(ByVal Value As String)
			gDonacion = Value
		End Set
	End Property

	Property IdApertura() As String
		Get
			Return Me.gIdApertura
		End Get
		Set(ByVal Value As String)
			gIdApertura = Value
		End Set
	End Property

	''' <summary>
	''' Stored as given. The PorcDr percentages are not derived from this value.
	''' </summary>
	Property DrCondPago() As String
		Get
			Return Me.gDrCondPago
		End Get
		Set(ByVal Value As String)
			gDrCondPago = Value
		End Set
	End Property

	''' <summary>
	''' PorcDr1 to PorcDr4 are four separate properties, not an indexed set like the analysis
	''' fields, so a loop over them has to name each one.
	''' </summary>
	Property PorcDr1() As String
		Get
			Return Me.gPorcDr1
		End Get
		Set(ByVal Value As String)
			gPorcDr1 = Value
		End Set
	End Property

	Property PorcDr2() As String
		Get
			Return Me.gPorcDr2
		End Get
		Set(ByVal Value As String)
			gPorcDr2 = Value
		End Set
	End Property

	Property PorcDr3() As String
		Get
			Return Me.gPorcDr3
		End Get
		Set(ByVal Value As String)
			gPorcDr3 = Value
		End Set
	End Property

	Property PorcDr4() As String
		Get
			Return Me.gPorcDr4
		End Get
		Set(ByVal Value As String)
			gPorcDr4 = Value
		End Set
	End Property

	''' <summary>
	''' Multipagina is text, so any flag-like use depends on the caller agreeing on the string
	''' values.
	''' </summary>
	Property Multipagina() As String
		Get
			Return Me.gMultipagina
		End Get
		Set(ByVal Value As String)
			gMultipagina = Value
		End Set
	End Property

	Property ParidadAdic() As String
		Get
			Return Me.gParidadAdic
		End Get
		Set(ByVal Value As String)
			gParidadAdic = Value
		End Set
       End Property
       ''' <summary>
       ''' Object in, String stored. Reading back Aprobacion after assigning True returns the text
       ''' form of True, not a Boolean.
       ''' </summary>
       Property Aprobacion() As Object
           Get
               Return Me.gAprobacion
           End Get
           Set(ByVal Value As Object)
               gAprobacion = Value
           End Set
       End Property
       ''' <summary>
       ''' CtaCte takes String, while TipoCtaCte and IdCtaCte take Object; all three store text.
       ''' </summary>
       Property CtaCte() As String
           Get
               Return Me.gCtaCte
           End Get
           Set(ByVal Value As String)
               gCtaCte = Value
           End Set
       End Property

       ''' <summary>
       ''' The four comment properties are Object-typed. Each converts its value to text and keeps
       ''' it independently of Glosa.
       ''' </summary>
       Property Comentario1() As Object
           Get
               Return Me.gComentario1
           End Get
           Set(ByVal Value As Object)
               gComentario1 = Value
           End Set
       End Property

       Property Comentario2() As Object
           Get
               Return Me.gComentario2
           End Get
           Set(ByVal Value As Object)
               gComentario2 = Value
           End Set
       End Property

       Property Comentario3() As Object
           Get
               Return Me.gComentario3
           End Get
           Set(ByVal Value As Object)
               gComentario3 = Value
           End Set
       End Property

       Property Comentario4() As Object
           Get
               Return Me.gComentario4
           End Get
           Set(ByVal Value As Object)
               gComentario4 = Value
           End Set
       End Property

       ''' <summary>
       ''' Reading returns a String even when a number was stored, so numeric comparisons with
       ''' Correlativo rely on late-bound conversion under Option Strict Off.
       ''' </summary>
       Property Correlativo() As Object
           Get
               Return Me.gCorrelativo
           End Get
           Set(ByVal Value As Object)
               gCorrelativo = Value
           End Set
       End Property

       ''' <summary>
       ''' Object-typed over a String field, unlike Proveedor, so DBNull assigned here raises
       ''' InvalidCastException.
       ''' </summary>
       Property Cliente() As Object
           Get
               Return Me.gCliente
           End Get
           Set(ByVal Value As Object)
               gCliente = Value
           End Set
       End Property

		Property Emitido() As Object
			Get
				Return Me.gEmitido
			End Get
			Set(ByVal Value As Object)
				gEmitido = Value
			End Set
		End Property

		Property FactorMonto() As String
			Get
				Return Me.gFactorMonto
			End Get
			Set(ByVal Value As String)
				gFactorMonto = Value
			End Set
		End Property

		Property FactorMontoProyectado() As String
			Get
				Return Me.gFactorMontoProyectado
			End Get
			Set(ByVal Value As String)
				gFactorMontoProyectado = Value
			End Set
		End Property

		''' <summary>
		''' Reading returns a boxed Date. If nothing was assigned, it is Date.MinValue rather than
		''' Nothing, so a test like Fecha Is Nothing is never True.
		''' </summary>
		Property Fecha() As Object
			Get
				Return Me.gFecha
			End Get
			Set(ByVal Value As Object)
				gFecha = Value
			End Set
		End Property

		''' <summary>
		''' Same conversion rules as Fecha: date text is parsed, and Nothing leaves the field at
		''' Date.MinValue.
		''' </summary>
		Property FechaVcto() As Object
			Get
				Return Me.gFechaVcto
			End Get
			Set(ByVal Value As Object)
				gFechaVcto = Value
			End Set
		End Property

		Property Glosa() As Object
			Get
				Return Me.gGlosa
			End Get
			Set(ByVal Value As Object)
				gGlosa = Value
			End Set
		End Property

		''' <summary>
		''' Hora takes Object and stores text. A Date or TimeSpan assigned here is converted to its
		''' string form.
		''' </summary>
		Property Hora() As Object
			Get
				Return Me.gHora
			End Get
			Set(ByVal Value As Object)
				gHora = Value
			End Set
		End Property

		Property IdCtaCte() As Object
			Get
				Return Me.gIdCtaCte
			End Get
			Set(ByVal Value As Object)
				gIdCtaCte = Value
			End Set
		End Property

       Property ListaPrecio() As String
           Get
               Return Me.gListaPrecio
           End Get
           Set(ByVal Value As String)
               gListaPrecio = Value
           End Set
       End Property

       Property Bodega() As String
           Get
               Return Me.gBodega
           End Get
           Set(ByVal Value As String)
               gBodega = Value
           End Set
       End Property

       Property Bodega2() As String
           Get
               Return Me.gBodega2
           End Get
           Set(ByVal Value As String)
               gBodega2 = Value
           End Set
       End Property

       ''' <summary>
       ''' Object-typed over a String field. Moneda and Paridad are not checked against each other.
       ''' </summary>
       Property Moneda() As Object
           Get
               Return Me.gMoneda
           End Get
           Set(ByVal Value As Object)
               gMoneda = Value
           End Set
       End Property

		''' <summary>
		''' String-typed amount. Neto, Subtotal and Total are independent fields, and no property
		''' computes one from the others.
		''' </summary>
		Property Neto() As String
			Get
				Return Me.gNeto
			End Get
			Set(ByVal Value As String)
				gNeto = Value
			End Set
		End Property

		Property NetoBimoneda() As String
			Get
				Return Me.gNetoBimoneda
			End Get
			Set(ByVal Value As String)
				gNetoBimoneda = Value
			End Set
		End Property

		Property NetoIngreso() As String
			Get
				Return Me.gNetoIngreso
			End Get
			Set(ByVal Value As String)
				gNetoIngreso = Value
			End Set
		End Property

		Property Numero() As String
			Get
				Return Me.gNumero
			End Get
			Set(ByVal Value As String)
				gNumero = Value
			End Set
		End Property

		''' <summary>
		''' Object in, String stored. A numeric parity read back comes out as text inside an Object.
		''' </summary>
		Property Paridad() As Object
			Get
				Return Me.gParidad
			End Get
			Set(ByVal Value As Object)
				gParidad = Value
			End Set
		End Property

		Property ParidadBimoneda() As Object
			Get
				Return Me.gParidadBimoneda
			End Get
			Set(ByVal Value As Object)
				gParidadBimoneda = Value
			End Set
		End Property

		Property PeriodoLibro() As Object
			Get
				Return Me.gPeriodoLibro
			End Get
			Set(ByVal Value As Object)
				gPeriodoLibro = Value
			End Set
		End Property

		Property RefCorrelativo() As String
			Get
				Return Me.gRefCorrelativo
			End Get
			Set(ByVal Value As String)
				gRefCorrelativo = Value
			End Set
		End Property

		Property RefTipodocto() As String
			Get
				Return Me.gRefTipoDocto
			End Get
			Set(ByVal Value As String)
				gRefTipoDocto = Value
			End Set
		End Property

		''' <summary>
		''' Object-typed, unlike Neto and Total, which take String. All three store text.
		''' </summary>
		Property Subtotal() As Object
			Get
				Return Me.gSubTotal
			End Get
			Set(ByVal Value As Object)
				gSubTotal = Value
			End Set
		End Property

		Property SubtotalBimoneda() As String
			Get
				Return Me.gSubtotalBimoneda
			End Get
			Set(ByVal Value As String)
				gSubtotalBimoneda = Value
			End Set
		End Property

		Property SubTotalIngreso() As String
			Get
				Return Me.gSubTotalIngreso
			End Get
			Set(ByVal Value As String)
				gSubTotalIngreso = Value
			End Set
		End Property

		Property TipoCtaCte() As Object
			Get
				Return Me.gTipoCtaCte
			End Get
			Set(ByVal Value As Object)
				gTipoCtaCte = Value
			End Set
		End Property

		''' <summary>
		''' TipoDocto has no gSave_ copy. Changing it affects only this field.
		''' </summary>
		Property TipoDocto() As String
			Get
				Return Me.gTipoDocto
			End Get
			Set(ByVal Value As String)
				gTipoDocto = Value
			End Set
		End Property

		''' <summary>
		''' Total is text, so adding it to another amount without conversion performs string
		''' concatenation under the &amp; operator or late-bound addition under +.
		''' </summary>
		Property Total() As String
			Get
				Return Me.gTotal
			End Get
			Set(ByVal Value As String)
				gTotal = Value
			End Set
		End Property

		Property TotalBimoneda() As String
			Get
				Return Me.gTotalBimoneda
			End Get
			Set(ByVal Value As String)
				gTotalBimoneda = Value
			End Set
		End Property

		Property TotalIngreso() As String
			Get
				Return Me.gTotalIngreso
			End Get
			Set(ByVal Value As String)
				gTotalIngreso = Value
			End Set
		End Property

		''' <summary>
		''' Object in, String stored. As with Emitido, the value read back is text.
		''' </summary>
		Property Vigencia() As Object
			Get
				Return Me.gVigencia
			End Get
			Set(ByVal Value As Object)
				gVigencia = Value
			End Set
		End Property

		Property UsuarioAprueba() As String
			Get
				Return Me.gUsuarioAprueba
			End Get
			Set(ByVal Value As String)
				gUsuarioAprueba = Value
			End Set
		End Property
		''' <summary>
		''' UsuarioModif takes Object while UsuarioAprueba takes String. Both fields are String.
		''' </summary>
		Property UsuarioModif() As Object
			Get
				Return Me.gUsuarioModif
			End Get
			Set(ByVal Value As Object)
				gUsuarioModif = Value
			End Set
       End Property
       ''' <summary>
       ''' Object in, String out. The type of the value read back does not match what was assigned
       ''' unless a String was assigned.
       ''' </summary>
       Property IdFolioSucursal() As Object
           Get
               Return Me.gIdFolioSucursal
           End Get
           Set(ByVal Value As Object)
               gIdFolioSucursal = Value
           End Set
       End Property

       ''' <summary>
       ''' The setter parameter is lowercase value. VB treats it the same as Value in the other
       ''' setters.
       ''' </summary>
       Property SUPER_DR() As Object
           Get
               Return Me.gSuper_DR
           End Get
           Set(ByVal value As Object)
               gSuper_DR = value
           End Set
       End Property

		''' <summary>
		''' Lowercase name with an Object type. Callers can write UsuarioCierre, since VB is
		''' case-insensitive.
		''' </summary>
		Property usuariocierre() As Object
			Get
				Return Me.gUsuarioCierre
			End Get
			Set(ByVal Value As Object)
				gUsuarioCierre = Value
			End Set
		End Property

        ''' <summary>
        ''' Object in, Date stored. Nothing becomes Date.MinValue, and DBNull raises
        ''' InvalidCastException.
        ''' </summary>
        Property FechaCierre() As Object
               Get
                   Return Me.gFechaCierre
               End Get
               Set(ByVal Value As Object)
                   gFechaCierre = Value
               End Set
           End Property

		''' <summary>
		''' Behaves like FechaCierre. FechaAprueba and UsuarioAprueba are set independently and
		''' never together.
		''' </summary>
		Property FechaAprueba() As Object
               Get
                   Return Me.gFechaAprueba
               End Get
               Set(ByVal Value As Object)
                   gFechaAprueba = Value
               End Set
           End Property

       ''' <summary>
       ''' String-typed pass-through over gLocal.
       ''' </summary>
       Property Local() As String
           Get
               Return Me.gLocal
           End Get
           Set(ByVal Value As String)
               gLocal = Value
           End Set
       End Property

	''' <summary>
	''' These accessors omit Me, which still refers to the same instance field, so they behave
	''' exactly like the others.
	''' </summary>
	Property NroImprimir() As String
		Get
			Return gNroImprimir
		End Get
		Set(ByVal Value As String)
			gNroImprimir = Value
		End Set
       End Property
       Property Telefono() As String
           Get
               Return gTelefono
           End Get
           Set(ByVal Value As String)
               gTelefono = Value
           End Set
       End Property
       Property Fax() As String
           Get
               Return gFax
           End Get
           Set(ByVal Value As String)
               gFax = Value
           End Set
       End Property
       Property Clasificacion() As String
           Get
               Return gClasificacion
           End Get
           Set(ByVal Value As String)
               gClasificacion = Value
           End Set
       End Property

		''' <summary>
		''' Default indexed property: doc(Cols.AnalisisE7) reads or writes gAnalisisE7 without
		''' naming TextValue. A Select Case over the Cols value picks one of sixty fields, E1
		''' through E60.
		''' </summary>
		Default Property TextValue(ByVal Column As Cols) As String
			Get
				Select Case CType(Column, Cols)
                   Case Cols.AnalisisE1
                       Return gAnalisisE1
                   Case Cols.AnalisisE2
                       Return gAnalisisE2
                   Case Cols.AnalisisE3
                       Return gAnalisisE3
                   Case Cols.AnalisisE4
                       Return gAnalisisE4
                   Case Cols.AnalisisE5
                       Return gAnalisisE5
                   Case Cols.AnalisisE6
                       Return gAnalisisE6
                   Case Cols.AnalisisE7
                       Return gAnalisisE7
                   Case Cols.AnalisisE8
                       Return gAnalisisE8
                   Case Cols.AnalisisE9
                       Return gAnalisisE9
                   Case Cols.AnalisisE10
                       Return gAnalisisE10
                   Case Cols.AnalisisE11
                       Return gAnalisisE11
                   Case Cols.AnalisisE12
                       Return gAnalisisE12
                   Case Cols.AnalisisE13
                       Return gAnalisisE13
                   Case Cols.AnalisisE14
                       Return gAnalisisE14
                   Case Cols.AnalisisE15
                       Return gAnalisisE15
                   Case Cols.AnalisisE16
                       Return gAnalisisE16
                   Case Cols.AnalisisE17
                       Return gAnalisisE17
                   Case Cols.AnalisisE18
                       Return gAnalisisE18
                   Case Cols.AnalisisE19
                       Return gAnalisisE19
				' Cases from E20 onward follow the same one-to-one pattern. Adding a Cols member
				' needs a matching Case here and in the setter, or it falls into Case Else.
				Case Cols.AnalisisE20
					Return gAnalisisE20
				Case Cols.AnalisisE21
					Return gAnalisisE21
				Case Cols.AnalisisE22
					Return gAnalisisE22
				Case Cols.AnalisisE23
					Return gAnalisisE23
				Case Cols.AnalisisE24
					Return gAnalisisE24
				Case Cols.AnalisisE25
					Return gAnalisisE25
				Case Cols.AnalisisE26
					Return gAnalisisE26
				Case Cols.AnalisisE27
					Return gAnalisisE27
				Case Cols.AnalisisE28
					Return gAnalisisE28
				Case Cols.AnalisisE29
					Return gAnalisisE29
				Case Cols.AnalisisE30
					Return gAnalisisE30
				Case Cols.AnalisisE31
					Return gAnalisisE31
				Case Cols.AnalisisE32
					Return gAnalisisE32
				Case Cols.AnalisisE33
					Return gAnalisisE33
				Case Cols.AnalisisE34
					Return gAnalisisE34
				Case Cols.AnalisisE35
					Return gAnalisisE35
				Case Cols.AnalisisE36
					Return gAnalisisE36
				Case Cols.AnalisisE37
					Return gAnalisisE37
				Case Cols.AnalisisE38
					Return gAnalisisE38
				Case Cols.AnalisisE39
					Return gAnalisisE39
				Case Cols.AnalisisE40
					Return gAnalisisE40
				Case Cols.AnalisisE41
					Return gAnalisisE41
				Case Cols.AnalisisE42
					Return gAnalisisE42
				Case Cols.AnalisisE43
					Return gAnalisisE43
				Case Cols.AnalisisE44
					Return gAnalisisE44
				Case Cols.AnalisisE45
					Return gAnalisisE45
				Case Cols.AnalisisE46
					Return gAnalisisE46
				Case Cols.AnalisisE47
					Return gAnalisisE47
				Case Cols.AnalisisE48
					Return gAnalisisE48
				Case Cols.AnalisisE49
					Return gAnalisisE49
				Case Cols.AnalisisE50
					Return gAnalisisE50
				Case Cols.AnalisisE51
					Return gAnalisisE51
				Case Cols.AnalisisE52
					Return gAnalisisE52
				Case Cols.AnalisisE53
					Return gAnalisisE53
				Case Cols.AnalisisE54
					Return gAnalisisE54
				Case Cols.AnalisisE55
					Return gAnalisisE55
				Case Cols.AnalisisE56
					Return gAnalisisE56
				Case Cols.AnalisisE57
					Return gAnalisisE57
				Case Cols.AnalisisE58
					Return gAnalisisE58
				Case Cols.AnalisisE59
					Return gAnalisisE59
				Case Cols.AnalisisE60
					Return gAnalisisE60

                   ' Any Cols value outside E1 to E60 lands here.
                   Case Else

                       ' Option Strict Off converts the integer 0 to the String "0". An unmapped
                       ' column therefore reads as "0", while a mapped column that was never set
                       ' reads as Nothing.
                       Return 0
               End Select
		End Get
		Set(ByVal Value As String)
			' There is no Case Else here, so writing to an unmapped column is silently ignored. A
			' later read of that column still returns "0".
			Select Case CType(Column, Cols)
               Case Cols.AnalisisE1
                   gAnalisisE1 = Value
               Case Cols.AnalisisE2
                   gAnalisisE2 = Value
               Case Cols.AnalisisE3
                   gAnalisisE3 = Value
               Case Cols.AnalisisE4
                   gAnalisisE4 = Value
               Case Cols.AnalisisE5
                   gAnalisisE5 = Value
               Case Cols.AnalisisE6
                   gAnalisisE6 = Value
               Case Cols.AnalisisE7
                   gAnalisisE7 = Value
               Case Cols.AnalisisE8
                   gAnalisisE8 = Value
               Case Cols.AnalisisE9
                   gAnalisisE9 = Value
               Case Cols.AnalisisE10
                   gAnalisisE10 = Value
               Case Cols.AnalisisE11
                   gAnalisisE11 = Value
               Case Cols.AnalisisE12
                   gAnalisisE12 = Value
               Case Cols.AnalisisE13
                   gAnalisisE13 = Value
               Case Cols.AnalisisE14
                   gAnalisisE14 = Value
               Case Cols.AnalisisE15
                   gAnalisisE15 = Value
               Case Cols.AnalisisE16
                   gAnalisisE16 = Value
               Case Cols.AnalisisE17
                   gAnalisisE17 = Value
               Case Cols.AnalisisE18
                   gAnalisisE18 = Value
               Case Cols.AnalisisE19
                   gAnalisisE19 = Value
			Case Cols.AnalisisE20
				gAnalisisE20 = Value
			Case Cols.AnalisisE21
				gAnalisisE21 = Value
			Case Cols.AnalisisE22
				gAnalisisE22 = Value
			Case Cols.AnalisisE23
				gAnalisisE23 = Value
			Case Cols.AnalisisE24
				gAnalisisE24 = Value
			Case Cols.AnalisisE25
				gAnalisisE25 = Value
			Case Cols.AnalisisE26
				gAnalisisE26 = Value
			Case Cols.AnalisisE27
				gAnalisisE27 = Value
			Case Cols.AnalisisE28
				gAnalisisE28 = Value
			Case Cols.AnalisisE29
				gAnalisisE29 = Value
			Case Cols.AnalisisE30
				gAnalisisE30 = Value
			Case Cols.AnalisisE31
				gAnalisisE31 = Value
			Case Cols.AnalisisE32
				gAnalisisE32 = Value
			Case Cols.AnalisisE33
				gAnalisisE33 = Value
			Case Cols.AnalisisE34
				gAnalisisE34 = Value
			Case Cols.AnalisisE35
				gAnalisisE35 = Value
			Case Cols.AnalisisE36
				gAnalisisE36 = Value
			Case Cols.AnalisisE37
				gAnalisisE37 = Value
			Case Cols.AnalisisE38
				gAnalisisE38 = Value
			Case Cols.AnalisisE39
				gAnalisisE39 = Value
			Case Cols.AnalisisE40
				gAnalisisE40 = Value
			Case Cols.AnalisisE41
				gAnalisisE41 = Value
			Case Cols.AnalisisE42
				gAnalisisE42 = Value
			Case Cols.AnalisisE43
				gAnalisisE43 = Value
			Case Cols.AnalisisE44
				gAnalisisE44 = Value
			Case Cols.AnalisisE45
				gAnalisisE45 = Value
			Case Cols.AnalisisE46
				gAnalisisE46 = Value
			Case Cols.AnalisisE47
				gAnalisisE47 = Value
			Case Cols.AnalisisE48
				gAnalisisE48 = Value
			Case Cols.AnalisisE49
				gAnalisisE49 = Value
			Case Cols.AnalisisE50
				gAnalisisE50 = Value
			Case Cols.AnalisisE51
				gAnalisisE51 = Value
			Case Cols.AnalisisE52
				gAnalisisE52 = Value
			Case Cols.AnalisisE53
				gAnalisisE53 = Value
			Case Cols.AnalisisE54
				gAnalisisE54 = Value
			Case Cols.AnalisisE55
				gAnalisisE55 = Value
			Case Cols.AnalisisE56
				gAnalisisE56 = Value
			Case Cols.AnalisisE57
				gAnalisisE57 = Value
			Case Cols.AnalisisE58
				gAnalisisE58 = Value
			Case Cols.AnalisisE59
				gAnalisisE59 = Value
			Case Cols.AnalisisE60
				' Each assignment replaces the whole text. Assigning Nothing returns the field to
				' its initial state, so a read gives Nothing again.
				gAnalisisE60 = Value

			End Select
		End Set
	End Property

		''' <summary>
		''' Pass-through with no gSave_ twin, so Tag is outside whatever the saved set is used for.
		''' </summary>
		Property Tag() As String
			Get
				Return Me.gTag
			End Get
			Set(ByVal Value As String)
				gTag = Value
               End Set
           End Property

           ''' <summary>
           ''' Only stored here. Setting it True does not, by itself, recompute Neto, Subtotal or
           ''' Total through any property in this class.
           ''' </summary>
           Property Recalcular() As Boolean
               Get
                   Return Me.gRecalcular
               End Get
               Set(ByVal Value As Boolean)
                   gRecalcular = Value
               End Set
           End Property

           ''' <summary>
           ''' No setter, so the value can change only from code inside this class. Until such code
           ''' runs, it reads False.
           ''' </summary>
           Public ReadOnly Property RecordEnabled() As Boolean
               Get
                   Return Me.gRecordEnabled
               End Get
           End Property

           ''' <summary>
           ''' Read-only like RecordEnabled and False by default. Callers can test it but cannot
           ''' clear or set it.
           ''' </summary>
           Public ReadOnly Property RecordFound() As Boolean
               Get
                   Return Me.gRecordFound
               End Get
           End Property


#End Region

End Class
