' Declares the interfaces that commercial parameter objects implement: one general parameter
' interface, plus interfaces for the items its collections and tables hold. The general interface
' holds a company string and a SqlConnection alongside scalar settings, Collection properties and
' DataTable properties. Every member is a read-write property, and no methods or call order are
' defined. Each implementer therefore decides how values are loaded, shared and kept consistent.
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' This class holds only nested interfaces, so implementers refer to them by the qualified name,
''' for example elvavelParamGeneralesComercialCE.IParamGeneralComercial.
''' </summary>
Public Class elvavelParamGeneralesComercialCE
    ''' <summary>
    ''' Implementations hold a SqlConnection object for callers to use, but this interface says
    ''' nothing about who opens, closes or disposes it.
    ''' </summary>
    Public Interface IParamGeneralComercial
        Property Empresa() As String
        Property ConexionGL() As SqlConnection
        Property EsSap() As Boolean
        Property BDSap() As String
        Property SysAjustemax() As Integer
        Property ImpFiscalSWAutocorte() As String
        Property ImpFiscalSWSubtotal() As String
        Property OrsanValidaCheque() As Boolean
        Property OrsanOrigen() As String
        Property OrsanUsuario() As String
        Property OrsanPassword() As String
        Property OrsanSubcontrato() As String
        Property ServerPort() As String
        Property OrsanDireccionIP() As String

        ''' <summary>
        ''' These are Microsoft.VisualBasic.Collection values, which are 1-based and store Object
        ''' items, so every read needs a cast at the call site to the matching nested interface or
        ''' other type.
        ''' </summary>
        Property Monedas() As Collection
        Property Impuestos() As Collection
        Property Periodos() As Collection
        Property Pagos() As Collection
        Property Bodegas() As Collection
        Property Ubicaciones() As Collection
        Property Vendedores() As Collection

        Property MonedaBase() As String
        Property Bimoneda() As String
        Property DecimalesCantidad() As Integer
        Property DSimple() As Boolean
        Property ParamXBodega() As Boolean
        Property StockXLinea() As Boolean
        ''' <summary>
        ''' ImpFiscalHorasJornada and AuxCliente are Long while the other whole-number settings are
        ''' Integer, so assigning them to Integer variables needs a narrowing conversion that can
        ''' overflow.
        ''' </summary>
        Property ImpFiscalHorasJornada() As Long
        Property ImpFiscalTextoColilla1() As String
        Property ImpFiscalTextoColilla2() As String
        Property ImpFiscalTextoColilla3() As String
        Property ParidadDia() As Double
        Property Tab_impuestos() As String
        Property ModoCtaCte() As String
        Property AuxCliente() As Long
        Property PrecioPrecedente() As Boolean
        Property FechaDoctoCP() As Boolean
        Property CollVigencia() As Collection
        Property Bancos() As Collection
        Property ViaPagoTC() As Collection
        Property CodigosTC() As Collection
        Property ListasDePrecios() As Collection

        ''' <summary>
        ''' Some DataTables sit beside Collections with similar names (DtGrSeries/Series,
        ''' DtGrLotes/Lotes, DtGrSerieLotes/SerieLotes), but no link between them is declared, so
        ''' any consistency between a table and its collection is up to the implementing class.
        ''' </summary>
        Property DtGrStocks() As DataTable
        Property DtGrAlternativos() As DataTable
        Property DtGrSeries() As DataTable
        Property Series() As Collection
        Property DtGrLotes() As DataTable
        Property Lotes() As Collection
        Property DtGrSerieLotes() As DataTable
        Property SerieLotes() As Collection

        Property DtGrDoctos() As DataTable
        Property Tabcod() As Collection
        Property TabcodContab() As Collection
        ''' <summary>
        ''' The missing empty parentheses on FechaApertura make no difference in VB; it is declared
        ''' the same way as the other properties.
        ''' </summary>
        Property FechaApertura As Date
        Property CondPagoCliBloqueado() As Boolean
        Property TasaInteresCompuesto() As Double
    End Interface

    ''' <summary>
    ''' The members mix String, Integer and Double types, so any arithmetic on a String member needs
    ''' an explicit conversion, which throws on text that is not numeric.
    ''' </summary>
    Public Interface ICondPagoVentas
        Property Codigo() As String
        Property Sistema() As String
        Property TipoDoctoPago() As String
        Property CuentaDeclaracion() As String
        Property CuentaPago() As String
        Property Vigencia() As String
        Property DiasCuota() As String
        Property NroCuotas() As String
        Property Porc() As Double
        Property Diferido() As Integer
        Property DiaCuota() As Integer
        Property Moneda() As String
        Property credito() As String
        Property Bloqueado() As String
        Property Descripcion() As String
        Property FechabasadaEn() As String
        Property Inicio() As String
        Property meses() As Integer
        Property dias() As Integer
        Property tolerancia() As Integer
        Property plazos() As Integer
        Property pagopendiente() As String
        Property Tipo() As String
    End Interface

    ''' <summary>
    ''' ParidadMin and ParidadMax are independent Doubles with no ordering enforced, so an
    ''' implementation can hold a minimum above the maximum unless its own setters check for it.
    ''' </summary>
    Public Interface IParamMonedas
        Property Codigo() As String
        Property Paridad() As Double
        Property Decimales() As Integer
        Property DecimalesPrecio() As Integer
        Property UnidadDonacion() As String
        Property ParidadMin() As Double
        Property ParidadMax() As Double
    End Interface

    Public Interface IParamImpuestos
        Property Nombre() As String
        Property Descripcion() As String
        Property Tasa() As Double
        Property Precedente() As String
    End Interface

    ''' <summary>
    ''' VarsvigF and VarsvigP are typed Object, so they accept Nothing, arrays or any other value,
    ''' and consumers must check the runtime type before using them.
    ''' </summary>
    Public Interface IVigenciaImpuestos
        Property Formula() As String
        Property VarsvigF() As Object
        Property VarsvigP() As Object
        Property Fecha() As Boolean
    End Interface

    Public Interface IPeriodos
        Property Periodo() As String
        Property Clave() As String
    End Interface

    ''' <summary>
    ''' Valores lets each entry carry its own nested Collection, so a code table can hold its value
    ''' list without a separate lookup.
    ''' </summary>
    Public Interface ITabCod
        Property titulo() As String
        Property Codigo() As String
        Property Tabla() As String
        Property check() As Boolean
        Property Valores() As Collection
        Property Tipo() As String
        Property TipoDato() As String
        Property Secuencia() As Integer
    End Interface

    Public Interface IGeneral
        Property Codigo() As String
        ''' <summary>
        ''' Descripcion is Object rather than String, so it may hold Nothing or a non-string value
        ''' and must be converted before string operations.
        ''' </summary>
        Property Descripcion() As Object
    End Interface

    Public Interface IStock
        Property Producto() As String
        Property fecha() As Date
        Property Stock() As Double
        Property StockFuturo() As Double
        Property StockP() As Double
        Property StockPFuturo() As Double
        Property StockMinimo() As Double
        ''' <summary>
        ''' Bodega is a Double here but a String in ISerieLote, so moving a warehouse value between
        ''' the two interfaces requires a conversion.
        ''' </summary>
        Property Bodega() As Double
        Property Linea() As Long
        Property Cantidad() As Double
        Property Unidad() As String
        Property Key() As String
        Property Lote() As String
    End Interface

    Public Interface ISeries
        Property Serie() As String
        Property Cantidad() As Double
    End Interface

    Public Interface ILotes
        Property Lote() As String
        Property Cantidad() As Double
        Property CantidadS() As Double
    End Interface

    Public Interface ISerieLote
        Property Serie() As String
        Property Lote() As String
        Property Cantidad() As Double
        Property CantidadS() As Double
        Property Bodega() As String
        Property Ubicacion() As String
        ''' <summary>
        ''' Date is a value type, so an unset FechaVcto reads as the type's default value rather
        ''' than Nothing.
        ''' </summary>
        Property FechaVcto() As Date
    End Interface

    Public Interface IListasdePrecio
        Property LisPrecio() As String
        ''' <summary>
        ''' StrConexion and ConexionGL are declared separately with no declared relation, so an
        ''' implementation can hold a connection string that differs from the live connection.
        ''' </summary>
        Property StrConexion() As String
        Property ConexionGL() As SqlConnection
        Property Usuario() As String
        Property Fec_Inicio() As Date
        Property Fec_Final() As Date
        Property PrecioNeto() As Boolean
        Property IdLisPrecio() As Long
        Property IdxImpto() As Integer
        Property Hora_Inicio() As String
        Property Hora_Final() As String
        Property ReqHora() As Boolean
        Property DescNoSupervisado() As Boolean
    End Interface
End Class
