Option Explicit On

Imports zennoTec
Imports System.Data.SqlClient

Namespace elvavelBLPOSCore
''' <summary>
''' Holds the settings of one document type. A loaded instance also keeps the collections of all the
''' company's document types, follow-up types, formulas and warehouse locations. The loading methods
''' work on the ElvavelTipoDocumento passed to them rather than on the instance they are called on. The
''' exceptions are ParamGeneral and the tax flags at the end of LeerFormulas.
''' </summary>
Public Class ElvavelTipoDocumento
    Implements brimeMex.brimeMex.ITipoDocumento

    'Estructura que guarda los tipos de documentos de una empresa
    Public ParamGeneral As ElvavelParamGenerales
    ''' <summary>
    ''' Company code behind Empresa. No method in this class reads it directly. The loaders hand the
    ''' whole document-type object to the data-access layer instead.
    ''' </summary>
    Dim pEmpresa As String
    ''' <summary>
    ''' Connection string behind StrConexion. It is only stored and returned here, and the loaders
    ''' in this class do not pass it to the data-access object themselves.
    ''' </summary>
    Dim pStrConexion As String
    ''' <summary>
    ''' Connection object behind ConexionGL. Nothing in this class opens, closes or disposes it, so
    ''' its state and lifetime stay with whoever assigns it.
    ''' </summary>
    Dim pConexionGL As SqlConnection
    ''' <summary>
    ''' All document types of the company. LeerTipoDoctos and LeerTipoDoctosSistema replace it on
    ''' the instance they are given. The two LeerTipoDoctosPosterior methods look up entries in it,
    ''' so it must be loaded before those run.
    ''' </summary>
    Dim pDBTipoDoctos As New Collection
    ''' <summary>
    ''' pDBTipoDoctoActual and pDBTipoDoctoPosterior start as empty Collections, and so do the
    ''' Collections declared right after them. Their getters therefore return an empty list, never
    ''' Nothing, until a caller assigns something else.
    ''' </summary>
    Dim pDBTipoDoctoActual As Collection = New Collection()
    Dim pDBTipoDoctoPosterior As Collection = New Collection()
    ''' <summary>
    ''' Separate from pDBTipoDoctosPrevios, which is declared just after. LeerTipoDoctos reads
    ''' DBTipoDoctosPrevios when it sets the previous-document flags and never reads this one.
    ''' </summary>
    Dim pDBTipoDoctosPrev As Collection = New Collection()
    ''' <summary>
    ''' Filled by LeerTipoDoctosPosterior and LeerTipoDoctosPosteriorIngDocto with entries taken
    ''' from DBTipoDoctos and keyed by document type code. Each of those calls first replaces it
    ''' with a new Collection.
    ''' </summary>
    Dim pDBTipoDoctosPost As Collection = New Collection()
    Dim pDBTipoDoctosPrevios As Collection = New Collection()
    ''' <summary>
    ''' Holds ElvavelUbicacionesBodega objects after LeerTipoDoctos runs with ParamXBodega set.
    ''' Until then it is the empty Collection created here.
    ''' </summary>
    Dim pUbicacionesBodega As Collection = New Collection()
    ''' <summary>
    ''' Code of this document type. ObtenerNumero and ObtenerCorrelativo pass it to GetCorrelativo,
    ''' so it must be set before either of them is called.
    ''' </summary>
    Dim pTipoDocto As String
    ''' <summary>
    ''' Declared as Object, so the class places no constraint on what it holds, and member calls
    ''' made through this field are resolved at run time.
    ''' </summary>
    Dim pCalculate_List As Object
    ''' <summary>
    ''' Formulas and Previos have no initializer and stay Nothing until assigned, unlike the
    ''' Collections declared above.
    ''' </summary>
    Dim pFormulas As Collection
    ''' <summary>
    ''' Backs the ImptosCalculate property despite the different name. LeerFormulas sets it to True
    ''' on the instance it is called on when ImptoIncluido is set there, and then reads it to
    ''' compute ImptosLP.
    ''' </summary>
    Dim pImpuestosCalculate As Boolean
    ''' <summary>
    ''' Public field with no property around it. LeerFormulas overwrites it on every call with
    ''' ImptosCalculate combined with the first entry of param.Tab_ImptosLP, so a value set by hand
    ''' lasts only until the next formula load.
    ''' </summary>
    Public ImptosLP As Boolean
    Dim pClase As String
    Dim psistema As String
    ''' <summary>
    ''' pFactorMonto through pFactorInvProyectado are Long and hold whole numbers only. Each is
    ''' exposed one to one by its Factor property, and pFactor further down is a separate Object.
    ''' </summary>
    Dim pFactorMonto As Long
    Dim pFactorInventario As Long
    Dim pFactorMontoProyectado As Long
    Dim pFactorInvProyectado As Long
    Dim pReferencia As String
    Dim pCalculoCosto As String
    Dim pOrigenCosto As String
    ''' <summary>
    ''' Public field like ParamGeneral and ImptosLP, read and written directly. No method in this
    ''' class uses it.
    ''' </summary>
    Public decimal2 As Boolean
    Dim pValorizado As Boolean
    ''' <summary>
    ''' Backs ImptoIncluido. When it is True on the instance that LeerFormulas is called on, that
    ''' call forces ImptosCalculate to True on the same instance.
    ''' </summary>
    Dim pImptoIncluido As Boolean
    Dim pEmision As Boolean
    Dim pValidaCredito As Boolean
    Dim pAprobacion As Boolean
    Dim pTipopago As String
    Dim pCliente As Boolean
    Dim pBodega As Boolean
    Dim pCodLocal As Boolean
    Dim pVendedor As Boolean
    Dim pFechaVcto As Boolean
    Dim pListaPrecio As Boolean
    Dim pProdSerie As Boolean
    Dim pProdLote As Boolean
    Dim pProdBodega As Boolean
    Dim pAsignaNumero As Boolean
    ''' <summary>
    ''' Series prefix of the document number. Format_NumeroDocto uses it when no Serie argument is
    ''' given, and only its length shapes the result there, because that length fixes where the
    ''' series ends and the number begins.
    ''' </summary>
    Dim pSerieDocto As String
    ''' <summary>
    ''' pLargoSerie and pLargoNumero are Long, but ObtenerNumero hands them to the Integer
    ''' parameters of Format_NumeroDocto, so only values within the Integer range can be passed on.
    ''' </summary>
    Dim pLargoSerie As Long
    Dim pLargoNumero As Long
    Dim pDoctoPropio As Boolean
    Dim pTipoCtaCte As String
    Dim pPrevios As Collection
    ''' <summary>
    ''' pPreviosNuevo and pPreviosDoc start False on every new instance. LeerTipoDoctos derives them
    ''' for each loaded entry from that entry's own DBTipoDoctosPrevios list.
    ''' </summary>
    Dim pPreviosNuevo As Boolean
    Dim pPreviosDoc As Boolean
    Dim pPostDoc As Boolean
    Dim pPreviosOPList As String
    ''' <summary>
    ''' Declared as Object, unlike the Long factors above, so it can hold any value or Nothing.
    ''' </summary>
    Dim pFactor As Object
    Dim pIsFiscal As Boolean
    ''' <summary>
    ''' A Double, like the value ObtenerCorrelativo returns. Neither ObtenerNumero nor
    ''' ObtenerCorrelativo writes it.
    ''' </summary>
    Dim pCorrelativoNuevo As Double
    Dim pTipoDoctoPrec As String
    'consigna de ventas
    Dim pAnalisis As Boolean
    ''' <summary>
    ''' pAnalisis and pAnalisis1 through pAnalisis60 are independent Boolean flags, each exposed by
    ''' the property of the same name without the leading p. No method in this class reads or sets
    ''' them, so their values come from whoever fills the object.
    ''' </summary>
    Dim pAnalisis1 As Boolean
    Dim pAnalisis2 As Boolean
    Dim pAnalisis3 As Boolean
    Dim pAnalisis4 As Boolean
    Dim pAnalisis5 As Boolean
    Dim pAnalisis6 As Boolean
    Dim pAnalisis7 As Boolean
    Dim pAnalisis8 As Boolean
    Dim pAnalisis9 As Boolean
    Dim pAnalisis10 As Boolean
    Dim pAnalisis11 As Boolean
    Dim pAnalisis12 As Boolean
    Dim pAnalisis13 As Boolean
    Dim pAnalisis14 As Boolean
    Dim pAnalisis15 As Boolean
    Dim pAnalisis16 As Boolean
    Dim pAnalisis17 As Boolean
    Dim pAnalisis18 As Boolean
    Dim pAnalisis19 As Boolean
    Dim pAnalisis20 As Boolean
    Dim pAnalisis21 As Boolean
    Dim pAnalisis22 As Boolean
    Dim pAnalisis23 As Boolean  'mas codigos analisis
    Dim pAnalisis24 As Boolean
    Dim pAnalisis25 As Boolean
    Dim pAnalisis26 As Boolean
    Dim pAnalisis27 As Boolean
    Dim pAnalisis28 As Boolean
    Dim pAnalisis29 As Boolean
    Dim pAnalisis30 As Boolean
    Dim pAnalisis31 As Boolean
    Dim pAnalisis32 As Boolean
    Dim pAnalisis33 As Boolean
    Dim pAnalisis34 As Boolean
    Dim pAnalisis35 As Boolean
    Dim pAnalisis36 As Boolean
    Dim pAnalisis37 As Boolean
    Dim pAnalisis38 As Boolean
    Dim pAnalisis39 As Boolean
    Dim pAnalisis40 As Boolean
    Dim pAnalisis41 As Boolean
    Dim pAnalisis42 As Boolean
    Dim pAnalisis43 As Boolean
    Dim pAnalisis44 As Boolean
    Dim pAnalisis45 As Boolean
    Dim pAnalisis46 As Boolean
    Dim pAnalisis47 As Boolean
    Dim pAnalisis48 As Boolean
    Dim pAnalisis49 As Boolean
    Dim pAnalisis50 As Boolean
    Dim pAnalisis51 As Boolean
    Dim pAnalisis52 As Boolean
    Dim pAnalisis53 As Boolean
    Dim pAnalisis54 As Boolean
    Dim pAnalisis55 As Boolean
    Dim pAnalisis56 As Boolean
    Dim pAnalisis57 As Boolean
    Dim pAnalisis58 As Boolean
    Dim pAnalisis59 As Boolean
    Dim pAnalisis60 As Boolean

    ''' <summary>
    ''' pProdAnalisis1 through pProdAnalisis30 follow the same pattern: one Boolean per property,
    ''' False by default, and left alone by the methods of this class.
    ''' </summary>
    Dim pProdAnalisis1 As Boolean
    Dim pProdAnalisis2 As Boolean
    Dim pProdAnalisis3 As Boolean
    Dim pProdAnalisis4 As Boolean
    Dim pProdAnalisis5 As Boolean
    Dim pProdAnalisis6 As Boolean
    Dim pProdAnalisis7 As Boolean
    Dim pProdAnalisis8 As Boolean
    Dim pProdAnalisis9 As Boolean
    Dim pProdAnalisis10 As Boolean
    Dim pProdAnalisis11 As Boolean
    Dim pProdAnalisis12 As Boolean
    Dim pProdAnalisis13 As Boolean
    Dim pProdAnalisis14 As Boolean
    Dim pProdAnalisis15 As Boolean
    Dim pProdAnalisis16 As Boolean
    Dim pProdAnalisis17 As Boolean
    Dim pProdAnalisis18 As Boolean
    Dim pProdAnalisis19 As Boolean
    Dim pProdAnalisis20 As Boolean
    Dim pProdAnalisis21 As Boolean
    Dim pProdAnalisis22 As Boolean
    Dim pProdAnalisis23 As Boolean
    Dim pProdAnalisis24 As Boolean
    Dim pProdAnalisis25 As Boolean
    Dim pProdAnalisis26 As Boolean
    Dim pProdAnalisis27 As Boolean
    Dim pProdAnalisis28 As Boolean
    Dim pProdAnalisis29 As Boolean
    Dim pProdAnalisis30 As Boolean

    Dim pZona As Boolean
    Dim pTipoCta As Boolean
    Dim pValorCero As Boolean
    Dim pPorcLista As Boolean
    Dim pValStockN As Boolean
    Dim pCentIngDocto As Boolean
    ''' <summary>
    ''' Backs RescataFormulas. LeerFormulas passes the value of the document type being loaded to
    ''' CargarColeccionParamFormulas, together with Modifprecio and ImptosCalculate.
    ''' </summary>
    Dim pRescataFormulas As Boolean
    Dim padvstockMinimo As Boolean
    Dim pUniMedDynamic As Boolean
    Dim pUniMedDynamicFac As Boolean
    Dim pcanje As Boolean
    Dim pDoctoCanje As String
    Dim pDoctoexento As String
    Dim pMultipagina As Boolean
    ''' <summary>
    ''' An Integer, unlike the Long widths above. It is only stored and returned through NLINEAS.
    ''' </summary>
    Dim pNLINEAS As Integer
    Dim pFormatoImpresion As String
    Dim pFolClase As String
    'Para manejo de seguridad
    Dim pSegParametro As String
    Dim pSegAllowRead As Boolean
    Dim pSegAllowWrite As Boolean
    Dim pSegAllowExecute As Boolean
    Dim pSegAllowDelete As Boolean
    Dim pSegEnabled As Boolean
    Dim pDatosDocto As Boolean
    Dim pCentroCosto As Boolean
    Dim pDetalleSimple As Boolean
    Dim pAsientoTipo As String
    Dim pProd As Boolean
    Dim pTicketCambio As Boolean
    Dim pLeeRapido As Boolean
    Dim pProdFechaVcto As Boolean
    Dim pUbicacion As Boolean
    Dim pGlosaDocto As String
    Dim pVigente As Boolean
    Dim pKVirtual As Boolean
    Dim pProdCentroCosto As Boolean
    Dim pProdFechaEntrega As Boolean
    Dim pProdUbicacion As Boolean
    ''' <summary>
    ''' KVirtual and the properties that follow each implement the ITipoDocumento member of the same
    ''' name. They pass the value straight to or from the backing field, with no checks or side
    ''' effects.
    ''' </summary>
    Public Property KVirtual As Boolean Implements brimeMex.brimeMex.ITipoDocumento.KVirtual
        Get
            Return pKVirtual
        End Get
        Set(ByVal value As Boolean)
            pKVirtual = value
        End Set
    End Property
    Dim pTipoPorcentajeDr1 As String
    Dim pTipoPorcentajeDr2 As String
    Dim pTipoPorcentajeDr3 As String
    Dim pTipoPorcentajeDr4 As String
    Dim pTipoPorcentajeDr5 As String
    ''' <summary>
    ''' The five TipoPorcentajeDr codes are Strings and start as Nothing, while pUnicoPorcentaje
    ''' starts False. Their properties pass all of them through unchanged.
    ''' </summary>
    Dim pUnicoPorcentaje As Boolean
    Dim pProrrateoConcepto As String
    Public Property ProrrateoConcepto As String Implements brimeMex.brimeMex.ITipoDocumento.ProrrateoConcepto
        Get
            Return (pProrrateoConcepto)
        End Get
        Set(ByVal Value As String)
            pProrrateoConcepto = Value
        End Set
    End Property
    Public Property ProdFechaEntrega As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdFechaEntrega
        Get
            Return pProdFechaEntrega
        End Get
        Set(ByVal value As Boolean)
            pProdFechaEntrega = value
        End Set
    End Property
    Public Property ProdCentroCosto As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdCentroCosto
        Get
            Return pProdCentroCosto
        End Get
        Set(ByVal value As Boolean)
            pProdCentroCosto = value
        End Set
    End Property

    'contabilidad por productos
    Dim pProdAux As Object
    ''' <summary>
    ''' pProdAux and pProdValor are Objects that start as Nothing. The class never inspects them.
    ''' </summary>
    Dim pProdValor As Object
    Dim pIsAuxContab As Boolean
    ''' <summary>
    ''' TipoDoctoPrevio and ClaseDoctoPrevio are plain public fields with no property around them.
    ''' They are separate from DoctoPrevioAsociado and DoctoPrevioAsociadoClase further down.
    ''' </summary>
    Public TipoDoctoPrevio As String
    Public ClaseDoctoPrevio As String
    Public Property Empresa() As String Implements brimeMex.brimeMex.ITipoDocumento.Empresa
        Get
            Return pEmpresa
        End Get
        Set(ByVal value As String)
            pEmpresa = value
        End Set
    End Property
    Public Property StrConexion() As String Implements brimeMex.brimeMex.ITipoDocumento.StrConexion
        Get
            Return pStrConexion
        End Get
        Set(ByVal value As String)
            pStrConexion = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored SqlConnection object itself, so a caller that closes or disposes it
    ''' affects every other holder of the same object.
    ''' </summary>
    Public Property ConexionGL() As SqlConnection Implements brimeMex.brimeMex.ITipoDocumento.ConexionGL
        Get
            Return pConexionGL
        End Get
        Set(ByVal value As SqlConnection)
            pConexionGL = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the stored Collection object, not a copy, so items added or removed
    ''' through it change this instance's list. The setter swaps in another object, and references
    ''' taken earlier from the getter keep pointing at the old list.
    ''' </summary>
    Public Property DBTipoDoctos() As Collection Implements brimeMex.brimeMex.ITipoDocumento.DBTipoDoctos
        Get
            Return pDBTipoDoctos
        End Get
        Set(ByVal value As Collection)
            pDBTipoDoctos = value
        End Set
    End Property
    Public Property DBTipoDoctoActual() As Collection Implements brimeMex.brimeMex.ITipoDocumento.DBTipoDoctoActual
        Get
            Return pDBTipoDoctoActual
        End Get
        Set(ByVal value As Collection)
            pDBTipoDoctoActual = value
        End Set
    End Property
    Public Property DBTipoDoctoPosterior() As Collection Implements brimeMex.brimeMex.ITipoDocumento.DBTipoDoctoPosterior
        Get
            Return pDBTipoDoctoPosterior
        End Get
        Set(ByVal value As Collection)
            pDBTipoDoctoPosterior = value
        End Set
    End Property
    Public Property DBTipoDoctosPrev() As Collection Implements brimeMex.brimeMex.ITipoDocumento.DBTipoDoctosPrev
        Get
            Return pDBTipoDoctosPrev
        End Get
        Set(ByVal value As Collection)
            pDBTipoDoctosPrev = value
        End Set
    End Property
    Public Property DBTipoDoctosPost() As Collection Implements brimeMex.brimeMex.ITipoDocumento.DBTipoDoctosPost
        Get
            Return pDBTipoDoctosPost
        End Get
        Set(ByVal value As Collection)
            pDBTipoDoctosPost = value
        End Set
    End Property
    ''' <summary>
    ''' A plain string. Nothing here checks that the code exists among the entries of DBTipoDoctos.
    ''' </summary>
    Public Property TipoDocto() As String Implements brimeMex.brimeMex.ITipoDocumento.TipoDocto
        Get
            Return pTipoDocto
        End Get
        Set(ByVal value As String)
            pTipoDocto = value
        End Set
    End Property
    Public Property Calculate_List() As Object Implements brimeMex.brimeMex.ITipoDocumento.Calculate_List
        Get
            Return pCalculate_List
        End Get
        Set(ByVal value As Object)
            pCalculate_List = value
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing until LeerFormulas or a caller assigns a Collection. Code that reads
    ''' Formulas.Count on a fresh instance therefore throws a NullReferenceException.
    ''' </summary>
    Public Property Formulas() As Collection Implements brimeMex.brimeMex.ITipoDocumento.Formulas
        Get
            Return pFormulas
        End Get
        Set(ByVal value As Collection)
            pFormulas = value
        End Set
    End Property
    ''' <summary>
    ''' A caller may turn this off through the setter, but LeerFormulas turns it back on for the
    ''' instance it runs on whenever ImptoIncluido is True there.
    ''' </summary>
    Public Property ImptosCalculate() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ImptosCalculate
        Get
            Return pImpuestosCalculate
        End Get
        Set(ByVal value As Boolean)
            pImpuestosCalculate = value
        End Set
    End Property
    Public Property Aprobacion() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Aprobacion
        Get
            Return pAprobacion
        End Get
        Set(ByVal value As Boolean)
            pAprobacion = value
        End Set
    End Property
    Public Property AsignaNumero() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.AsignaNumero
        Get
            Return pAsignaNumero
        End Get
        Set(ByVal value As Boolean)
            pAsignaNumero = value
        End Set
    End Property
    Public Property Bodega() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Bodega
        Get
            Return pBodega
        End Get
        Set(ByVal value As Boolean)
            pBodega = value
        End Set
    End Property
    Public Property CalculoCosto() As String Implements brimeMex.brimeMex.ITipoDocumento.CalculoCosto
        Get
            Return pCalculoCosto
        End Get
        Set(ByVal value As String)
            pCalculoCosto = value
        End Set
    End Property
    Public Property Clase() As String Implements brimeMex.brimeMex.ITipoDocumento.Clase
        Get
            Return pClase
        End Get
        Set(ByVal value As String)
            pClase = value
        End Set
    End Property
    Public Property Cliente() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Cliente
        Get
            Return pCliente
        End Get
        Set(ByVal value As Boolean)
            pCliente = value
        End Set
    End Property
    Public Property CodLocal() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.CodLocal
        Get
            Return pCodLocal
        End Get
        Set(ByVal value As Boolean)
            pCodLocal = value
        End Set
    End Property
    Public Property DoctoPropio() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.DoctoPropio
        Get
            Return pDoctoPropio
        End Get
        Set(ByVal value As Boolean)
            pDoctoPropio = value
        End Set
    End Property
    Public Property Emision() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Emision
        Get
            Return pEmision
        End Get
        Set(ByVal value As Boolean)
            pEmision = value
        End Set
    End Property
    Public Property Factor() As Object Implements brimeMex.brimeMex.ITipoDocumento.Factor
        Get
            Return pFactor
        End Get
        Set(ByVal value As Object)
            pFactor = value
        End Set
    End Property
    Public Property FactorInventario() As Long Implements brimeMex.brimeMex.ITipoDocumento.FactorInventario
        Get
            Return pFactorInventario
        End Get
        Set(ByVal value As Long)
            pFactorInventario = value
        End Set
    End Property
    Public Property FactorInvProyectado() As Long Implements brimeMex.brimeMex.ITipoDocumento.FactorInvProyectado
        Get
            Return pFactorInvProyectado
        End Get
        Set(ByVal value As Long)
            pFactorInvProyectado = value
        End Set
    End Property
    Public Property FactorMonto() As Long Implements brimeMex.brimeMex.ITipoDocumento.FactorMonto
        Get
            Return pFactorMonto
        End Get
        Set(ByVal value As Long)
            pFactorMonto = value
        End Set
    End Property
    Public Property FactorMontoProyectado() As Long Implements brimeMex.brimeMex.ITipoDocumento.FactorMontoProyectado
        Get
            Return pFactorMontoProyectado
        End Get
        Set(ByVal value As Long)
            pFactorMontoProyectado = value
        End Set
    End Property
    Public Property FechaVcto() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.FechaVcto
        Get
            Return pFechaVcto
        End Get
        Set(ByVal value As Boolean)
            pFechaVcto = value
        End Set
    End Property
    ''' <summary>
    ''' LeerFormulas reads this on the instance it is called on, not on Curtipodocto, to decide
    ''' whether ImptosCalculate is forced on.
    ''' </summary>
    Public Property ImptoIncluido() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ImptoIncluido
        Get
            Return pImptoIncluido
        End Get
        Set(ByVal value As Boolean)
            pImptoIncluido = value
        End Set
    End Property
    Public Property IsFiscal() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.IsFiscal
        Get
            Return pIsFiscal
        End Get
        Set(ByVal value As Boolean)
            pIsFiscal = value
        End Set
    End Property
    ''' <summary>
    ''' ObtenerNumero passes this and LargoSerie to Format_NumeroDocto as the number width and
    ''' series width. A 0 in either one switches Format_NumeroDocto to its single-part rules.
    ''' </summary>
    Public Property LargoNumero() As Long Implements brimeMex.brimeMex.ITipoDocumento.LargoNumero
        Get
            Return pLargoNumero
        End Get
        Set(ByVal value As Long)
            pLargoNumero = value
        End Set
    End Property
    ''' <summary>
    ''' ObtenerNumero writes this many X characters in front of the correlativo before formatting. A
    ''' value of 0 leaves only the number.
    ''' </summary>
    Public Property LargoSerie() As Long Implements brimeMex.brimeMex.ITipoDocumento.LargoSerie
        Get
            Return pLargoSerie
        End Get
        Set(ByVal value As Long)
            pLargoSerie = value
        End Set
    End Property
    Public Property ListaPrecio() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ListaPrecio
        Get
            Return pListaPrecio
        End Get
        Set(ByVal value As Boolean)
            pListaPrecio = value
        End Set
    End Property
    Public Property OrigenCosto() As String Implements brimeMex.brimeMex.ITipoDocumento.OrigenCosto
        Get
            Return pOrigenCosto
        End Get
        Set(ByVal value As String)
            pOrigenCosto = value
        End Set
    End Property
    Public Property PostDoc() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.PostDoc
        Get
            Return pPostDoc
        End Get
        Set(ByVal value As Boolean)
            pPostDoc = value
        End Set
    End Property
    Public Property Previos() As Collection Implements brimeMex.brimeMex.ITipoDocumento.Previos
        Get
            Return pPrevios
        End Get
        Set(ByVal value As Collection)
            pPrevios = value
        End Set
    End Property
    Public Property PreviosDoc() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.PreviosDoc
        Get
            Return pPreviosDoc
        End Get
        Set(ByVal value As Boolean)
            pPreviosDoc = value
        End Set
    End Property
    Public Property PreviosNuevo() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.PreviosNuevo
        Get
            Return pPreviosNuevo
        End Get
        Set(ByVal value As Boolean)
            pPreviosNuevo = value
        End Set
    End Property
    Public Property PreviosOPList() As String Implements brimeMex.brimeMex.ITipoDocumento.PreviosOPList
        Get
            Return pPreviosOPList
        End Get
        Set(ByVal value As String)
            pPreviosOPList = value
        End Set
    End Property
    Public Property ProdBodega() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdBodega
        Get
            Return pProdBodega
        End Get
        Set(ByVal value As Boolean)
            pProdBodega = value
        End Set
    End Property
    Public Property ProdLote() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdLote
        Get
            Return pProdLote
        End Get
        Set(ByVal value As Boolean)
            pProdLote = value
        End Set
    End Property
    Public Property ProdSerie() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdSerie
        Get
            Return pProdSerie
        End Get
        Set(ByVal value As Boolean)
            pProdSerie = value
        End Set
    End Property
    Public Property Referencia() As String Implements brimeMex.brimeMex.ITipoDocumento.Referencia
        Get
            Return pReferencia
        End Get
        Set(ByVal value As String)
            pReferencia = value
        End Set
    End Property
    ''' <summary>
    ''' When Format_NumeroDocto gets no Serie argument, it uses only the length of this value to
    ''' split the input. The characters of the value do not change the result it returns.
    ''' </summary>
    Public Property SerieDocto() As String Implements brimeMex.brimeMex.ITipoDocumento.SerieDocto
        Get
            Return pSerieDocto
        End Get
        Set(ByVal value As String)
            pSerieDocto = value
        End Set
    End Property
    ''' <summary>
    ''' LeerTipoDoctosSistema has a parameter with this same name, which hides this property inside
    ''' that method.
    ''' </summary>
    Public Property sistema() As String Implements brimeMex.brimeMex.ITipoDocumento.sistema
        Get
            Return psistema
        End Get
        Set(ByVal value As String)
            psistema = value
        End Set
    End Property
    Public Property TipoCtaCte() As String Implements brimeMex.brimeMex.ITipoDocumento.TipoCtaCte
        Get
            Return pTipoCtaCte
        End Get
        Set(ByVal value As String)
            pTipoCtaCte = value
        End Set
    End Property
    ''' <summary>
    ''' After LeerTipoDoctos, every loaded type holds a value found in "NST". An empty or other
    ''' value is replaced with "N".
    ''' </summary>
    Public Property Tipopago() As String Implements brimeMex.brimeMex.ITipoDocumento.Tipopago
        Get
            Return pTipopago
        End Get
        Set(ByVal value As String)
            pTipopago = value
        End Set
    End Property
    Public Property ValidaCredito() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ValidaCredito
        Get
            Return pValidaCredito
        End Get
        Set(ByVal value As Boolean)
            pValidaCredito = value
        End Set
    End Property
    Public Property Valorizado() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Valorizado
        Get
            Return pValorizado
        End Get
        Set(ByVal value As Boolean)
            pValorizado = value
        End Set
    End Property
    Public Property Vendedor() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Vendedor
        Get
            Return pVendedor
        End Get
        Set(ByVal value As Boolean)
            pVendedor = value
        End Set
    End Property
    ''' <summary>
    ''' Not set by ObtenerCorrelativo, which returns the correlativo instead of storing it.
    ''' </summary>
    Public Property CorrelativoNuevo() As Double Implements brimeMex.brimeMex.ITipoDocumento.CorrelativoNuevo
        Get
            Return pCorrelativoNuevo
        End Get
        Set(ByVal value As Double)
            pCorrelativoNuevo = value
        End Set
    End Property

    ''' <summary>
    ''' LeerTipoDoctos reads this list. A first entry of "*" sets PreviosNuevo, and any other first
    ''' entry, or more than one entry, sets PreviosDoc.
    ''' </summary>
    Public Property DBTipoDoctosPrevios() As Collection Implements brimeMex.brimeMex.ITipoDocumento.DBTipoDoctosPrevios
        Get
            Return pDBTipoDoctosPrevios
        End Get
        Set(ByVal value As Collection)
            pDBTipoDoctosPrevios = value
        End Set
    End Property
    Public Property TipoDoctoPrec() As String Implements brimeMex.brimeMex.ITipoDocumento.TipoDoctoPrec
        Get
            Return pTipoDoctoPrec
        End Get
        Set(ByVal value As String)
            pTipoDoctoPrec = value
        End Set
    End Property

    Public Property Analisis() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis
        Get
            Return pAnalisis
        End Get
        Set(ByVal value As Boolean)
            pAnalisis = value
        End Set
    End Property

    Public Property Analisis1() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis1
        Get
            Return pAnalisis1
        End Get
        Set(ByVal value As Boolean)
            pAnalisis1 = value
        End Set
    End Property

    Public Property Analisis10() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis10
        Get
            Return pAnalisis10
        End Get
        Set(ByVal value As Boolean)
            pAnalisis10 = value
        End Set
    End Property

    Public Property Analisis11() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis11
        Get
            Return pAnalisis11
        End Get
        Set(ByVal value As Boolean)
            pAnalisis11 = value
        End Set
    End Property

    Public Property Analisis12() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis12
        Get
            Return pAnalisis12
        End Get
        Set(ByVal value As Boolean)
            pAnalisis12 = value
        End Set
    End Property

    Public Property Analisis13() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis13
        Get
            Return pAnalisis13
        End Get
        Set(ByVal value As Boolean)
            pAnalisis13 = value
        End Set
    End Property

    Public Property Analisis14() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis14
        Get
            Return pAnalisis14
        End Get
        Set(ByVal value As Boolean)
            pAnalisis14 = value
        End Set
    End Property

    Public Property Analisis15() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis15
        Get
            Return pAnalisis15
        End Get
        Set(ByVal value As Boolean)
            pAnalisis15 = value
        End Set
    End Property

    Public Property Analisis16() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis16
        Get
            Return pAnalisis16
        End Get
        Set(ByVal value As Boolean)
            pAnalisis16 = value
        End Set
    End Property

    Public Property Analisis17() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis17
        Get
            Return pAnalisis17
        End Get
        Set(ByVal value As Boolean)
            pAnalisis17 = value
        End Set
    End Property

    Public Property Analisis18() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis18
        Get
            Return pAnalisis18
        End Get
        Set(ByVal value As Boolean)
            pAnalisis18 = value
        End Set
    End Property

    Public Property Analisis19() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis19
        Get
            Return pAnalisis19
        End Get
        Set(ByVal value As Boolean)
            pAnalisis19 = value
        End Set
    End Property

    Public Property Analisis2() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis2
        Get
            Return pAnalisis2
        End Get
        Set(ByVal value As Boolean)
            pAnalisis2 = value
        End Set
    End Property

    Public Property Analisis20() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis20
        Get
            Return pAnalisis20
        End Get
        Set(ByVal value As Boolean)
            pAnalisis20 = value
        End Set
    End Property

    Public Property Analisis3() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis3
        Get
            Return pAnalisis3
        End Get
        Set(ByVal value As Boolean)
            pAnalisis3 = value
        End Set
    End Property

    Public Property Analisis4() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis4
        Get
            Return pAnalisis4
        End Get
        Set(ByVal value As Boolean)
            pAnalisis4 = value
        End Set
    End Property

    Public Property Analisis5() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis5
        Get
            Return pAnalisis5
        End Get
        Set(ByVal value As Boolean)
            pAnalisis5 = value
        End Set
    End Property

    Public Property Analisis6() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis6
        Get
            Return pAnalisis6
        End Get
        Set(ByVal value As Boolean)
            pAnalisis6 = value
        End Set
    End Property

    Public Property Analisis7() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis7
        Get
            Return pAnalisis7
        End Get
        Set(ByVal value As Boolean)
            pAnalisis7 = value
        End Set
    End Property

    Public Property Analisis8() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis8
        Get
            Return pAnalisis8
        End Get
        Set(ByVal value As Boolean)
            pAnalisis8 = value
        End Set
    End Property

    Public Property Analisis9() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis9
        Get
            Return pAnalisis9
        End Get
        Set(ByVal value As Boolean)
            pAnalisis9 = value
        End Set
    End Property

    Public Property TipoCta() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.TipoCta
        Get
            Return pTipoCta
        End Get
        Set(ByVal value As Boolean)
            pTipoCta = value
        End Set
    End Property

    Public Property Zona() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Zona
        Get
            Return pZona
        End Get
        Set(ByVal value As Boolean)
            pZona = value
        End Set
    End Property

    Public Property CentIngDocto() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.CentIngDocto
        Get
            Return pCentIngDocto
        End Get
        Set(ByVal value As Boolean)
            pCentIngDocto = value
        End Set
    End Property

    Public Property PorcLista() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.PorcLista
        Get
            Return pPorcLista
        End Get
        Set(ByVal value As Boolean)
            pPorcLista = value
        End Set
    End Property

    Public Property RescataFormulas() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.RescataFormulas
        Get
            Return pRescataFormulas
        End Get
        Set(ByVal value As Boolean)
            pRescataFormulas = value
        End Set
    End Property

    Public Property ValorCero() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ValorCero
        Get
            Return pValorCero
        End Get
        Set(ByVal value As Boolean)
            pValorCero = value
        End Set
    End Property

    Public Property ValStockN() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ValStockN
        Get
            Return pValStockN
        End Get
        Set(ByVal value As Boolean)
            pValStockN = value
        End Set
    End Property

    Public Property advstockminimo() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.advstockminimo
        Get
            Return padvstockMinimo
        End Get
        Set(ByVal value As Boolean)
            padvstockMinimo = value
        End Set
    End Property
    Public Property UniMedDynamic() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.UniMedDynamic
        Get
            Return pUniMedDynamic
        End Get
        Set(ByVal value As Boolean)
            pUniMedDynamic = value
        End Set
    End Property
    Public Property UniMedDynamicFac() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.UniMedDynamicFac
        Get
            Return pUniMedDynamicFac
        End Get
        Set(ByVal value As Boolean)
            pUniMedDynamicFac = value
        End Set
    End Property
    Public Property Canje() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Canje
        Get
            Return pcanje
        End Get
        Set(ByVal value As Boolean)
            pcanje = value
        End Set
    End Property

    Public Property DoctoCanje() As String Implements brimeMex.brimeMex.ITipoDocumento.DoctoCanje
        Get
            Return pDoctoCanje
        End Get
        Set(ByVal value As String)
            pDoctoCanje = value
        End Set
    End Property

    Public Property Doctoexento() As String Implements brimeMex.brimeMex.ITipoDocumento.Doctoexento
        Get
            Return pDoctoexento
        End Get
        Set(ByVal value As String)
            pDoctoexento = value
        End Set
    End Property

    Public Property FolClase() As String Implements brimeMex.brimeMex.ITipoDocumento.FolClase
        Get
            Return pFolClase
        End Get
        Set(ByVal value As String)
            pFolClase = value
        End Set
    End Property

    Public Property FormatoImpresion() As String Implements brimeMex.brimeMex.ITipoDocumento.FormatoImpresion
        Get
            Return pFormatoImpresion
        End Get
        Set(ByVal value As String)
            pFormatoImpresion = value
        End Set
    End Property

    Public Property Multipagina() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Multipagina
        Get
            Return pMultipagina
        End Get
        Set(ByVal value As Boolean)
            pMultipagina = value
        End Set
    End Property

    Public Property NLINEAS() As Integer Implements brimeMex.brimeMex.ITipoDocumento.NLINEAS
        Get
            Return pNLINEAS
        End Get
        Set(ByVal value As Integer)
            pNLINEAS = value
        End Set
    End Property

    Public Property SegAllowDelete() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.SegAllowDelete
        Get
            Return pSegAllowDelete
        End Get
        Set(ByVal value As Boolean)
            pSegAllowDelete = value
        End Set
    End Property

    Public Property SegAllowExecute() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.SegAllowExecute
        Get
            Return pSegAllowExecute
        End Get
        Set(ByVal value As Boolean)
            pSegAllowExecute = value
        End Set
    End Property

    Public Property SegAllowRead() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.SegAllowRead
        Get
            Return pSegAllowRead
        End Get
        Set(ByVal value As Boolean)
            pSegAllowRead = value
        End Set
    End Property

    Public Property SegAllowWrite() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.SegAllowWrite
        Get
            Return pSegAllowWrite
        End Get
        Set(ByVal value As Boolean)
            pSegAllowWrite = value
        End Set
    End Property

    Public Property SegEnabled() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.SegEnabled
        Get
            Return pSegEnabled
        End Get
        Set(ByVal value As Boolean)
            pSegEnabled = value
        End Set
    End Property

    Public Property SegParametro() As String Implements brimeMex.brimeMex.ITipoDocumento.SegParametro
        Get
            Return pSegParametro
        End Get
        Set(ByVal value As String)
            pSegParametro = value
        End Set
    End Property

    Public Property DatosDocto() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.DatosDocto
        Get
            Return pDatosDocto
        End Get
        Set(ByVal value As Boolean)
            pDatosDocto = value
        End Set
    End Property

    Public Property CentroCosto() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.CentroCosto
        Get
            Return pCentroCosto
        End Get
        Set(ByVal value As Boolean)
            pCentroCosto = value
        End Set
    End Property

    Public Property DetalleSimple() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.DetalleSimple
        Get
            Return pDetalleSimple
        End Get
        Set(ByVal value As Boolean)
            pDetalleSimple = value
        End Set
    End Property
    Public Property AsientoTipo() As String Implements brimeMex.brimeMex.ITipoDocumento.AsientoTipo
        Get
            Return pAsientoTipo
        End Get
        Set(ByVal value As String)
            pAsientoTipo = value
        End Set
    End Property
    Public Property Prod() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Prod
        Get
            Return pProd
        End Get
        Set(ByVal value As Boolean)
            pProd = value
        End Set
    End Property
    Public Property TicketCambio() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.TicketCambio
        Get
            Return pTicketCambio
        End Get
        Set(ByVal value As Boolean)
            pTicketCambio = value
        End Set
    End Property

    Public Property LeeRapido() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.LeeRapido
        Get
            Return pLeeRapido
        End Get
        Set(ByVal value As Boolean)
            pLeeRapido = value
        End Set
    End Property
    Public Property ProdFechaVcto() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdFechaVcto
        Get
            Return pProdFechaVcto
        End Get
        Set(ByVal value As Boolean)
            pProdFechaVcto = value
        End Set
    End Property

    Public Property Ubicacion() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Ubicacion
        Get
            Return pUbicacion
        End Get
        Set(ByVal value As Boolean)
            pUbicacion = value
        End Set
    End Property

    Public Property GlosaDocto() As String Implements brimeMex.brimeMex.ITipoDocumento.GlosaDocto
        Get
            Return pGlosaDocto
        End Get
        Set(ByVal value As String)
            pGlosaDocto = value
        End Set
    End Property

    Public Property Vigente() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Vigente
        Get
            Return pVigente
        End Get
        Set(ByVal value As Boolean)
            pVigente = value
        End Set
    End Property

    Public Property Analisis21() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis21
        Get
            Return pAnalisis21
        End Get
        Set(ByVal value As Boolean)
            pAnalisis21 = value
        End Set
    End Property

    Public Property Analisis22() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis22
        Get
            Return pAnalisis22
        End Get
        Set(ByVal value As Boolean)
            pAnalisis22 = value
        End Set
    End Property

    Public Property Analisis23() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis23
        Get
            Return pAnalisis23
        End Get
        Set(ByVal value As Boolean)
            pAnalisis23 = value
        End Set
    End Property

    Public Property Analisis24() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis24
        Get
            Return pAnalisis24
        End Get
        Set(ByVal value As Boolean)
            pAnalisis24 = value
        End Set
    End Property

    Public Property Analisis25() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis25
        Get
            Return pAnalisis25
        End Get
        Set(ByVal value As Boolean)
            pAnalisis25 = value
        End Set
    End Property

    Public Property Analisis26() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis26
        Get
            Return pAnalisis26
        End Get
        Set(ByVal value As Boolean)
            pAnalisis26 = value
        End Set
    End Property

    Public Property Analisis27() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis27
        Get
            Return pAnalisis27
        End Get
        Set(ByVal value As Boolean)
            pAnalisis27 = value
        End Set
    End Property

    Public Property Analisis28() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis28
        Get
            Return pAnalisis28
        End Get
        Set(ByVal value As Boolean)
            pAnalisis28 = value
        End Set
    End Property

    Public Property Analisis29() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis29
        Get
            Return pAnalisis29
        End Get
        Set(ByVal value As Boolean)
            pAnalisis29 = value
        End Set
    End Property

    Public Property Analisis30() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis30
        Get
            Return pAnalisis30
        End Get
        Set(ByVal value As Boolean)
            pAnalisis30 = value
        End Set
    End Property

    'mas codigos analisis
    Public Property Analisis31() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis31
        Get
            Return pAnalisis31
        End Get
        Set(ByVal value As Boolean)
            pAnalisis31 = value
        End Set
    End Property

    Public Property Analisis32() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis32
        Get
            Return pAnalisis32
        End Get
        Set(ByVal value As Boolean)
            pAnalisis32 = value
        End Set
    End Property

    Public Property Analisis33() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis33
        Get
            Return pAnalisis33
        End Get
        Set(ByVal value As Boolean)
            pAnalisis33 = value
        End Set
    End Property

    Public Property Analisis34() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis34
        Get
            Return pAnalisis34
        End Get
        Set(ByVal value As Boolean)
            pAnalisis34 = value
        End Set
    End Property

    Public Property Analisis35() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis35
        Get
            Return pAnalisis35
        End Get
        Set(ByVal value As Boolean)
            pAnalisis35 = value
        End Set
    End Property

    Public Property Analisis36() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis36
        Get
            Return pAnalisis36
        End Get
        Set(ByVal value As Boolean)
            pAnalisis36 = value
        End Set
    End Property

    Public Property Analisis37() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis37
        Get
            Return pAnalisis37
        End Get
        Set(ByVal value As Boolean)
            pAnalisis37 = value
        End Set
    End Property

    Public Property Analisis38() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis38
        Get
            Return pAnalisis38
        End Get
        Set(ByVal value As Boolean)
            pAnalisis38 = value
        End Set
    End Property

    Public Property Analisis39() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis39
        Get
            Return pAnalisis39
        End Get
        Set(ByVal value As Boolean)
            pAnalisis39 = value
        End Set
    End Property

    Public Property Analisis40() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis40
        Get
            Return pAnalisis40
        End Get
        Set(ByVal value As Boolean)
            pAnalisis40 = value
        End Set
    End Property

    Public Property Analisis41() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis41
        Get
            Return pAnalisis41
        End Get
        Set(ByVal value As Boolean)
            pAnalisis41 = value
        End Set
    End Property

    Public Property Analisis42() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis42
        Get
            Return pAnalisis42
        End Get
        Set(ByVal value As Boolean)
            pAnalisis42 = value
        End Set
    End Property

    Public Property Analisis43() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis43
        Get
            Return pAnalisis43
        End Get
        Set(ByVal value As Boolean)
            pAnalisis43 = value
        End Set
    End Property

    Public Property Analisis44() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis44
        Get
            Return pAnalisis44
        End Get
        Set(ByVal value As Boolean)
            pAnalisis44 = value
        End Set
    End Property

    Public Property Analisis45() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis45
        Get
            Return pAnalisis45
        End Get
        Set(ByVal value As Boolean)
            pAnalisis45 = value
        End Set
    End Property

    Public Property Analisis46() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis46
        Get
            Return pAnalisis46
        End Get
        Set(ByVal value As Boolean)
            pAnalisis46 = value
        End Set
    End Property

    Public Property Analisis47() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis47
        Get
            Return pAnalisis47
        End Get
        Set(ByVal value As Boolean)
            pAnalisis47 = value
        End Set
    End Property

    Public Property Analisis48() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis48
        Get
            Return pAnalisis48
        End Get
        Set(ByVal value As Boolean)
            pAnalisis48 = value
        End Set
    End Property

    Public Property Analisis49() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis49
        Get
            Return pAnalisis49
        End Get
        Set(ByVal value As Boolean)
            pAnalisis49 = value
        End Set
    End Property

    Public Property Analisis50() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis50
        Get
            Return pAnalisis50
        End Get
        Set(ByVal value As Boolean)
            pAnalisis50 = value
        End Set
    End Property

    Public Property Analisis51() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis51
        Get
            Return pAnalisis51
        End Get
        Set(ByVal value As Boolean)
            pAnalisis51 = value
        End Set
    End Property

    Public Property Analisis52() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis52
        Get
            Return pAnalisis52
        End Get
        Set(ByVal value As Boolean)
            pAnalisis52 = value
        End Set
    End Property

    Public Property Analisis53() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis53
        Get
            Return pAnalisis53
        End Get
        Set(ByVal value As Boolean)
            pAnalisis53 = value
        End Set
    End Property

    Public Property Analisis54() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis54
        Get
            Return pAnalisis54
        End Get
        Set(ByVal value As Boolean)
            pAnalisis54 = value
        End Set
    End Property

    Public Property Analisis55() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis55
        Get
            Return pAnalisis55
        End Get
        Set(ByVal value As Boolean)
            pAnalisis55 = value
        End Set
    End Property

    Public Property Analisis56() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis56
        Get
            Return pAnalisis56
        End Get
        Set(ByVal value As Boolean)
            pAnalisis56 = value
        End Set
    End Property

    Public Property Analisis57() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis57
        Get
            Return pAnalisis57
        End Get
        Set(ByVal value As Boolean)
            pAnalisis57 = value
        End Set
    End Property

    Public Property Analisis58() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis58
        Get
            Return pAnalisis58
        End Get
        Set(ByVal value As Boolean)
            pAnalisis58 = value
        End Set
    End Property

    Public Property Analisis59() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis59
        Get
            Return pAnalisis59
        End Get
        Set(ByVal value As Boolean)
            pAnalisis59 = value
        End Set
    End Property

    Public Property Analisis60() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Analisis60
        Get
            Return pAnalisis60
        End Get
        Set(ByVal value As Boolean)
            pAnalisis60 = value
        End Set
    End Property

    Public Property TipoPorcentajeDr1() As String Implements brimeMex.brimeMex.ITipoDocumento.TipoPorcentajeDr1
        Get
            Return pTipoPorcentajeDr1
        End Get
        Set(ByVal value As String)
            pTipoPorcentajeDr1 = value
        End Set
    End Property

    Public Property TipoPorcentajeDr2() As String Implements brimeMex.brimeMex.ITipoDocumento.TipoPorcentajeDr2
        Get
            Return pTipoPorcentajeDr2
        End Get
        Set(ByVal value As String)
            pTipoPorcentajeDr2 = value
        End Set
    End Property

    Public Property TipoPorcentajeDr3() As String Implements brimeMex.brimeMex.ITipoDocumento.TipoPorcentajeDr3
        Get
            Return pTipoPorcentajeDr3
        End Get
        Set(ByVal value As String)
            pTipoPorcentajeDr3 = value
        End Set
    End Property

    Public Property TipoPorcentajeDr4() As String Implements brimeMex.brimeMex.ITipoDocumento.TipoPorcentajeDr4
        Get
            Return pTipoPorcentajeDr4
        End Get
        Set(ByVal value As String)
            pTipoPorcentajeDr4 = value
        End Set
    End Property

    Public Property TipoPorcentajeDr5() As String Implements brimeMex.brimeMex.ITipoDocumento.TipoPorcentajeDr5
        Get
            Return pTipoPorcentajeDr5
        End Get
        Set(ByVal value As String)
            pTipoPorcentajeDr5 = value
        End Set
    End Property

    Public Property UnicoPorcentaje() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.UnicoPorcentaje
        Get
            Return pUnicoPorcentaje
        End Get
        Set(ByVal value As Boolean)
            pUnicoPorcentaje = value
        End Set
    End Property

    Public Property ProdUbicacion() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdUbicacion
        Get
            Return pProdUbicacion
        End Get
        Set(ByVal value As Boolean)
            pProdUbicacion = value
        End Set
    End Property

    'mas codigos producto

    Public Property ProdAnalisis1() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis1
        Get
            Return pProdAnalisis1
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis1 = value
        End Set
    End Property

    Public Property ProdAnalisis10() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis10
        Get
            Return pProdAnalisis10
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis10 = value
        End Set
    End Property

    Public Property ProdAnalisis11() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis11
        Get
            Return pProdAnalisis11
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis11 = value
        End Set
    End Property

    Public Property ProdAnalisis12() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis12
        Get
            Return pProdAnalisis12
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis12 = value
        End Set
    End Property

    Public Property ProdAnalisis13() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis13
        Get
            Return pProdAnalisis13
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis13 = value
        End Set
    End Property

    Public Property ProdAnalisis14() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis14
        Get
            Return pProdAnalisis14
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis14 = value
        End Set
    End Property

    Public Property ProdAnalisis15() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis15
        Get
            Return pProdAnalisis15
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis15 = value
        End Set
    End Property

    Public Property ProdAnalisis16() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis16
        Get
            Return pProdAnalisis16
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis16 = value
        End Set
    End Property

    Public Property ProdAnalisis17() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis17
        Get
            Return pProdAnalisis17
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis17 = value
        End Set
    End Property

    Public Property ProdAnalisis18() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis18
        Get
            Return pProdAnalisis18
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis18 = value
        End Set
    End Property

    Public Property ProdAnalisis19() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis19
        Get
            Return pProdAnalisis19
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis19 = value
        End Set
    End Property

    Public Property ProdAnalisis2() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis2
        Get
            Return pProdAnalisis2
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis2 = value
        End Set
    End Property

    Public Property ProdAnalisis20() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis20
        Get
            Return pProdAnalisis20
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis20 = value
        End Set
    End Property

    Public Property ProdAnalisis21() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis21
        Get
            Return pProdAnalisis21
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis21 = value
        End Set
    End Property

    Public Property ProdAnalisis22() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis22
        Get
            Return pProdAnalisis22
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis22 = value
        End Set
    End Property

    Public Property ProdAnalisis23() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis23
        Get
            Return pProdAnalisis23
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis23 = value
        End Set
    End Property

    Public Property ProdAnalisis24() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis24
        Get
            Return pProdAnalisis24
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis24 = value
        End Set
    End Property

    Public Property ProdAnalisis25() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis25
        Get
            Return pProdAnalisis25
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis25 = value
        End Set
    End Property

    Public Property ProdAnalisis26() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis26
        Get
            Return pProdAnalisis26
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis26 = value
        End Set
    End Property

    Public Property ProdAnalisis27() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis27
        Get
            Return pProdAnalisis27
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis27 = value
        End Set
    End Property

    Public Property ProdAnalisis28() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis28
        Get
            Return pProdAnalisis28
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis28 = value
        End Set
    End Property

    Public Property ProdAnalisis29() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis29
        Get
            Return pProdAnalisis29
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis29 = value
        End Set
    End Property

    Public Property ProdAnalisis3() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis3
        Get
            Return pProdAnalisis3
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis3 = value
        End Set
    End Property

    Public Property ProdAnalisis30() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis30
        Get
            Return pProdAnalisis30
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis30 = value
        End Set
    End Property

    Public Property ProdAnalisis4() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis4
        Get
            Return pProdAnalisis4
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis4 = value
        End Set
    End Property

    Public Property ProdAnalisis5() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis5
        Get
            Return pProdAnalisis5
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis5 = value
        End Set
    End Property

    Public Property ProdAnalisis6() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis6
        Get
            Return pProdAnalisis6
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis6 = value
        End Set
    End Property

    Public Property ProdAnalisis7() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis7
        Get
            Return pProdAnalisis7
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis7 = value
        End Set
    End Property

    Public Property ProdAnalisis8() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis8
        Get
            Return pProdAnalisis8
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis8 = value
        End Set
    End Property

    Public Property ProdAnalisis9() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.ProdAnalisis9
        Get
            Return pProdAnalisis9
        End Get
        Set(ByVal value As Boolean)
            pProdAnalisis9 = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced by LeerTipoDoctos only when ParamGeneral.ParamXBodega is set on the instance that
    ''' runs the load, and never by LeerTipoDoctosSistema.
    ''' </summary>
    Public Property UbicacionesBodega() As Collection Implements brimeMex.brimeMex.ITipoDocumento.UbicacionesBodega
        Get
            Return pUbicacionesBodega
        End Get
        Set(ByVal value As Collection)
            pUbicacionesBodega = value
        End Set
    End Property

    Public Property ProdAux() As Object Implements brimeMex.brimeMex.ITipoDocumento.ProdAux
        Get
            Return pProdAux
        End Get
        Set(ByVal value As Object)
            pProdAux = value
        End Set
    End Property

    Public Property ProdValor() As Object Implements brimeMex.brimeMex.ITipoDocumento.ProdValor
        Get
            Return pProdValor
        End Get
        Set(ByVal value As Object)
            pProdValor = value
        End Set
    End Property

    Public Property IsAuxContab() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.IsAuxContab
        Get
            Return pIsAuxContab
        End Get
        Set(ByVal value As Boolean)
            pIsAuxContab = value
        End Set
    End Property

    ''' <summary>
    ''' pDoctoPrevioAsociado and pDoctoPrevioAsociadoClase back the two properties below and start
    ''' as Nothing.
    ''' </summary>
    Dim pDoctoPrevioAsociado As String
    Dim pDoctoPrevioAsociadoClase As String
    Public Property DoctoPrevioAsociado() As String Implements brimeMex.brimeMex.ITipoDocumento.DoctoPrevioAsociado
        Get
            Return pDoctoPrevioAsociado
        End Get
        Set(ByVal value As String)
            pDoctoPrevioAsociado = value
        End Set
    End Property

    Public Property DoctoPrevioAsociadoClase() As String Implements brimeMex.brimeMex.ITipoDocumento.DoctoPrevioAsociadoClase
        Get
            Return pDoctoPrevioAsociadoClase
        End Get
        Set(ByVal value As String)
            pDoctoPrevioAsociadoClase = value
        End Set
    End Property
    Dim pFormulaIntCompuesto As String
    Public Property FormulaIntCompuesto() As String Implements brimeMex.brimeMex.ITipoDocumento.FormulaIntCompuesto
        Get
            Return pFormulaIntCompuesto
        End Get
        Set(ByVal value As String)
            pFormulaIntCompuesto = value
        End Set
    End Property

    Dim pClasificaDocto As String
    Public Property ClasificaDocto() As String Implements brimeMex.brimeMex.ITipoDocumento.ClasificaDocto
        Get
            Return pClasificaDocto
        End Get
        Set(ByVal value As String)
            pClasificaDocto = value
        End Set
    End Property

    ''' <summary>
    ''' Starts False, and no method of this class sets it.
    ''' </summary>
    Dim pRecalcular As Boolean
    Public Property Recalcular() As Boolean Implements brimeMex.brimeMex.ITipoDocumento.Recalcular
        Get
            Return pRecalcular
        End Get
        Set(ByVal value As Boolean)
            pRecalcular = value
        End Set
    End Property
    '***********************************************************************************************************************************************************************
    'Metodos para lectura de punto de venta
    '***********************************************************************************************************************************************************************
    Public Sub LeerTipoDoctos(ByVal ParamTipoDocto As ElvavelTipoDocumento, ByVal usuario As String)
        ' Loads every document type returned for usuario into ParamTipoDocto.DBTipoDoctos. It then
        ' sets the previous-document flags and the default payment type on each one, and loads
        ' warehouse locations when ParamXBodega is set.
        Dim daTipoDocto As New elvavelPOSDA_TipoDocto
        Dim I As Integer
        Dim dsTipo As DataSet
        Dim K As Integer

        ' The data-access object gets ParamTipoDocto, not this instance, as its document context,
        ' so the load fills the caller's object.
        daTipoDocto.TipoDocumento = ParamTipoDocto
        ' The rows for usuario are not returned by this call. They are read afterwards through
        ' ReturnDS.
        daTipoDocto.LoadTipoDocumentos(usuario)
        ' dsTipo keeps this document-type dataset until the ParamXBodega branch reassigns it, so
        ' it is still the right dataset when CargarColeccionParamTipoDoctos receives it.
        dsTipo = daTipoDocto.ReturnDS

        ' Replacing the collection drops the entries of an earlier load from it. Objects already
        ' taken from the old collection keep their values.
        ParamTipoDocto.DBTipoDoctos = New Collection

        ' Only Tables(0) is used, here and in the location load, so any further tables in the
        ' dataset are ignored.
        K = dsTipo.Tables(0).Rows.Count
        ' ii is always 1, and both pre-sizing loops start from it.
        Dim ii As Integer = 1
        Dim auxTipoDocto As ElvavelTipoDocumento
        Dim auxUbicaBodega As ElvavelUbicacionesBodega

        ' One empty ElvavelTipoDocumento is added per row, in row order, before
        ' CargarColeccionParamTipoDoctos receives the same dataset. With zero rows the loop does
        ' not run and the collection stays empty. Collection indexes start at 1, hence the loop
        ' from 1.
        For I = ii To K
            ' Each entry is a separate new object with its own empty collections, so no two
            ' entries share a list.
            auxTipoDocto = New ElvavelTipoDocumento
            ParamTipoDocto.DBTipoDoctos.Add(auxTipoDocto)
        Next

        daTipoDocto.TipoDocumento = ParamTipoDocto
        daTipoDocto.CargarColeccionParamTipoDoctos(dsTipo)
        ' Takes no arguments. The only context the data-access object holds is the ParamTipoDocto
        ' assigned to its TipoDocumento.
        daTipoDocto.LoadDoctosPrevios() 'consigna de ventas

        'carga documentos previos default
        Dim auxTipoDoctosPrevios As Object
        ' This pass reads each entry's DBTipoDoctosPrevios and Tipopago, so it has to run after
        ' the two loads above. Entries are reached late-bound through Object.
        For i = 1 To ParamTipoDocto.DBTipoDoctos.Count
            ' Entries are taken by position from 1 to Count, so each loaded type is visited once.
            ' Because auxTipoDoctosPrevios is an Object, a member missing on an entry would fail
            ' only at run time.
            auxTipoDoctosPrevios = ParamTipoDocto.DBTipoDoctos.Item(i)
            'Si solo tiene un tipo de documento previo se reemplaza si es nuevo por el previo *

            If auxTipoDoctosPrevios.DBTipoDoctosPrevios.Count > 0 Then
                ' Count > 0 has been checked, and every new ElvavelTipoDocumento starts with an empty
                ' DBTipoDoctosPrevios, so index 1 exists here. A list of only "*" sets
                ' PreviosNuevo. "*" followed by another code sets both flags. A list whose first
                ' entry is not "*" sets only PreviosDoc.
                If auxTipoDoctosPrevios.DBTipoDoctosPrevios(1) = "*" Then
                    auxTipoDoctosPrevios.PreviosNuevo = True
                End If

                ' These flags are only raised here, never cleared, so a True value set during
                ' loading remains.
                If auxTipoDoctosPrevios.DBTipoDoctosPrevios.Count > 1 Or auxTipoDoctosPrevios.DBTipoDoctosPrevios(1) <> "*" Then
                    auxTipoDoctosPrevios.PreviosDoc = True
                End If
            End If

            ' InStr finds any piece of "NST", so "N", "S" and "T" are kept, and so are "NS", "ST"
            ' or "NST". An empty value would match at position 1, which is why its length is
            ' tested separately. Both the empty value and any other value fall back to "N".
            If InStr("NST", auxTipoDoctosPrevios.Tipopago) = 0 Or Len(auxTipoDoctosPrevios.Tipopago) = 0 Then
                ' A Tipopago that was never assigned is Nothing. Len returns 0 for Nothing, so
                ' such an entry also ends up with "N".
                auxTipoDoctosPrevios.Tipopago = "N"
            End If
        Next i

        'Leer ubicaciones de la bodega en la clase documento
        If ParamGeneral.ParamXBodega Then

            ' ParamGeneral here belongs to this instance, not to ParamTipoDocto, and it is read on
            ' every call, so it must be set before LeerTipoDoctos runs. ReturnDS is read again
            ' after this load, so dsTipo now holds the locations table instead of the document
            ' types.
            daTipoDocto.LoadUbicacionesBodega(ParamGeneral.ParamXBodega, ParamGeneral.TipoDoctoUbic)

            dsTipo = daTipoDocto.ReturnDS
            ' Replaced only inside this branch. When ParamXBodega is not set, UbicacionesBodega
            ' keeps whatever it held before.
            ParamTipoDocto.UbicacionesBodega = New Collection
            ' K is reused here and now counts location rows instead of document types.
            K = dsTipo.Tables(0).Rows.Count

            ' Same pre-sizing as for document types: one empty ElvavelUbicacionesBodega per location
            ' row, in row order.
            For I = ii To K
                auxUbicaBodega = New ElvavelUbicacionesBodega
                ParamTipoDocto.UbicacionesBodega.Add(auxUbicaBodega)
            Next

            daTipoDocto.TipoDocumento = ParamTipoDocto
            ' The locations dataset goes in here, after the collection was sized from the row
            ' count of its Tables(0).
            daTipoDocto.CargarColeccionUbicacionesBodega(dsTipo)
        End If

    End Sub

    'Para revisar si existe un TD Provisorio
    Public Function RevisaTDProv(ByVal ParamTipoDocto As ElvavelTipoDocumento, ByVal origen As String, ByVal destino As String) As Boolean

        ' Each call builds its own data-access object, with ParamTipoDocto as the document
        ' context. The result comes straight from the data layer.
        Dim daTipoDocto As New elvavelPOSDA_TipoDocto
        ' No field of this instance is read. origen and destino go to the data layer as given.
        daTipoDocto.TipoDocumento = ParamTipoDocto

        RevisaTDProv = daTipoDocto.RevisaTDProv(origen, destino)

    End Function
    'Para ejecutar stored procedure GenInvDocD - DD
    Public Function Ejecuta_GenDocLpDD(ByVal ParamTipoDocto As ElvavelTipoDocumento, ByVal origen As String, ByVal destino As String, _
                                       ByVal sCorrelativos As String, ByVal fecha As Date) As DataTable

        ' Same pattern as RevisaTDProv: a new data-access object with ParamTipoDocto as context,
        ' and the table returned as is.
        Dim daTipoDocto As New elvavelPOSDA_TipoDocto
        ' Like RevisaTDProv, this reads nothing from the instance it is called on.
        daTipoDocto.TipoDocumento = ParamTipoDocto

        ' sCorrelativos is passed as a single String and fecha as a Date, and neither is split or
        ' checked here.
        Ejecuta_GenDocLpDD = daTipoDocto.Ejecuta_GenDocLpDD(origen, destino, sCorrelativos, fecha)

    End Function

    ''' <summary>
    ''' Loads only the document types of sistema for usuario. Unlike LeerTipoDoctos, it does not set
    ''' PreviosNuevo or PreviosDoc, does not default Tipopago and does not load warehouse locations.
    ''' </summary>
    Public Sub LeerTipoDoctosSistema(ByVal ParamTipoDocto As ElvavelTipoDocumento, ByVal usuario As String, ByVal sistema As String)
        ' Nothing in this method reads ParamGeneral, so unlike LeerTipoDoctos it works even when
        ' this instance's ParamGeneral is Nothing.
        Dim daTipoDocto As New elvavelPOSDA_TipoDocto
        Dim I As Integer
        Dim dsTipo As DataSet
        Dim K As Integer

        daTipoDocto.TipoDocumento = ParamTipoDocto
        ' sistema here is the parameter, which hides the property of the same name, so the value
        ' passed in is used rather than this instance's sistema.
        daTipoDocto.LoadTipoDocumentosSistema(usuario, sistema)
        dsTipo = daTipoDocto.ReturnDS

        ' As in LeerTipoDoctos, replacing the collection discards the entries of any earlier load,
        ' including entries loaded by LeerTipoDoctos itself.
        ParamTipoDocto.DBTipoDoctos = New Collection

        K = dsTipo.Tables(0).Rows.Count
        Dim ii As Integer = 1
        Dim auxTipoDocto As ElvavelTipoDocumento
        Dim auxUbicaBodega As ElvavelUbicacionesBodega

        ' Same pre-sizing as in LeerTipoDoctos: one empty ElvavelTipoDocumento per row of
        ' Tables(0), and none when there are no rows.
        For I = ii To K
            auxTipoDocto = New ElvavelTipoDocumento
            ParamTipoDocto.DBTipoDoctos.Add(auxTipoDocto)
        Next

        daTipoDocto.TipoDocumento = ParamTipoDocto
        ' The method ends right after this fill. An entry whose Tipopago comes back empty stays
        ' empty instead of becoming "N", and the previous-document flags keep whatever this fill
        ' gave them.
        daTipoDocto.CargarColeccionParamTipoDoctos(dsTipo)
    End Sub

    'Consigna de ventas
    Public Sub LeerTipoDoctosPosterior(ByVal ParamTipoDocto As ElvavelTipoDocumento, ByVal TipoDoctoActual As String, ByVal usuario As String)
        ' Fills DBTipoDoctosPost with the types LoadTipoDoctosPosterior returns for
        ' TipoDoctoActual. DBTipoDoctos must already be loaded.
        Dim daTipoDocto As New elvavelPOSDA_TipoDocto
        Dim dr As DataRow
        Dim I As Integer
        Dim dsTipo As DataSet

        ' The context is ParamTipoDocto, and the lookup below relies on its DBTipoDoctos.
        daTipoDocto.TipoDocumento = ParamTipoDocto
        daTipoDocto.LoadTipoDoctosPosterior(TipoDoctoActual, usuario)
        dsTipo = daTipoDocto.ReturnDS

        ' Replaced on every call, so only the rows of this load remain.
        ParamTipoDocto.DBTipoDoctosPost = New Collection

        I = dsTipo.Tables(0).Rows.Count

        ' The first column is used both to look up DBTipoDoctos and as the key of the new entry. A
        ' value with no entry in DBTipoDoctos, or a repeated value, makes the Collection throw.
        ' The added items are the same objects held in DBTipoDoctos, so a change made through
        ' either collection shows in both.
        For Each dr In dsTipo.Tables(0).Rows
            ' dr.Item(0) is an Object. When it holds a String, Collection.Item treats it as a key,
            ' while a numeric value would be taken as a position. Rows are added in table order.
            ParamTipoDocto.DBTipoDoctosPost.Add(ParamTipoDocto.DBTipoDoctos.Item(dr.Item(0)), CStr(dr.Item(0)))
        Next

    End Sub

    ''' <summary>
    ''' Works like LeerTipoDoctosPosterior, but keeps only the row equal to TipoDoctoDestino.
    ''' </summary>
    Public Sub LeerTipoDoctosPosteriorIngDocto(ByVal ParamTipoDocto As ElvavelTipoDocumento, ByVal TipoDoctoActual As String, ByVal TipoDoctoDestino As String, ByVal usuario As String)
        Dim daTipoDocto As New elvavelPOSDA_TipoDocto
        Dim dr As DataRow
        Dim I As Integer
        Dim dsTipo As DataSet

        daTipoDocto.TipoDocumento = ParamTipoDocto
        ' Runs the same query as LeerTipoDoctosPosterior. TipoDoctoDestino does not change the
        ' query; it only filters the rows read afterwards.
        daTipoDocto.LoadTipoDoctosPosterior(TipoDoctoActual, usuario)
        dsTipo = daTipoDocto.ReturnDS

        ' Replaced before the scan, so a call that finds no match still clears the result of an
        ' earlier call.
        ParamTipoDocto.DBTipoDoctosPost = New Collection

        I = dsTipo.Tables(0).Rows.Count

        For Each dr In dsTipo.Tables(0).Rows
            ' UCase on both sides makes the match case-insensitive. The entry is keyed by the
            ' upper-cased destination. A second matching row would repeat that key and make Add
            ' throw. If no row matches, DBTipoDoctosPost is left empty.
            If UCase(dr.Item(0)) = UCase(TipoDoctoDestino) Then
                ' Example: TipoDoctoDestino "fa" and a row "FA" match, and the shared entry is
                ' looked up and stored under "FA".
                ParamTipoDocto.DBTipoDoctosPost.Add(ParamTipoDocto.DBTipoDoctos.Item(UCase(dr.Item(0))), UCase(TipoDoctoDestino))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Resets DBTipoDoctos to an empty Collection, then calls LoadTipoDocumentos2 with two new
    ''' default-valued ElvavelTipoDocumento objects.
    ''' </summary>
    Public Sub LeerTipoDoctos2(ByVal ParamTipoDocto As ElvavelTipoDocumento)
        Dim daTipoDocto As New elvavelPOSDA_TipoDocto
        Dim auxTipoDocto As New ElvavelTipoDocumento
        Dim auxTipoDoctoPrev As New ElvavelTipoDocumento

        ' ParamTipoDocto reaches the data layer only as TipoDocumento context, and its
        ' DBTipoDoctos is emptied just after. No dataset is read back through ReturnDS and no
        ' pre-sizing loop runs, so any filling of DBTipoDoctos after the reset is left to
        ' LoadTipoDocumentos2.
        daTipoDocto.TipoDocumento = ParamTipoDocto

        ParamTipoDocto.DBTipoDoctos = New Collection

        'consigna de ventas
        daTipoDocto.LoadTipoDocumentos2(auxTipoDocto, auxTipoDoctoPrev)
    End Sub

    ''' <summary>
    ''' Loads the formulas of Tipodocto into Curtipodocto.Formulas and compiles them with
    ''' param.CALC.
    ''' </summary>
    Public Sub LeerFormulas(ByVal Curtipodocto As ElvavelTipoDocumento, ByVal ParamTipoDocto As ElvavelTipoDocumento, ByVal Tipodocto As String, ByVal param As ElvavelParamGenerales, ByVal Modifprecio As Boolean)
        Dim daTipoDocto As New elvavelPOSDA_TipoDocto
        Dim I As Integer
        Dim dsTipo As DataSet
        Dim K As Integer

        ' The context is Curtipodocto. The code to load comes from the Tipodocto argument, which
        ' need not equal Curtipodocto.TipoDocto.
        daTipoDocto.TipoDocumento = Curtipodocto
        daTipoDocto.LoadFormulas(Tipodocto)

        dsTipo = daTipoDocto.ReturnDS

        ' Replaced on every call. Before the first call Formulas is Nothing, since its field has
        ' no initializer.
        Curtipodocto.Formulas = New Collection

        ' Only Tables(0) is counted. Zero rows leave Formulas as an empty Collection that is not
        ' Nothing.
        K = dsTipo.Tables(0).Rows.Count
        Dim ii As Integer = 1
        Dim auxFormula As ElvavelDefinicionFormulas


        ' One empty ElvavelDefinicionFormulas is added per row, in row order, before
        ' CargarColeccionParamFormulas receives the same dataset.
        For I = ii To K
            ' Each formula slot is a new ElvavelDefinicionFormulas, so no two entries share an
            ' object.
            auxFormula = New ElvavelDefinicionFormulas
            Curtipodocto.Formulas.Add(auxFormula)
        Next

        ' When LeerFormulas is called on Curtipodocto itself, the override further down changes
        ' the ImptosCalculate that the next call to this method will pass to the fill here.
        daTipoDocto.TipoDocumento = Curtipodocto
        ' Curtipodocto.ImptosCalculate is passed as it stands now. The ImptoIncluido override
        ' further down runs after this call and after the compile.
        daTipoDocto.CargarColeccionParamFormulas(dsTipo, Curtipodocto.RescataFormulas, Modifprecio, Curtipodocto.ImptosCalculate)

        'Aqui se efectua la COMPILACION de las formulas
        param.CALC.ParamGeneral = param

        ' CALC.ParamGeneral is assigned just before, so Compile runs with param as its general
        ' parameters. A failed compile only shows a modal message. The formulas stay loaded, and
        ' the method carries on to the tax flags.
        If Not param.CALC.Compile(Curtipodocto) Then
            ' The message names the Tipodocto argument, not Curtipodocto.TipoDocto. Compile
            ' received Curtipodocto, the object whose Formulas were just filled.
            MsgBox("Error en configuración de fórmulas de documentos '" & Tipodocto & "'. No podrá grabar documentos de este tipo", MsgBoxStyle.Critical)
        End If

        ' ImptoIncluido, ImptosCalculate and ImptosLP in these lines are the members of the
        ' instance this method is called on, which need not be Curtipodocto. An included tax
        ' always turns tax calculation on.
        If ImptoIncluido Then
            ' Example: with ImptoIncluido True and ImptosCalculate False, this sets
            ' ImptosCalculate. A nonzero Tab_ImptosLP(0) such as 5 then makes ImptosLP True, and 0
            ' makes it False. With both flags False, ImptosLP is False whatever the table holds.
            ImptosCalculate = True
        End If

        ' Comparison binds tighter than Not, so this reads as ImptosCalculate And (Tab_ImptosLP(0)
        ' <> 0). And does not short-circuit, so Tab_ImptosLP must have an element 0 even when
        ' ImptosCalculate is False, or this line throws.
        ImptosLP = ImptosCalculate And Not param.Tab_ImptosLP(0) = 0

    End Sub

    ''' <summary>
    ''' Returns the correlativo of Curtipodocto.TipoDocto formatted with its LargoSerie and
    ''' LargoNumero.
    ''' </summary>
    Public Function ObtenerNumero(ByVal Curtipodocto As ElvavelTipoDocumento) As String
        Dim i As Integer
        Dim KeyStr As String
        Dim OutKey As String
        Dim dblGridno As Double
        Dim sSerie As String
        ' A fresh data-access object is built on each call, and nothing from the lookup is cached
        ' on the instance.
        Dim DaTipodocto As New zennoTec.elvavelPOSDA_TipoDocto

        DaTipodocto.TipoDocumento = Curtipodocto
        ' OutKey is empty before the call, and Format_NumeroDocto writes it only on success.
        OutKey = ""
        ' The series width used below comes from LargoSerie only, not from sSerie.
        dblGridno = DaTipodocto.GetCorrelativo(Curtipodocto.TipoDocto, sSerie)

        ' A zero correlativo yields an empty string, which is distinct from the Nothing returned
        ' when formatting fails.
        If dblGridno = 0 Then
            ' Example: a correlativo of 0 returns "" at once, without calling Format_NumeroDocto
            ' or showing any message.
            ObtenerNumero = "" 'Iniciar en 1
        Else
            ' LargoSerie is a Long narrowed into the Integer i. StrDup throws for a negative
            ' count, and this method has no error handler, so a negative LargoSerie surfaces as an
            ' exception to the caller.
            i = Curtipodocto.LargoSerie
            ' The series positions are filled with X, followed by the number without padding, and
            ' Format_NumeroDocto then pads the number. Example: LargoSerie 3, LargoNumero 7 and
            ' correlativo 125 give "XXX125". When SerieDocto is empty or three characters long,
            ' the result is "XXX0000125". With LargoSerie 0 the key is just "125", and it is
            ' padded to "0000125".
            KeyStr = StrDup(i, "X") & Format(dblGridno, "0")
            ' No Serie argument is given, so Format_NumeroDocto falls back to
            ' Curtipodocto.SerieDocto. Format with "0" rounds a fractional correlativo, so 125.6
            ' would enter the key as 126.
            If Not Format_NumeroDocto(Curtipodocto, KeyStr, OutKey, Curtipodocto.LargoSerie, Curtipodocto.LargoNumero) Then
                ' On failure the function leaves without assigning its result. The caller then
                ' gets Nothing, not "", after Format_NumeroDocto has already shown its message.
                Exit Function
            End If

            ' Only a True result reaches this point, so OutKey holds the value that
            ' Format_NumeroDocto wrote.
            ObtenerNumero = OutKey
        End If
    End Function

    ''' <summary>
    ''' Returns the correlativo from GetCorrelativo for Curtipodocto.TipoDocto unchanged, and 0 when
    ''' it returns 0.
    ''' </summary>
    Public Function ObtenerCorrelativo(ByVal Curtipodocto As ElvavelTipoDocumento) As Double
        ' Each call builds a new data-access object and asks GetCorrelativo again, and no value is
        ' kept on the instance.
        Dim DaTipodocto As New zennoTec.elvavelPOSDA_TipoDocto
        Dim CorreLativo As Double
        Dim sSerie As String

        DaTipodocto.TipoDocumento = Curtipodocto

        CorreLativo = DaTipodocto.GetCorrelativo(Curtipodocto.TipoDocto, sSerie)

        If CorreLativo = 0 Then
            ObtenerCorrelativo = 0 'Iniciar en 1
        Else
            ObtenerCorrelativo = CorreLativo
        End If
    End Function

    ''' <summary>
    ''' Checks a document number and rewrites it as series plus zero-padded number. It returns True
    ''' and sets OutKey only on success. Every failure returns False, most after a message box and
    ''' blank input silently, and leaves OutKey as the caller passed it. sDefSerie is the maximum
    ''' series length and sDefNumero the fixed number width; either may be 0. Serie, when not empty,
    ''' takes the place of Curtipodocto.SerieDocto.
    ''' </summary>
    Public Function Format_NumeroDocto(ByVal Curtipodocto As ElvavelTipoDocumento, ByVal InKey As String, ByRef OutKey As String, _
        ByVal sDefSerie As Integer, ByVal sDefNumero As Integer, Optional ByVal Serie As String = "") As Boolean

        Dim SerieDocto As String
        Dim i As Integer
        Dim postx As Integer
        Dim Numero As String
        ' From here on, any runtime error jumps to ErrorHandler. Example: a negative sDefNumero
        ' makes StrDup throw, which ends in the error message and a False result.
        On Error GoTo ErrorHandler

        ' InKey is passed ByVal, so trimming and the reformatting below change only this local
        ' copy. The caller sees the outcome only through OutKey.
        InKey = Trim(InKey)

        ' Blank input, after trimming, returns False without any message.
        If InKey = "" Then
            Exit Function
        End If


        ' With no series part, the whole input must be numeric. Example with sDefNumero 6: " 42"
        ' becomes "000042", while "1234567" stays seven digits and is rejected below.
        If sDefSerie = 0 Then

            ' IsNumeric accepts signed values. Example with sDefNumero 6: "-5" is formatted as
            ' "-000005", which is seven characters long, so the length test rejects it.
            If Not IsNumeric(InKey) Then
                MsgBox("Número de documento debe ser numérico", MsgBoxStyle.Exclamation)
                Exit Function
            End If

            ' A number width of 0 means no padding and a 20-character limit. Leading zeros are
            ' dropped, so "00042" becomes "42".
            If sDefNumero = 0 Then
                ' Format with "0" rounds any fraction that Val returns, so "12.7" becomes "13".
                InKey = Format(Val(InKey), "0")
                ' sDefNumero is ByVal, so the 20 applies only to the length check and the message
                ' of this call.
                sDefNumero = 20
            Else
                ' Example: sDefNumero 4 and "7" give "0007".
                InKey = Format(Val(InKey), StrDup(sDefNumero, "0"))
            End If

            ' Format pads but never truncates, so a value longer than the width fails here.
            If Len(InKey) > sDefNumero Then
                ' The message states the width in force, which is 20 when sDefNumero was passed as
                ' 0.
                MsgBox("Número de documento no puede exceder de " & sDefNumero & " caracteres", MsgBoxStyle.Exclamation)
            Else
                OutKey = InKey
                Return True
            End If

            ' Reached only after the length message. The series branches below never run when
            ' sDefSerie is 0.
            Exit Function

        End If

        ' When there is a series width but the number width is 0, the input is kept unchanged and
        ' only its total length is checked against sDefSerie.
        If sDefNumero = 0 Then

            ' The limit applies to series and number together. Example: sDefSerie 5 accepts
            ' "AB123" and rejects "AB1234".
            If Len(InKey) > sDefSerie Then
                MsgBox("Identificación del documento no puede exceder de " & sDefSerie & " caracteres", MsgBoxStyle.Exclamation)
            Else
                ' The text is taken as typed after trimming. It is neither padded nor checked for
                ' digits.
                OutKey = InKey
                Return True
            End If

            Exit Function

        End If

        ' A non-empty Serie argument takes precedence. ObtenerNumero never passes one, so numbers
        ' built there always use Curtipodocto.SerieDocto.
        If Serie <> "" Then
            SerieDocto = Serie
        Else
            SerieDocto = Curtipodocto.SerieDocto
        End If

        ' Without a known series, the series ends at the last non-digit character, found by
        ' scanning from the right. "A12B3" splits into "A12B" and "3", and "AB0012" into "AB" and
        ' "0012". An all-digit input leaves postx at 0, so there is no series part.
        If SerieDocto = "" Then
            ' The scan runs from the last character towards the first and stops at the first
            ' non-digit it meets.
            i = Len(InKey)
            Do While i >= 1
                ' An inner space counts as a non-digit. Example: "A 12" stops at position 2, which
                ' gives the series "A " and the number "12".
                If Mid$(InKey, i, 1) < "0" Or Mid$(InKey, i, 1) > "9" Then
                    postx = i
                    Exit Do
                End If

                i = i - 1
            Loop
        Else

            If Left$(InKey, Len(SerieDocto)) <> SerieDocto And Left$(InKey, Len(SerieDocto)) <> StrDup(Len(SerieDocto), "X") Then
            End If
            ' With a known series, its length alone decides the split. The first Len(SerieDocto)
            ' characters are taken as the series whatever they contain, and the rest is read as
            ' the number.
            postx = Len(SerieDocto)

        End If

        ' postx is the series length found above. Example: "ABC12" with sDefSerie 2 is rejected
        ' here.
        If postx > sDefSerie Then
            ' Example: an empty SerieDocto, sDefSerie 1 and "AB7" give postx 2, which is over the
            ' limit.
            MsgBox("Serie del documento no puede exceder de " & sDefSerie & " caracteres", MsgBoxStyle.Exclamation)
            Exit Function
        End If

        ' Input that is all series, with nothing after it, is rejected.
        If postx = Len(InKey) Then
            ' Example: SerieDocto "F1" and the input "F1" give postx 2, which equals the input
            ' length, so no number is left.
            MsgBox("Debe indicar Serie y número del documento", MsgBoxStyle.Exclamation)
            Exit Function
        End If

        ' Val reads digits up to the first non-digit, and the result is padded to sDefNumero.
        ' Example: "A12" with sDefSerie 2 and sDefNumero 5 gives "A" and "00012", so OutKey is
        ' "A00012".
        Numero = Format(Val(Mid$(InKey, postx + 1)), StrDup(sDefNumero, "0"))

        ' Format pads but never truncates, so this length test is what rejects a number wider than
        ' sDefNumero.
        If Len(Numero) > sDefNumero Then
            ' Example: sDefNumero 3 and "A1234" give "1234", which is four characters long and is
            ' rejected here.
            MsgBox("Número de documento no puede exceder de " & sDefNumero & " caracteres", MsgBoxStyle.Exclamation)
            Exit Function
        End If

        ' The series part is kept exactly as given, including any X characters that fill its
        ' positions.
        OutKey = Left$(InKey, postx) & Numero

        ' Example: SerieDocto "B", sDefSerie 2, sDefNumero 4 and "B07" give "B" followed by
        ' "0007", so OutKey becomes "B0007".
        Return True

' Reached only through a runtime error, since every other path leaves by Exit Function or Return.
' It reports the error and returns False.
ErrorHandler:
        ' Err.Number and Err.Description describe the runtime error that caused the jump to this
        ' handler.
        MsgBox("Error al validar número de documento" & vbCrLf & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical)
        ' No result was assigned, so the function returns False. Leaving from the handler ends the
        ' error, so it does not reach the caller as an exception.
        Exit Function

    End Function 'Format_NumeroDocto


End Class
End Namespace
