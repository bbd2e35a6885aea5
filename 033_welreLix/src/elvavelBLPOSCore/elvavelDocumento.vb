' Holds the in-memory state of one sales document for the class that implements IDocumento and
' IVigencia. The state comes in several groups: public header defaults (Def_*), current header
' values in private backing fields (p*), a parallel set of saved values (pSave_*), and product,
' formula and payment collections paired with their grid DataTables. Most properties only read and
' write a backing field. Three setters do more: TipoDocto may reload the document type through
' Set_TipoDoctoT, Fecha looks up base and bimoneda parities through ParamG, and Moneda validates
' the currency and reprices the lines. ParamG and ParamComercial must therefore be assigned before
' Fecha or Moneda is set. Option Compare Text makes the string comparisons in those setters
' case-insensitive.
Option Compare Text
Option Strict On
Option Explicit On
Imports brimeMex.ElvavelDeclaraciones
Imports brimeMex.brimeMex
Imports zennoTec
Imports ElvavelGeneral

Namespace elvavelBLPOSCore

''' <summary>
'''  Clase principal del objeto de negocio de documentos
''' </summary>
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.IDocumento, brimeMex.brimeMex.IVigencia

    ''' <summary>
    ''' Instance copy of the NameAPP constant. The Fecha and Moneda setters use it as the title of
    ''' their message boxes, so a caller can retitle the dialogs for one instance without touching
    ''' the constant.
    ''' </summary>
    Public NombreAPP As String = NameAPP
    Public Const NameAPP As String = "Ingreso de ventas"
    ''' <summary>
    ''' Def_ fields are public header defaults with no accessor logic behind them. Writing to one
    ''' does not change the matching p-prefixed document value.
    ''' </summary>
    Public Def_Fecha As Date
    Public Def_Bodega As String
    Public Def_Bodega2 As String
    Public Def_CodLocal As String
    Public Def_Comprador As String
    Public Def_Vendedor As String
    Public Def_CentroCosto As String
    Public Def_FechaVcto As Date
    Public Def_ListaPrecio As String

    ''' <summary>
    ''' Not instantiated at declaration, so it stays Nothing until something in the class assigns
    ''' it.
    ''' </summary>
    Private grabar As zennoTec.elvavelPOSDA_Documentos


    ''' <summary>
    ''' Sixty-one default analysis slots: the unnumbered Def_Analisis plus Def_Analisis1 through
    ''' Def_Analisis60. They mirror the pAnalisis and pSave_Analisis groups one for one.
    ''' </summary>
    Public Def_Analisis As String
    Public Def_Analisis1 As String
    Public Def_Analisis2 As String
    Public Def_Analisis3 As String
    Public Def_Analisis4 As String
    Public Def_Analisis5 As String
    Public Def_Analisis6 As String
    Public Def_Analisis7 As String
    Public Def_Analisis8 As String
    Public Def_Analisis9 As String
    Public Def_Analisis10 As String
    Public Def_Analisis11 As String
    Public Def_Analisis12 As String
    Public Def_Analisis13 As String
    Public Def_Analisis14 As String
    Public Def_Analisis15 As String
    Public Def_Analisis16 As String
    Public Def_Analisis17 As String
    Public Def_Analisis18 As String
    Public Def_Analisis19 As String
    Public Def_Analisis20 As String
    Public Def_Analisis21 As String
    Public Def_Analisis22 As String
    Public Def_Analisis23 As String
    Public Def_Analisis24 As String
    Public Def_Analisis25 As String
    Public Def_Analisis26 As String
    Public Def_Analisis27 As String
    Public Def_Analisis28 As String
    Public Def_Analisis29 As String
    Public Def_Analisis30 As String
    Public Def_Analisis31 As String
    Public Def_Analisis32 As String
    Public Def_Analisis33 As String
    Public Def_Analisis34 As String
    Public Def_Analisis35 As String
    Public Def_Analisis36 As String
    Public Def_Analisis37 As String
    Public Def_Analisis38 As String
    Public Def_Analisis39 As String
    Public Def_Analisis40 As String
    Public Def_Analisis41 As String
    Public Def_Analisis42 As String
    Public Def_Analisis43 As String
    Public Def_Analisis44 As String
    Public Def_Analisis45 As String
    Public Def_Analisis46 As String
    Public Def_Analisis47 As String
    Public Def_Analisis48 As String
    Public Def_Analisis49 As String
    Public Def_Analisis50 As String
    Public Def_Analisis51 As String
    Public Def_Analisis52 As String
    Public Def_Analisis53 As String
    Public Def_Analisis54 As String
    Public Def_Analisis55 As String
    Public Def_Analisis56 As String
    Public Def_Analisis57 As String
    Public Def_Analisis58 As String
    Public Def_Analisis59 As String
    Public Def_Analisis60 As String

    Public Def_Zona As String
    Public Def_TipoCta As String
    Public Def_Moneda As String
    ''' <summary>
    ''' A Double default that is 0 until assigned. It is separate from pParidad, the value the
    ''' Paridad property exposes.
    ''' </summary>
    Public Def_Paridad As Double
    Public Def_PeriodoLibro As Long
    ''' <summary>
    ''' Created at declaration because the TipoDocto setter reads CurTipoDocto.TipoDocto on every
    ''' assignment. If a caller sets this public field to Nothing, the next TipoDocto assignment
    ''' throws.
    ''' </summary>
    Public CurTipoDocto As New ElvavelTipoDocumento
    Public CurCajaPOS As New ElvavelCaja
    ''' <summary>
    ''' Unlike CurCajaPOS on the line above, this field is not created at declaration and is Nothing
    ''' until assigned.
    ''' </summary>
    Public cajaA As ElvavelCaja

    ''' <summary>
    ''' A second document-type instance, also created eagerly. It is distinct from CurTipoDocto, the
    ''' one the TipoDocto setter compares against.
    ''' </summary>
    Public DbTipoDocto As New ElvavelTipoDocumento
    ''' <summary>
    ''' Not instantiated at declaration, unlike most collections further down. It stays Nothing
    ''' until assigned.
    ''' </summary>
    Private pSeries As Collection
    ''' <summary>
    ''' Not created here. Setting Fecha, or setting Moneda while swValidaDocto is False, calls
    ''' ParamG.Setea_Moneda, so assigning either before ParamG is set raises a
    ''' NullReferenceException.
    ''' </summary>
    Public ParamG As ElvavelParamGenerales
    Public calc As DBCAlc
    Public FuncGeneral As New ElvavelGeneral
    ''' <summary>
    ''' Passed as the first argument to every ParamG.Setea_Moneda and Setea_MonedaBIM call in the
    ''' Fecha and Moneda setters.
    ''' </summary>
    Public ParamComercial As elvavelComercial
    Public DS As DataSet
    ''' <summary>
    ''' Declared without New, so it is Nothing until assigned.
    ''' </summary>
    Public Saldos As Collection
    Public FCtacte As New ElvavelCtaCte

    Public ValidaFin As Boolean
    Public ProductoVS As String
    Public SwElimina As Boolean

    Public SysAprobacion As Boolean
    Public SysAllowCredito As Boolean
    Public SysAllowStockP As Boolean
    Public SysAllowMontosCliente As Boolean
    Public SysAllowMontosProveedor As Boolean
    Public SysModifCPago As Boolean
    Public SysModifPrecio As Boolean
    Public SysModifDescRec As Boolean
    Private Const MAXDECIM As Integer = 8

    Public AnulaDocto As Boolean
    Public condpago As String
    Public EliminaDocto As Boolean
    Public SysRecordEnabled As Boolean
    ''' <summary>
    ''' Created at declaration and private, so it is never Nothing inside the class. No accessor
    ''' exposes it.
    ''' </summary>
    Private DeletedFormulas As New Collection

    'Manejo de Vigencia para nuevos oTipo_Docto
    Public VigenciaLevel As VigenciaLevel_Case
    Public Lock_Level As Integer
    Public Lock_Info As String
    Private WriteLock_Level As Integer

    Public EsErp As Boolean
    Public Count_Post As Long
    Public Count_Pre As Long
    Private swMensajeElStockN As Boolean

    ''' <summary>
    ''' In Visual Basic, (30) is the upper bound, not the length. ArrAdjunto and ArrLargoC therefore
    ''' each hold 31 elements, indices 0 through 30, all starting as False and 0.
    ''' </summary>
    Public ArrAdjunto(30) As Boolean
    Public ArrLargoC(30) As Integer
    Public PermisosParam As String

    Public UsuarioActual As String

    Private pEmpresa As String
    Private pTipoDocto As String
    Private pNumero As String
    Private pCorrelativo As Long
    ''' <summary>
    ''' Written by the Fecha setter before the parity lookups run. It holds the new date even when
    ''' those lookups fail.
    ''' </summary>
    Private pFecha As Date
    Private pFechaContab As Date
    Private pFechaVcto As Date
    Private pctacte As String
    Private pTipoCtaCte As String
    Private pIdCtacte As String
    Private pCliente As String
    Private pProveedor As String
    Private pVigenciaCredito As String
    Private pLimiteCredito As String
    Private pBodega As String
    Private pCodLocal As String
    Private pVendedor As String
    Private pCentroCosto As String
    Private pListaPrecio As String
    Private pListaPrecioID As Long
    Private pListaPrecioNeto As Boolean
    ''' <summary>
    ''' Sixty-one analysis values, pAnalisis plus pAnalisis1 to pAnalisis60, followed by sixty more
    ''' in pBAnalisis1 to pBAnalisis60. They have no accessors in this declaration block.
    ''' </summary>
    Private pAnalisis As String
    Private pAnalisis1 As String
    Private pAnalisis2 As String
    Private pAnalisis3 As String
    Private pAnalisis4 As String
    Private pAnalisis5 As String
    Private pAnalisis6 As String
    Private pAnalisis7 As String
    Private pAnalisis8 As String
    Private pAnalisis9 As String
    Private pAnalisis10 As String
    Private pAnalisis11 As String
    Private pAnalisis12 As String
    Private pAnalisis13 As String
    Private pAnalisis14 As String
    Private pAnalisis15 As String
    Private pAnalisis16 As String
    Private pAnalisis17 As String
    Private pAnalisis18 As String
    Private pAnalisis19 As String
    Private pAnalisis20 As String
    Private pAnalisis21 As String
    Private pAnalisis22 As String
    Private pAnalisis23 As String
    Private pAnalisis24 As String
    Private pAnalisis25 As String
    Private pAnalisis26 As String
    Private pAnalisis27 As String
    Private pAnalisis28 As String
    Private pAnalisis29 As String
    Private pAnalisis30 As String
    Private pAnalisis31 As String
    Private pAnalisis32 As String
    Private pAnalisis33 As String
    Private pAnalisis34 As String
    Private pAnalisis35 As String
    Private pAnalisis36 As String
    Private pAnalisis37 As String
    Private pAnalisis38 As String
    Private pAnalisis39 As String
    Private pAnalisis40 As String
    Private pAnalisis41 As String
    Private pAnalisis42 As String
    Private pAnalisis43 As String
    Private pAnalisis44 As String
    Private pAnalisis45 As String
    Private pAnalisis46 As String
    Private pAnalisis47 As String
    Private pAnalisis48 As String
    Private pAnalisis49 As String
    Private pAnalisis50 As String
    Private pAnalisis51 As String
    Private pAnalisis52 As String
    Private pAnalisis53 As String
    Private pAnalisis54 As String
    Private pAnalisis55 As String
    Private pAnalisis56 As String
    Private pAnalisis57 As String
    Private pAnalisis58 As String
    Private pAnalisis59 As String
    Private pAnalisis60 As String
    Private pBAnalisis1 As String
    Private pBAnalisis2 As String
    Private pBAnalisis3 As String
    Private pBAnalisis4 As String
    Private pBAnalisis5 As String
    Private pBAnalisis6 As String
    Private pBAnalisis7 As String
    Private pBAnalisis8 As String
    Private pBAnalisis9 As String
    Private pBAnalisis10 As String
    Private pBAnalisis11 As String
    Private pBAnalisis12 As String
    Private pBAnalisis13 As String
    Private pBAnalisis14 As String
    Private pBAnalisis15 As String
    Private pBAnalisis16 As String
    Private pBAnalisis17 As String
    Private pBAnalisis18 As String
    Private pBAnalisis19 As String
    Private pBAnalisis20 As String
    Private pBAnalisis21 As String
    Private pBAnalisis22 As String
    Private pBAnalisis23 As String
    Private pBAnalisis24 As String
    Private pBAnalisis25 As String
    Private pBAnalisis26 As String
    Private pBAnalisis27 As String
    Private pBAnalisis28 As String
    Private pBAnalisis29 As String
    Private pBAnalisis30 As String
    Private pBAnalisis31 As String
    Private pBAnalisis32 As String
    Private pBAnalisis33 As String
    Private pBAnalisis34 As String
    Private pBAnalisis35 As String
    Private pBAnalisis36 As String
    Private pBAnalisis37 As String
    Private pBAnalisis38 As String
    Private pBAnalisis39 As String
    Private pBAnalisis40 As String
    Private pBAnalisis41 As String
    Private pBAnalisis42 As String
    Private pBAnalisis43 As String
    Private pBAnalisis44 As String
    Private pBAnalisis45 As String
    Private pBAnalisis46 As String
    Private pBAnalisis47 As String
    Private pBAnalisis48 As String
    Private pBAnalisis49 As String
    Private pBAnalisis50 As String
    Private pBAnalisis51 As String
    Private pBAnalisis52 As String
    Private pBAnalisis53 As String
    Private pBAnalisis54 As String
    Private pBAnalisis55 As String
    Private pBAnalisis56 As String
    Private pBAnalisis57 As String
    Private pBAnalisis58 As String
    Private pBAnalisis59 As String
    Private pBAnalisis60 As String
    Private pZona As String
    Private pTipoCta As String
    Private pMoneda As String
    ''' <summary>
    ''' Backs the Paridad property. The Fecha setter and the Moneda setter both hand Paridad to
    ''' ParamG.Setea_Moneda alongside a date.
    ''' </summary>
    Private pParidad As Double
    Private pRefTipoDocto As String
    Private pRefCorrelativo As Double
    Private pReferenciaExterna As String
    Private pRefNumero As String
    Private pNeto As Double
    Private pSubtotal As Double
    Private ptotal As Double
    Private pNetoIngreso As Double
    Private pSubtotalIngreso As Double
    Private ptotalIngreso As Double
    Private pNetoBimoneda As Double
    Private pSubTotalBimoneda As Double
    Private pTotalBimoneda As Double
    Private pParidadBimoneda As Double
    Private pcentraliza As String
    Private pValoriza As String
    Private pCosteo As String
    Private pAprobacion As String
    Private pEstado As String
    Private pFechaEstado As Date
    Private pVigencia As String
    Private pEmitido As Boolean
    Private pEmision As Boolean
    Private pTipoComprobante As String
    Private pNroComprobante As Double
    Private pFechaComprobante As Date
    Private pPeriodoLibro As Long
    Private pFactorMonto As Long
    Private pFactorMontoProyectado As Long
    Private pFactorInventario As Long
    Private pFactorInventarioProyectado As Long
    Private pGlosa As String
    Private pComentario As String
    Private pPorcentajeAsignado As Double
    Private pAdjuntos As Boolean
    Private pDireccion As String
    Private pCiudad As String
    Private pcomuna As String
    Private pEstadoDir As String
    Private ppais As String
    Private pContacto As String
    Private pFechaModif As Date
    Private pFechaUModif As Date
    Private pUsuarioModif As String
    Private pUsuario As String
    Private pDrCondPago As Double
    Private pPorcDr1 As Double
    Private pPorcDr2 As Double
    Private pPorcDr3 As Double
    Private pPorcDr4 As Double
    Private pParidadAdic As Double
    Private pcaja As String
    Private pCajaOrigen As String
    Private pIdMovCaja As Double
    Private pPagoDocto As Double
    Private pDonacion As Double
    Private pSysStamp As String
    Private pFormulaIntcompuesto As String
    Private pStrConexion As String
    ''' <summary>
    ''' The ConexionGL property stores and returns this reference as given. The accessors never
    ''' open, close or dispose the connection, so its lifetime belongs to whoever assigns it.
    ''' </summary>
    Private pConexionGL As SqlClient.SqlConnection
    Private pBNuevo As Boolean
    Private pEsSap As Boolean
    Private pEmpresaSap As String
    ''' <summary>
    ''' These collections and DataTables are created at declaration, so they are not Nothing on a
    ''' fresh instance. Their setters replace the whole object, so a reference a caller took earlier
    ''' keeps pointing at the old object.
    ''' </summary>
    Private pProductos As New Collection
    Private pDBDetailsKitPrec As New Collection
    Private pDBDetailsKit As New Collection
    Private pDeletedProductos As New Collection
    Private pDtGrProductos As New DataTable
    ''' <summary>
    ''' Each payment group is a triplet: the live collection, a collection for deleted entries, and
    ''' a DataTable for the grid. The suffixes T and E repeat the same triplet for two more payment
    ''' groups.
    ''' </summary>
    Private pPagos As New Collection
    Private pDeletedPagos As New Collection
    Private pDtGrPagos As New DataTable
    Private pPagosT As New Collection
    Private pDeletedPagosT As New Collection
    Private pDtGrPagosT As New DataTable
    Private pPagosE As New Collection
    Private pDeletedPagosE As New Collection
    Private pDtGrPagosE As New DataTable
    Private pDtGrDocumentos As New DataTable
    Private pFormulas As New Collection
    Private pDtGrFormulas As New DataTable
    ''' <summary>
    ''' Public and created eagerly, so callers can add kit entries without first checking for
    ''' Nothing.
    ''' </summary>
    Public productosKit As New Collection
    Public SwVerificaKit As Boolean
    ''' <summary>
    ''' Three distinct status characters, '0', '1' and '2'. They are instance fields rather than
    ''' Const, so each object carries its own copy.
    ''' </summary>
    Private ReturnVac As Char = "0"c
    Private ReturnOk As Char = "1"c
    Private ReturnErr As Char = "2"c

    Public TipoProductosPrevios As String
    '-------->Variables post1

    Private pSave_TipoDocto As String
    ''' <summary>
    ''' pSave_ fields form a second copy of the header with the same names as the current-value
    ''' fields. Assigning a property does not touch them, so the two sets can diverge.
    ''' </summary>
    Private pSave_Numero As String
    Private pSave_Correlativo As Double
    Private pSave_Fecha As Date
    Private pSave_IdCtaCte As String
    Private pSave_Bodega As String
    Private pSave_CodLocal As String
    Private pSave_Comprador As String
    Private pSave_Vendedor As String
    Private pSave_CentroCosto As String
    Private pSave_FechaVcto As Date
    Private pSave_ListaPrecio As String
    Private pSave_Analisis As String
    ''' <summary>
    ''' Sixty-one saved analysis slots, pSave_Analisis plus pSave_Analisis1 to pSave_Analisis60,
    ''' matching the Def_Analisis and pAnalisis groups.
    ''' </summary>
    Private pSave_Analisis1 As String
    Private pSave_Analisis2 As String
    Private pSave_Analisis3 As String
    Private pSave_Analisis4 As String
    Private pSave_Analisis5 As String
    Private pSave_Analisis6 As String
    Private pSave_Analisis7 As String
    Private pSave_Analisis8 As String
    Private pSave_Analisis9 As String
    Private pSave_Analisis10 As String
    Private pSave_Analisis11 As String
    Private pSave_Analisis12 As String
    Private pSave_Analisis13 As String
    Private pSave_Analisis14 As String
    Private pSave_Analisis15 As String
    Private pSave_Analisis16 As String
    Private pSave_Analisis17 As String
    Private pSave_Analisis18 As String
    Private pSave_Analisis19 As String
    Private pSave_Analisis20 As String
    Private pSave_Analisis21 As String
    Private pSave_Analisis22 As String
    Private pSave_Analisis23 As String
    Private pSave_Analisis24 As String
    Private pSave_Analisis25 As String
    Private pSave_Analisis26 As String
    Private pSave_Analisis27 As String
    Private pSave_Analisis28 As String
    Private pSave_Analisis29 As String
    Private pSave_Analisis30 As String
    Private pSave_Analisis31 As String
    Private pSave_Analisis32 As String
    Private pSave_Analisis33 As String
    Private pSave_Analisis34 As String
    Private pSave_Analisis35 As String
    Private pSave_Analisis36 As String
    Private pSave_Analisis37 As String
    Private pSave_Analisis38 As String
    Private pSave_Analisis39 As String
    Private pSave_Analisis40 As String
    Private pSave_Analisis41 As String
    Private pSave_Analisis42 As String
    Private pSave_Analisis43 As String
    Private pSave_Analisis44 As String
    Private pSave_Analisis45 As String
    Private pSave_Analisis46 As String
    Private pSave_Analisis47 As String
    Private pSave_Analisis48 As String
    Private pSave_Analisis49 As String
    Private pSave_Analisis50 As String
    Private pSave_Analisis51 As String
    Private pSave_Analisis52 As String
    Private pSave_Analisis53 As String
    Private pSave_Analisis54 As String
    Private pSave_Analisis55 As String
    Private pSave_Analisis56 As String
    Private pSave_Analisis57 As String
    Private pSave_Analisis58 As String
    Private pSave_Analisis59 As String
    Private pSave_Analisis60 As String
    ''' <summary>
    ''' Thirty saved attachment fields, numbered 1 to 30.
    ''' </summary>
    Private psave_AdjuntoCla1 As String
    Private psave_AdjuntoCla2 As String
    Private psave_AdjuntoCla3 As String
    Private psave_AdjuntoCla4 As String
    Private psave_AdjuntoCla5 As String
    Private psave_AdjuntoCla6 As String
    Private psave_AdjuntoCla7 As String
    Private psave_AdjuntoCla8 As String
    Private psave_AdjuntoCla9 As String
    Private psave_AdjuntoCla10 As String
    Private psave_AdjuntoCla11 As String
    Private psave_AdjuntoCla12 As String
    Private psave_AdjuntoCla13 As String
    Private psave_AdjuntoCla14 As String
    Private psave_AdjuntoCla15 As String
    Private psave_AdjuntoCla16 As String
    Private psave_AdjuntoCla17 As String
    Private psave_AdjuntoCla18 As String
    Private psave_AdjuntoCla19 As String
    Private psave_AdjuntoCla20 As String
    Private psave_AdjuntoCla21 As String
    Private psave_AdjuntoCla22 As String
    Private psave_AdjuntoCla23 As String
    Private psave_AdjuntoCla24 As String
    Private psave_AdjuntoCla25 As String
    Private psave_AdjuntoCla26 As String
    Private psave_AdjuntoCla27 As String
    Private psave_AdjuntoCla28 As String
    Private psave_AdjuntoCla29 As String
    Private psave_AdjuntoCla30 As String
    Private pSave_Zona As String
    Private pSave_TipoCta As String
    Private pSave_Moneda As String
    Private pSave_Paridad As Double
    Private pSave_RefTipoDocto As String
    Private pSave_RefCorrelativo As Double
    Private pSave_ReferenciaExterna As String
    Private pSave_Neto As Double
    Private pSave_SubTotal As Double
    Private pSave_Total As Double
    Private pSave_NetoIngreso As Double
    Private pSave_SubTotalIngreso As Double
    Private pSave_TotalIngreso As Double
    Private pSave_Centraliza As String
    Private pSave_Valoriza As String
    Private pSave_Costeo As String
    Private pSave_Aprobacion As String
    Private pSave_PeriodoLibro As Long
    Private pSave_FactorMonto As Long
    Private pSave_FactorMontoProyectado As Long
    Private pSave_TipoCtaCte As String
    Private pSave_Glosa As String
    Private pSave_Comentario As String
    Private pSave_Estado As String
    Private pSave_FechaEstado As Date
    Private pSave_NroMensaje As Double
    Private pSave_IdFolioSucursal As String
    Private pSave_Vigencia As String
    Private pSave_Emitido As Boolean
    Private pSave_Adjuntos As Boolean
    Private pSave_Direccion As String
    Private pSave_Ciudad As String
    Private pSave_Comuna As String
    Private pSave_EstadoDir As String
    Private pSave_Pais As String
    Private pSave_Contacto As String
    Private pSave_Caja As String
    Private pSave_IdMovCaja As String
    Private pSave_NetoBimoneda As Double
    Private pSave_SubTotalBimoneda As Double
    Private pSave_TotalBimoneda As Double
    Private pSave_ParidadBimoneda As Double

    ''' <summary>
    ''' Backs swNoValidaEnc. Its default is False until a caller sets it.
    ''' </summary>
    Private pSwNoValidaEnc As Boolean

    Public PSwSoloLecturaCtacte As Boolean
    Public AppCondPagoAutomatica As Boolean

    Private pswValidaDocto As Boolean

    Public EsFiscal As Boolean

    Public appCondPagoA As Boolean
    Public appProductoXCtaCte As Boolean
    Public ModifE As Boolean

    Public PermisoDSL As Boolean
    Public PermisoDSLDesc As Double

    Public PermisoSUPER As Boolean
    Public PermisoOK As Boolean
    Private pUsuarioAutDescuento As String

    Public swExento As Boolean

    Public ManejaProdCtacte As Boolean
    Public faltanteS As Double 'Variable con el faltante de stock 89
    Public PermisoME As Boolean

    Public TicMensaje As Boolean 'Determina que el mensaje es solo ticket

    'nuevo PosDM
    Public Tipopago As String
    Public bErrStockReal As Boolean 'Variable publica que se activa cuando se trabaja con stock real y se debe devolver la nota de venta sin poder
    'emitir FC (para poder hacer NC de la venta) post 1

    Public SysErrorCol As Integer
    Public SysErrorTable As Integer
    Public SysErrorRow As Long
    Public TD_ProdFields As String
    Public TD_ProdFieldsGr As String
    Public TD_AuxFields As String
    Public DocumentosSacadosCaja As String
    Public MsgErrorInt As String
    Public FechaDS As Boolean
    Public FechaSel As Date

    Public pClasificacion As String

    ''' <summary>
    ''' Plain pass-through to pSysStamp. It takes no validation and triggers no side effects.
    ''' </summary>
    Public Property SysStamp() As String Implements brimeMex.brimeMex.Idocumento.SysStamp
        Get
            Return pSysStamp
        End Get
        Set(ByVal value As String)
            pSysStamp = value
        End Set
    End Property

    ''' <summary>
    ''' Plain pass-through to pSwNoValidaEnc. It implements the IDocumento member of the same name.
    ''' </summary>
    Public Property swNoValidaEnc As Boolean Implements IDocumento.swNoValidaEnc
        Get
            Return pSwNoValidaEnc
        End Get
        Set(ByVal value As Boolean)
            pSwNoValidaEnc = value
        End Set
    End Property

    'IDocumento
    Public Property Empresa() As String Implements IDocumento.Empresa
        Get
            Return pEmpresa
        End Get
        Set(ByVal value As String)
            pEmpresa = value
        End Set

    End Property

    ''' <summary>
    ''' Changing the document type can trigger a reload through Set_TipoDoctoT before the new code
    ''' is stored. If that reload reports failure, the property keeps its previous value and raises
    ''' no error.
    ''' </summary>
    Public Property TipoDocto() As String Implements IDocumento.TipoDocto
        Get
            Return pTipoDocto
        End Get
        Set(ByVal value As String)
            ' The reload runs when the value differs from either the stored code or the code of
            ' the loaded CurTipoDocto. Or does not short-circuit, so both sides are always
            ' evaluated. With Option Compare Text the test is case-insensitive: if both hold "FAC"
            ' and the caller assigns "fac", no reload happens, but pTipoDocto becomes "fac".
            If value <> pTipoDocto Or value <> CurTipoDocto.TipoDocto Then
                ' Exit Property skips the assignment below, so a rejected code leaves pTipoDocto
                ' unchanged. The caller gets no exception and must read TipoDocto back to detect
                ' the rejection.
                If Not Set_TipoDoctoT(value) Then Exit Property
            End If
            pTipoDocto = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Long, a 64-bit integer, with no range check.
    ''' </summary>
    Public Property Correlativo() As Long Implements IDocumento.Correlativo
        Get
            Return pCorrelativo
        End Get
        Set(ByVal value As Long)
            pCorrelativo = value
        End Set
    End Property

    ''' <summary>
    ''' Plain setter. Unlike Moneda, assigning a parity directly does not reprice the lines.
    ''' </summary>
    Public Property Paridad() As Double Implements IDocumento.Paridad
        Get
            Return pParidad
        End Get
        Set(ByVal value As Double)
            pParidad = value
        End Set
    End Property

    ''' <summary>
    ''' Besides storing the date, the setter refreshes the base-currency and bimoneda parities for
    ''' that date through ParamG. When a currency is missing, a message box appears but the new date
    ''' is kept and no exception is raised.
    ''' </summary>
    Public Property Fecha() As Date Implements IDocumento.Fecha
        Get
            Return pFecha
        End Get
        Set(ByVal value As Date)
            ' Assigned first so that pFecha, and hence the lookups below, use the new date. A
            ' failed lookup does not roll this assignment back.
            pFecha = value

            ' The lookup uses ParamG.MonedaBase, not the document's own Moneda, together with the
            ' Paridad property.
            Dim Existe As Boolean = ParamG.Setea_Moneda(ParamComercial, ParamG.MonedaBase, pFecha, Paridad, False)
            If Existe = False Then
                ' MsgBox shows a modal dialog, so setting Fecha blocks until the user dismisses it
                ' whenever the base currency is not found.
                MsgBox("No existe Definición de Parámetros. Revise la siguiente configuración :" & vbNewLine & "Moneda base del sistema (" & ParamG.MonedaBase & ") no definida o no existe en tabla de monedas", MsgBoxStyle.Exclamation, NombreAPP)
            Else
                ' Reached only when the base currency was found. If MonedaBase is missing, the
                ' bimoneda parity is not refreshed for the new date.
                Existe = ParamG.Setea_MonedaBIM(ParamComercial, ParamG.Bimoneda, pFecha, ParidadBimoneda)
                If Existe = False Then
                    MsgBox("No existe Definición de Parámetros. Revise la siguiente configuración :" & vbNewLine & "Bimoneda del sistema (" & ParamG.Bimoneda & ") no definida o no existe en tabla de monedas", MsgBoxStyle.Exclamation, NombreAPP)
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain setter. Nothing here compares the due date with Fecha, so a due date earlier than the
    ''' document date is accepted.
    ''' </summary>
    Public Property FechaVcto() As Date Implements IDocumento.FechaVcto
        Get
            Return pFechaVcto
        End Get
        Set(ByVal value As Date)
            pFechaVcto = value
        End Set
    End Property

    Public Property FechaContab() As Date Implements IDocumento.FechaContab
        Get
            Return pFechaContab
        End Get
        Set(ByVal value As Date)
            pFechaContab = value
        End Set
    End Property

    Public Property Estado() As String Implements IDocumento.Estado
        Get
            Return pEstado
        End Get
        Set(ByVal value As String)
            pEstado = value
        End Set
    End Property

    ''' <summary>
    ''' Plain pass-through. Changing the string does not touch the connection held in pConexionGL.
    ''' </summary>
    Public Property StrConexion() As String Implements IDocumento.StrConexion
        Get
            Return pStrConexion
        End Get
        Set(ByVal value As String)
            pStrConexion = value

        End Set
    End Property

    Public Property ConexionGL() As SqlClient.SqlConnection Implements IDocumento.ConexionGL
        Get
            Return pConexionGL

        End Get
        Set(value As SqlClient.SqlConnection)
            pConexionGL = value
        End Set
    End Property

    ''' <summary>
    ''' Plain flag with no side effects when set.
    ''' </summary>
    Public Property BNuevo() As Boolean Implements IDocumento.BNuevo
        Get
            Return pBNuevo
        End Get
        Set(ByVal value As Boolean)
            pBNuevo = value
        End Set

    End Property

    ''' <summary>
    ''' The setter replaces the collection reference rather than copying items, so the document and
    ''' the caller share one Collection object afterwards.
    ''' </summary>
    Public Property Productos() As Collection Implements IDocumento.Productos
        Get
            Return pProductos
        End Get
        Set(ByVal value As Collection)
            pProductos = value
        End Set
    End Property

    ''' <summary>
    ''' A separate collection from Productos. Assigning either one does not affect the other.
    ''' </summary>
    Public Property DeletedProductos() As Collection Implements IDocumento.DeletedProductos
        Get
            Return pDeletedProductos
        End Get
        Set(ByVal value As Collection)
            pDeletedProductos = value
        End Set

    End Property

    Public Property DtGrProductos() As DataTable Implements brimeMex.brimeMex.Idocumento.DtGrProductos
        Get
            Return pDtGrProductos
        End Get
        Set(ByVal value As DataTable)
            pDtGrProductos = value
        End Set
    End Property

    'Productos aplicados a formula
    Public Property DtGrFormulas() As DataTable Implements IDocumento.DtGrFormulas
        Get
            Return pDtGrFormulas
        End Get
        Set(ByVal value As DataTable)
            pDtGrFormulas = value
        End Set
    End Property

    Public Property Formulas() As Collection Implements IDocumento.Formulas
        Get
            Return pFormulas
        End Get
        Set(ByVal value As Collection)
            pFormulas = value
        End Set

    End Property

    Public Property Cliente() As String Implements IDocumento.Cliente
        Get
            Return pCliente
        End Get
        Set(ByVal value As String)
            pCliente = value
        End Set
    End Property

    Public Property Proveedor() As String Implements IDocumento.Proveedor
        Get
            Return pProveedor
        End Get
        Set(ByVal value As String)
            pProveedor = value
        End Set

    End Property

    ''' <summary>
    ''' When swValidaDocto is True, the value is stored with no lookup and no repricing. Otherwise a
    ''' changed code is checked through ParamG.Setea_Moneda for the current Fecha. It is rejected
    ''' with a message when invalid, and triggers Update_Precio when valid.
    ''' </summary>
    Public Property Moneda() As String Implements IDocumento.Moneda
        Get

            Return pMoneda
        End Get
        Set(ByVal value As String)
            If swValidaDocto Then
                pMoneda = value
            Else
                ' Reassigning the current code does nothing. Under Option Compare Text, "usd"
                ' equals "USD", so changing only the case skips both the lookup and the repricing.
                If pMoneda <> value Then
                    ' Uses the Fecha property, so the date must be set before the currency for the
                    ' parity to match the document date.
                    If Not ParamG.Setea_Moneda(ParamComercial, value, Fecha, Paridad, False) Then
                        MsgBox("Moneda inválida", MsgBoxStyle.Exclamation, NombreAPP)
                        ' Leaves the previous currency in place, and Update_Precio is not called.
                        Exit Property
                    End If

                    ' Stored before Update_Precio runs, so the repricing sees the new currency.
                    pMoneda = value
                    Update_Precio(True, False, False, False)

                End If

            End If


        End Set
    End Property

    Public Property Numero() As String Implements IDocumento.Numero
        Get
            Return pNumero
        End Get
        Set(ByVal value As String)
            pNumero = value
        End Set
    End Property

    Public Property Vendedor() As String Implements IDocumento.Vendedor
        Get
            Return pVendedor
        End Get
        Set(ByVal value As String)
            pVendedor = value
        End Set

    End Property
    'Datos generales de la collecction vigencia

    Private pColVigencia As New Collection

    ''' <summary>
    ''' Backed by pColVigencia, created on the line above, so it is not Nothing until a caller
    ''' assigns another collection.
    ''' </summary>
    Public Property CollVigencia() As Collection Implements Idocumento.CollVigencia
        Get
            Return pColVigencia
        End Get
        Set(ByVal value As Collection)
            pColVigencia = value
        End Set
    End Property

    '-------------------------------------------------------------------------
    'Variables auxiliares
    '-------------------------------------------------------------------------
    Private pVarsvigF As Object
    Private pVarsvigP As Object
    Private pFormulaVig As String

    Private pTasaAcum As Double
    Private pAprueba_P As Boolean
    Private pUsuarioAprueb As String
    Private pFechaAprueb As Date
    Private pComprador As String


    ''' <summary>
    ''' ChangeValue and ValidaDatosForm use the delegate types ChangeValueEventHandler and
    ''' ValidaDatosFormEventHandler. Handlers attach through AddHandler or a WithEvents variable.
    ''' </summary>
    Public Event ChangeValue As ChangeValueEventHandler
    Public Event ValidaDatosForm As ValidaDatosFormEventHandler
End Class
End Namespace
