' Declares the product data that IDocumentoD holds in DefProd. Its Boolean flags Prod_Serie,
' Prod_Lote, Prod_Bodega, Prod_Ubicacion and Prod_FechaVcto share names with IDocumentoD's Serie,
' Lote, Bodega, Ubicacion and FechaVcto fields and with ITipoDocumento's Prod-prefixed flags.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class brimeMex
    Public Interface IProductosLD
        Property Prod_Producto As String
        Property Prod_Descripcion As String
        ''' <summary>
        ''' Prod_Unidad and Prod_UnidadAlt each pair with a decimals count, Prod_Decimales and
        ''' Prod_DecimalesAlt, while Prod_FactorAlt is a Double.
        ''' </summary>
        Property Prod_Unidad As String
        Property Prod_UnidadAlt As String
        Property Prod_Decimales As Integer
        Property Prod_DecimalesAlt As Integer
        Property Prod_FactorAlt As Double
        Property Prod_CostoEstandar As Double
        Property Prod_Costo As Double
        Property Prod_CostoBodega As Double
        Property Prod_PrecioVenta As Double
        Property Prod_Serie As Boolean
        Property Prod_Lote As Boolean
        Property Prod_Bodega As Boolean
        Property Prod_Ubicacion As Boolean
        Property Prod_FechaVcto As Boolean
        Property Prod_ValidaStock As Boolean
        Property Prod_LPPrecio As Double
        Property Prod_LPPrecioVol As Double
        ''' <summary>
        ''' Prod_PrecioOferta is an Object, unlike the Double prices around it, so under Option
        ''' Strict Off it binds late and may hold Nothing.
        ''' </summary>
        Property Prod_PrecioOferta As Object
        Property Prod_LPMoneda As String
        Property Prod_LPId As Long
        ''' <summary>
        ''' Prod_LPMaxDesc through Prod_LPMaxDesc5 are six values, the same count as PorcentajeDR
        ''' through PorcentajeDR5 in IDocumentoD.
        ''' </summary>
        Property Prod_LPMaxDesc As Double
        Property Prod_LPMaxDesc1 As Double
        Property Prod_LPMaxDesc2 As Double
        Property Prod_LPMaxDesc3 As Double
        Property Prod_LPMaxDesc4 As Double
        Property Prod_LPMaxDesc5 As Double
        Property Prod_LPPrecioI As Double
        Property Prod_LpIntervalo As Double
        Property Prod_LPPorcInt As Double
        Property Prod_LPCantVol As Double
        Property Prod_LPTipoVol As String
        Property Prod_LPValorVol As Double
        Property Prod_LpPorcAsignado As Double
        Property Prod_KVirtual As Boolean
        ''' <summary>
        ''' Prod_Factor, Prod_Aux and Prod_Valor are Objects, matching the Object-typed Factor,
        ''' Aux_Valor and Valor of IDocumentoD.
        ''' </summary>
        Property Prod_Factor As Object
        Property Prod_Aux As Object
        Property Prod_Valor As Object
        Property Prod_TipoProducto As String
        Property Prod_UnidadCB As String
        ''' <summary>
        ''' Prod_FACTORUB is a String, not a number like Prod_FactorAlt.
        ''' </summary>
        Property Prod_FACTORUB As String
        Property Prod_MascaraSerie As String
        Property Prod_PrecioListaP As Double
        Property Prod_DoctoOrigenVal As Boolean
        Property Prod_EsOfertaPrevia As Boolean
        Property Prod_IsOferta As Boolean
        Property Prod_IsUFAPrec As Boolean
        Property Prod_Costeable As Boolean
        Property Prod_MontoAsignado As Double
        Property Prod_FechaVigenciaLp As Date
        Property prod_stockminimo As Double
        Property Prod_Codbarra As String
        Property Prod_TipoTramo As String
        Property Prod_TipoTramoDif As String
    End Interface
End Class
