Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Partial Public Class brimeMex
    ''' <summary>
    ''' Settings of a document type, mostly Boolean switches. The Collection members are one-based,
    ''' hold untyped items and use case-insensitive keys.
    ''' </summary>
    Public Interface ITipoDocumento
        Property Empresa As String
        Property StrConexion As String
        Property ConexionGL As SqlConnection
        ''' <summary>
        ''' Empty parentheses on a property declare no parameters and no array; each of these
        ''' returns a single Collection.
        ''' </summary>
        Property DBTipoDoctos() As Collection
        Property DBTipoDoctoActual() As Collection
        Property DBTipoDoctoPosterior() As Collection
        Property DBTipoDoctosPrev() As Collection
        Property DBTipoDoctosPost() As Collection
        Property DBTipoDoctosPrevios() As Collection
        Property TipoDocto As String
        Property UbicacionesBodega() As Collection
        ''' <summary>
        ''' Calculate_List is Object, so calls on it bind late and fail only at run time if the
        ''' member is missing.
        ''' </summary>
        Property Calculate_List As Object
        Property Formulas() As Collection
        Property ImptosCalculate As Boolean
        Property Clase As String
        Property sistema As String
        ''' <summary>
        ''' These Long factors share their names with Long members on Idocumento and IDocumentoD.
        ''' Under Option Strict Off a change of type on one side would convert silently rather than
        ''' fail to compile.
        ''' </summary>
        Property FactorMonto As Long
        Property FactorInventario As Long
        Property FactorMontoProyectado As Long
        Property FactorInvProyectado As Long
        Property Referencia As String
        Property CalculoCosto As String
        Property OrigenCosto As String
        Property Valorizado As Boolean
        Property ImptoIncluido As Boolean
        Property Emision As Boolean
        Property ValidaCredito As Boolean
        Property Aprobacion As Boolean
        Property Tipopago As String
        Property Cliente As Boolean
        Property Bodega As Boolean
        Property CodLocal As Boolean
        Property Vendedor As Boolean
        Property FechaVcto As Boolean
        Property ListaPrecio As Boolean
        Property ProdSerie As Boolean
        Property ProdLote As Boolean
        Property ProdFechaVcto As Boolean
        Property ProdCentroCosto As Boolean
        Property ProdFechaEntrega As Boolean
        Property ProdBodega As Boolean
        Property ProdUbicacion As Boolean
        Property AsignaNumero As Boolean
        Property SerieDocto As String
        ''' <summary>
        ''' LargoSerie and LargoNumero are Long. String padding methods take an Integer width, so a
        ''' value above 2,147,483,647 throws OverflowException on conversion.
        ''' </summary>
        Property LargoSerie As Long

        '//variable largonumero
        Property LargoNumero As Long

        '/*todos esto a datos despacho.....
        Property DoctoPropio As Boolean

        '//TipoCtaCte

        ''' <summary>
        '''     tipo cta cte, si esta en clientes o proveedores
        ''' </summary>
        Property TipoCtaCte As String

        '//Previos
        Property Previos() As Collection
        ''' <summary>
        ''' Independent flags; the list format of PreviosOPList is not defined in this contract.
        ''' </summary>
        Property PreviosNuevo As Boolean
        Property PreviosDoc As Boolean
        Property PostDoc As Boolean
        Property PreviosOPList As String

        ''' <summary>
        '''     usada en agregar imsumo
        ''' </summary>
        Property Factor As Object

        ''variables extendidas contable
        ''variables de la tabla dtipodo mejor usar el retrieve 
        Property IsFiscal As Boolean
        ''' <summary>
        ''' CorrelativoNuevo is a Double, so whole numbers stay exact only up to 2^53
        ''' (9,007,199,254,740,992).
        ''' </summary>
        Property CorrelativoNuevo As Double

        '//variables extendidas sistemas
        '// tipodocto
        Property TipoDoctoPrec As String

        ''' <summary>
        '''     Barra de analisis de documentos
        ''' </summary>
        Property Analisis As Boolean

        '//superbarra documentos
        ''' <summary>
        '''     Si tiene carga automaticade Formulas
        ''' </summary>
        Property Analisis1 As Boolean

        ''' <summary>
        '''     Validez de las Formulas Ningun ciclo , ningun comodin, tiene monto =finas(Compara con auxvalr de dsw or
        '''     validation)
        ''' </summary>
        Property Analisis2 As Boolean

        ''' <summary>
        ''' Analisis1 to Analisis60 match in count the String fields Analisis1 to Analisis60 on
        ''' Idocumento.
        ''' </summary>
        Property Analisis3 As Boolean

        Property Analisis4 As Boolean

        Property Analisis5 As Boolean

        Property Analisis6 As Boolean

        Property Analisis7 As Boolean

        Property Analisis8 As Boolean

        Property Analisis9 As Boolean

        Property Analisis10 As Boolean

        Property Analisis11 As Boolean

        Property Analisis12 As Boolean

        Property Analisis13 As Boolean

        Property Analisis14 As Boolean

        Property Analisis15 As Boolean

        Property Analisis16 As Boolean

        Property Analisis17 As Boolean

        Property Analisis18 As Boolean

        Property Analisis19 As Boolean

        Property Analisis20 As Boolean

        Property Analisis21 As Boolean

        Property Analisis22 As Boolean

        Property Analisis23 As Boolean

        Property Analisis24 As Boolean

        Property Analisis25 As Boolean

        Property Analisis26 As Boolean

        Property Analisis27 As Boolean

        Property Analisis28 As Boolean

        Property Analisis29 As Boolean

        Property Analisis30 As Boolean

        Property Analisis31 As Boolean

        Property Analisis32 As Boolean

        Property Analisis33 As Boolean

        Property Analisis34 As Boolean

        Property Analisis35 As Boolean

        Property Analisis36 As Boolean

        Property Analisis37 As Boolean

        Property Analisis38 As Boolean

        Property Analisis39 As Boolean

        Property Analisis40 As Boolean

        Property Analisis41 As Boolean

        Property Analisis42 As Boolean

        Property Analisis43 As Boolean

        Property Analisis44 As Boolean

        Property Analisis45 As Boolean

        Property Analisis46 As Boolean

        Property Analisis47 As Boolean

        Property Analisis48 As Boolean

        Property Analisis49 As Boolean

        Property Analisis50 As Boolean

        Property Analisis51 As Boolean

        Property Analisis52 As Boolean

        Property Analisis53 As Boolean

        Property Analisis54 As Boolean

        Property Analisis55 As Boolean

        Property Analisis56 As Boolean

        Property Analisis57 As Boolean

        Property Analisis58 As Boolean

        Property Analisis59 As Boolean

        Property Analisis60 As Boolean

        '//productos
        Property ProdAnalisis1 As Boolean

        ''' <summary>
        ''' Thirty product-level flags, the same count as the per-line Analisis fields on
        ''' IDocumentoD.
        ''' </summary>
        Property ProdAnalisis2 As Boolean
        Property ProdAnalisis3 As Boolean
        Property ProdAnalisis4 As Boolean
        Property ProdAnalisis5 As Boolean
        Property ProdAnalisis6 As Boolean
        Property ProdAnalisis7 As Boolean
        Property ProdAnalisis8 As Boolean
        Property ProdAnalisis9 As Boolean
        Property ProdAnalisis10 As Boolean
        Property ProdAnalisis11 As Boolean
        Property ProdAnalisis12 As Boolean
        Property ProdAnalisis13 As Boolean
        Property ProdAnalisis14 As Boolean
        Property ProdAnalisis15 As Boolean
        Property ProdAnalisis16 As Boolean
        Property ProdAnalisis17 As Boolean
        Property ProdAnalisis18 As Boolean
        Property ProdAnalisis19 As Boolean
        Property ProdAnalisis20 As Boolean
        Property ProdAnalisis21 As Boolean
        Property ProdAnalisis22 As Boolean
        Property ProdAnalisis23 As Boolean
        Property ProdAnalisis24 As Boolean
        Property ProdAnalisis25 As Boolean
        Property ProdAnalisis26 As Boolean
        Property ProdAnalisis27 As Boolean
        Property ProdAnalisis28 As Boolean
        Property ProdAnalisis29 As Boolean
        Property ProdAnalisis30 As Boolean

        '//VARIABLES EXTENDIDAS SistemAS
        ''' <summary>
        '''     zona
        ''' </summary>
        Property Zona As Boolean

        ''' <summary>
        '''     TipoCta
        ''' </summary>
        Property TipoCta As Boolean

        ''' <summary>
        '''     DESARROLLO Peticion 6124 'GAP- 00024-NormalizarValorizacion - Liberacion 16 2014-06-19
        '''     'AGREGAR VARIABLE EXTENDIDA
        ''' </summary>
        Property ValorCero As Boolean

        ''' <summary>
        '''     DESARROLLO PETICION 6368 2014-07-24
        '''     MODIFICAR PRECIO LIBRE DE CADA LINEA
        ''' </summary>
        Property PorcLista As Boolean

        Property ValStockN As Boolean

        Property CentIngDocto As Boolean

        Property RescataFormulas As Boolean
        Property advstockminimo As Boolean

        ''' <summary>
        ''' A Boolean here, while IDocumentoD.UniMedDynamic is a Double. Moving values between them
        ''' converts implicitly under Option Strict Off.
        ''' </summary>
        Property UniMedDynamic As Boolean
        Property UniMedDynamicFac As Boolean
        Property Canje As Boolean
        ''' <summary>
        ''' Doctoexento and DoctoCanje are Strings, unlike the Boolean Canje.
        ''' </summary>
        Property Doctoexento As String
        Property DoctoCanje As String
        Property Multipagina As Boolean
        Property NLINEAS As Integer
        Property FormatoImpresion As String

        ''característica para los documentos Arqueo de caja. Con esta característica se determina que clase de FolioDinámico se asociará para el nuevo documento 
        Property FolClase As String

        '// variables para seguridad ===================================================================================
        Property SegParametro As String
        ''' <summary>
        ''' Separate Booleans; SegEnabled does not turn the others off anywhere in this contract.
        ''' </summary>
        Property SegAllowRead As Boolean
        Property SegAllowWrite As Boolean
        Property SegAllowExecute As Boolean
        Property SegAllowDelete As Boolean
        Property SegEnabled As Boolean

        '// variables para documentos con KIT ==========================================================================
        ''' <summary>
        '''     datos de despacho
        ''' </summary>
        Property DatosDocto As Boolean

        ''' <summary>
        '''     Pedido de Galnodor Listo
        ''' </summary>
        Property CentroCosto As Boolean

        ''' <summary>
        '''     Si el detalle de productos es simplificado como los comprobantes
        ''' </summary>
        Property DetalleSimple As Boolean

        ''' <summary>
        '''     tipo de asiento de la plantilla que se cargará en el asiento del documento contable
        ''' </summary>
        Property AsientoTipo As String

        ''' <summary>
        '''     Documento tiene detalle de productos
        ''' </summary>
        Property Prod As Boolean

        ''' <summary>
        '''     Indicador para la escritura del documento de cambio en el ticket del POS
        ''' </summary>
        Property TicketCambio As Boolean

        ''' <summary>
        '''     PARA LEER RAPIDO  EN EL RESCATE
        ''' </summary>
        Property LeeRapido As Boolean

        ''' <summary>
        '''     ubicacion
        ''' </summary>
        Property Ubicacion As Boolean

        ''' <summary>
        '''     glosadocto
        ''' </summary>
        Property GlosaDocto As String

        '// variables extendidas Estructura =============================================================================
        ''' <summary>
        '''     vigente
        ''' </summary>
        Property Vigente As Boolean

        ''' <summary>
        '''     Swtich que determina si el documentoCompuesta por KIT
        ''' </summary>
        Property KVirtual As Boolean

        ''' <summary>
        '''     indica tipo de porcentaje
        ''' </summary>
        Property TipoPorcentajeDr1 As String

        ''' <summary>
        '''     indica tipo de porcentaje
        ''' </summary>
        Property TipoPorcentajeDr2 As String

        ''' <summary>
        '''     indica tipo de porcentaje
        ''' </summary>
        Property TipoPorcentajeDr3 As String

        ''' <summary>
        '''     indica tipo de porcentaje
        ''' </summary>
        Property TipoPorcentajeDr4 As String

        ''' <summary>
        '''     indica tipo de porcentaje
        ''' </summary>
        Property TipoPorcentajeDr5 As String

        '// variables extendidas Programación ==========================================================================
        ''' <summary>
        '''     unico porcentaje de los items, si existe pudiera ser es que se aplica
        '''     descuento al tecer nivel de la mesa que se ha al tooll bar
        ''' </summary>
        Property UnicoPorcentaje As Boolean

        ''' <summary>
        '''     prorrateo concepto
        ''' </summary>
        Property ProrrateoConcepto As String

        ''' <summary>
        '''     variable extendida d
        ''' </summary>
        Property ProdAux As Object

        ''' <summary>
        '''     variable extendida d
        ''' </summary>
        Property ProdValor As Object

        ''' <summary>
        '''     validacion de auxiliar para contabilidad
        ''' </summary>
        Property IsAuxContab As Boolean

        ''' <summary>
        '''     documento previo relacionado
        ''' </summary>
        Property DoctoPrevioAsociado As String

        ''' <summary>
        '''     clase documento previo relacionado
        ''' </summary>
        Property DoctoPrevioAsociadoClase As String

        ''' <summary>
        '''     la formula de la tabal donde se hace el calculo de lo del mes que se puede modificar
        ''' </summary>
        Property FormulaIntCompuesto As String

        ''' <summary>
        ''' A String; Idocumento keeps its own Clasificacion String.
        ''' </summary>
        Property ClasificaDocto As String

        '//recalcula
        ''' <summary>
        '''     Activa recalculo de ct
        ''' </summary>
        Property Recalcular As Boolean
    End Interface
End Class
