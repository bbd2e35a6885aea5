Imports brimeMex.brimeMex
Namespace elvavelBLPOSCore
''' <summary>
''' Property bag for one product. Every setter stores the value as given, with no range or null
''' checks, so callers are responsible for validation.
''' </summary>
Public Class elvavelProductos
  Implements IProductosLD

  ''' <summary>
  ''' String fields start as Nothing, not as an empty string. Check for Nothing before calling
  ''' string methods on any text property that may not have been set.
  ''' </summary>
  Private pProd_Producto As String
  ''' <summary>
  ''' Prod_Descripcion and the other String fields keep the reference the setter received. .NET
  ''' strings are immutable, so nothing a caller does to its own variable afterwards can change what
  ''' is stored here.
  ''' </summary>
  Private pProd_Descripcion As String
  Private pProd_Unidad As String
  Private pProd_UnidadAlt As String
  ''' <summary>
  ''' There is no range check here, so a negative or very large decimal count is stored as given.
  ''' </summary>
  Private pProd_Decimales As Integer
  ''' <summary>
  ''' Kept apart from pProd_Decimales. Setting either decimal count never changes the other, so a
  ''' product may carry two different precisions.
  ''' </summary>
  Private pProd_DecimalesAlt As Integer
  ''' <summary>
  ''' Reads as 0.0 until set. Nothing in this class links it to the Prod_Factor slots or to
  ''' pProd_FACTORUB, so the three values can disagree.
  ''' </summary>
  Private pProd_FactorAlt As Double
  ''' <summary>
  ''' The standard, current and warehouse costs are three separate Doubles, each 0.0 until set.
  ''' Storing one never recomputes the others.
  ''' </summary>
  Private pProd_CostoEstandar As Double
  Private pProd_Costo As Double
  Private pProd_CostoBodega As Double
  ''' <summary>
  ''' The sale price is not derived from any cost or list price field, so after a cost changes it
  ''' keeps whatever value was last assigned.
  ''' </summary>
  Private pProd_PrecioVenta As Double
  ''' <summary>
  ''' Every Boolean flag here defaults to False. A product built with New and never filled in
  ''' reports each of them as False.
  ''' </summary>
  Private pProd_Serie As Boolean
  Private pProd_Lote As Boolean
  Private pProd_Bodega As Boolean
  Private pProd_Ubicacion As Boolean
  Private pProd_FechaVcto As Boolean
  Private pProd_ValidaStock As Boolean
  ''' <summary>
  ''' The list price fields start at 0.0. A price of 0 that was really loaded looks the same as one
  ''' that was never set.
  ''' </summary>
  Private pProd_LPPrecio As Double
  Private pProd_LPPrecioVol As Double
  ''' <summary>
  ''' Typed as Double, so its default is 0.0 and not Nothing. Reading Prod_PrecioOferta before any
  ''' set yields a boxed 0.
  ''' </summary>
  Private pProd_PrecioOferta As Double
  Private pProd_LPMoneda As String
  ''' <summary>
  ''' Int64 and Long are the same type, so Prod_LPId matches this field without any conversion.
  ''' </summary>
  Private pProd_LPId As Int64
  ''' <summary>
  ''' Kept apart from the numbered limits below. Setting this value never changes any of them, nor
  ''' do they change it.
  ''' </summary>
  Private pProd_LPMaxDesc As Double
  ''' <summary>
  ''' Each numbered limit is its own field with its own property. No array or index joins them, so
  ''' code that needs limit n has to pick the matching property by name.
  ''' </summary>
  Private pProd_LPMaxDesc1 As Double 'como el nombre lo indica es el maximo descuento permitido, lp1-lp5
  Private pProd_LPMaxDesc2 As Double
  Private pProd_LPMaxDesc3 As Double
  Private pProd_LPMaxDesc4 As Double
  Private pProd_LPMaxDesc5 As Double
  ''' <summary>
  ''' Like the other list price Doubles, it is stored without checks, so a negative interval or
  ''' percentage is kept as given.
  ''' </summary>
  Private pProd_LPPrecioI As Double
  Private pProd_LpIntervalo As Double
  Private pProd_LPPorcInt As Double
  Private pProd_LPCantVol As Double
  ''' <summary>
  ''' The volume type is free text. No value is checked against a fixed set, and it stays Nothing
  ''' until assigned.
  ''' </summary>
  Private pProd_LPTipoVol As String
  Private pProd_LPValorVol As Double
  Private pProd_LpPorcAsignado As Double
  Private pProd_KVirtual As Boolean
  ''' <summary>
  ''' Declared as Object, so it can hold the array built in New or anything a caller assigns later.
  ''' Code that indexes it relies on it still being an array.
  ''' </summary>
  Private pProd_Factor As Object
  ''' <summary>
  ''' Holds a value of any type. A value type such as an Integer is boxed when stored and must be
  ''' converted back by the reader.
  ''' </summary>
  Private pProd_Aux As Object
  Private pProd_Valor As Object
  Private pProd_TipoProducto As String
  Private pProd_UnidadCB As String
  ''' <summary>
  ''' Kept as text, while the other factor fields are Double. Nothing in this class converts it.
  ''' </summary>
  Private pProd_FACTORUB As String
  Private pProd_MascaraSerie As String
  ''' <summary>
  ''' Separate from pProd_LPPrecio. Loading one price never fills in the other.
  ''' </summary>
  Private pProd_PrecioListaP As Double
  Private pProd_DoctoOrigenVal As Boolean
  ''' <summary>
  ''' The previous-offer flag and pProd_IsOferta are independent, so both, either or neither can be
  ''' True at once.
  ''' </summary>
  Private pProd_EsOfertaPrevia As Boolean
  Private pProd_IsOferta As Boolean
  Private pProd_IsUFAPrec As Boolean
  Private pProd_Costeable As Boolean
  ''' <summary>
  ''' Not computed from pProd_LpPorcAsignado. For example, setting the percentage to 10 leaves this
  ''' amount at whatever it already held.
  ''' </summary>
  Private pProd_MontoAsignado As Double
  ''' <summary>
  ''' Until it is assigned, this holds Date.MinValue, the default for Date, so an unset date reads
  ''' as that value.
  ''' </summary>
  Private pProd_FechaVigenciaLp As Date
  ''' <summary>
  ''' A Double, so a fractional minimum such as 2.5 is kept as is. It reads as 0.0 until set.
  ''' </summary>
  Private pprod_stockminimo As Double
  Private pProd_codbarra As String
  ''' <summary>
  ''' The two tramo type strings are stored independently, and setting one never copies into the
  ''' other.
  ''' </summary>
  Private pProd_TipoTramo As String
  Private pProd_TipoTramoDif As String

  Public Property Prod_Aux() As Object Implements IProductosLD.Prod_Aux
    Get
      ' Returns the stored reference. If a caller stored a mutable object, later changes made
      ' through that object show up here.
      Return pProd_Aux
    End Get
    Set(ByVal value As Object)
      pProd_Aux = value
    End Set
  End Property

  Public Property Prod_Bodega() As Boolean Implements IProductosLD.Prod_Bodega
    Get
      Return pProd_Bodega
    End Get
    Set(ByVal value As Boolean)
      pProd_Bodega = value
    End Set
  End Property

  Public Property Prod_Costeable() As Boolean Implements IProductosLD.Prod_Costeable
    Get
      Return pProd_Costeable
    End Get
    Set(ByVal value As Boolean)
      pProd_Costeable = value
    End Set
  End Property

  Public Property Prod_Costo() As Double Implements IProductosLD.Prod_Costo
    Get
      Return pProd_Costo
    End Get
    Set(ByVal value As Double)
      pProd_Costo = value
    End Set
  End Property

  Public Property Prod_CostoBodega() As Double Implements IProductosLD.Prod_CostoBodega
    Get
      Return pProd_CostoBodega
    End Get
    Set(ByVal value As Double)
      pProd_CostoBodega = value
    End Set
  End Property

  Public Property Prod_CostoEstandar() As Double Implements IProductosLD.Prod_CostoEstandar
    Get
      Return pProd_CostoEstandar
    End Get
    Set(ByVal value As Double)
      pProd_CostoEstandar = value
    End Set
  End Property

  Public Property Prod_Decimales() As Integer Implements IProductosLD.Prod_Decimales
    Get
      Return pProd_Decimales
    End Get
    Set(ByVal value As Integer)
      pProd_Decimales = value
    End Set
  End Property

  Public Property Prod_DecimalesAlt() As Integer Implements IProductosLD.Prod_DecimalesAlt
    Get
      Return pProd_DecimalesAlt
    End Get
    Set(ByVal value As Integer)
      pProd_DecimalesAlt = value
    End Set
  End Property

  Public Property Prod_Descripcion() As String Implements IProductosLD.Prod_Descripcion
    Get
      Return pProd_Descripcion
    End Get
    Set(ByVal value As String)
      pProd_Descripcion = value
    End Set
  End Property

  Public Property Prod_DoctoOrigenVal() As Boolean Implements IProductosLD.Prod_DoctoOrigenVal
    Get
      Return pProd_DoctoOrigenVal
    End Get
    Set(ByVal value As Boolean)
      pProd_DoctoOrigenVal = value
    End Set
  End Property

  Public Property Prod_EsOfertaPrevia() As Boolean Implements IProductosLD.Prod_EsOfertaPrevia
    Get
      Return pProd_EsOfertaPrevia
    End Get
    Set(ByVal value As Boolean)
      pProd_EsOfertaPrevia = value
    End Set
  End Property

  Public Property Prod_Factor() As Object Implements IProductosLD.Prod_Factor
    Get
      ' Returns the stored array itself, so a caller that writes into it changes this product's
      ' factors.
      Return pProd_Factor
    End Get
    Set(ByVal value As Object)
      ' Replaces the reference outright. The 21-slot array from New is no longer reached through
      ' this product once another value is assigned.
      pProd_Factor = value
    End Set
  End Property

  Public Property Prod_FactorAlt() As Double Implements IProductosLD.Prod_FactorAlt
    Get
      Return pProd_FactorAlt
    End Get
    Set(ByVal value As Double)
      pProd_FactorAlt = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the text exactly as stored. A caller that needs a number must convert it itself, and
  ''' text that is not numeric will fail that conversion.
  ''' </summary>
  Public Property Prod_FACTORUB() As String Implements IProductosLD.Prod_FACTORUB
    Get
      Return pProd_FACTORUB
    End Get
    Set(ByVal value As String)
      pProd_FACTORUB = value
    End Set
  End Property

  Public Property Prod_FechaVcto() As Boolean Implements IProductosLD.Prod_FechaVcto
    Get
      Return pProd_FechaVcto
    End Get
    Set(ByVal value As Boolean)
      pProd_FechaVcto = value
    End Set
  End Property

  Public Property Prod_FechaVigenciaLp() As Date Implements IProductosLD.Prod_FechaVigenciaLp
    Get
      Return pProd_FechaVigenciaLp
    End Get
    Set(ByVal value As Date)
      ' Stores the full Date, including any time part. A comparison against a date with no time
      ' can therefore differ by the time of day.
      pProd_FechaVigenciaLp = value
    End Set
  End Property

  Public Property Prod_IsOferta() As Boolean Implements IProductosLD.Prod_IsOferta
    Get
      Return pProd_IsOferta
    End Get
    Set(ByVal value As Boolean)
      pProd_IsOferta = value
    End Set
  End Property

  Public Property Prod_IsUFAPrec() As Boolean Implements IProductosLD.Prod_IsUFAPrec
    Get
      Return pProd_IsUFAPrec
    End Get
    Set(ByVal value As Boolean)
      pProd_IsUFAPrec = value
    End Set
  End Property

  Public Property Prod_KVirtual() As Boolean Implements IProductosLD.Prod_KVirtual
    Get
      Return pProd_KVirtual
    End Get
    Set(ByVal value As Boolean)
      pProd_KVirtual = value
    End Set
  End Property

  Public Property Prod_Lote() As Boolean Implements IProductosLD.Prod_Lote
    Get
      Return pProd_Lote
    End Get
    Set(ByVal value As Boolean)
      pProd_Lote = value
    End Set
  End Property

  Public Property Prod_LPCantVol() As Double Implements IProductosLD.Prod_LPCantVol
    Get
      Return pProd_LPCantVol
    End Get
    Set(ByVal value As Double)
      pProd_LPCantVol = value
    End Set
  End Property

  Public Property Prod_LPId() As Long Implements IProductosLD.Prod_LPId
    Get
      Return pProd_LPId
    End Get
    Set(ByVal value As Long)
      ' The default is 0, so an id of 0 that was actually loaded cannot be told apart from one
      ' that was never set.
      pProd_LPId = value
    End Set
  End Property

  Public Property Prod_LpIntervalo() As Double Implements IProductosLD.Prod_LpIntervalo
    Get
      Return pProd_LpIntervalo
    End Get
    Set(ByVal value As Double)
      pProd_LpIntervalo = value
    End Set
  End Property

  Public Property Prod_LPMaxDesc() As Double Implements IProductosLD.Prod_LPMaxDesc
    Get
      Return pProd_LPMaxDesc
    End Get
    Set(ByVal value As Double)
      pProd_LPMaxDesc = value
    End Set
  End Property

  Public Property Prod_LPMaxDesc1() As Double Implements IProductosLD.Prod_LPMaxDesc1
    Get
      Return pProd_LPMaxDesc1
    End Get
    Set(ByVal value As Double)
      pProd_LPMaxDesc1 = value
    End Set
  End Property

  Public Property Prod_LPMaxDesc2() As Double Implements IProductosLD.Prod_LPMaxDesc2
    Get
      Return pProd_LPMaxDesc2
    End Get
    Set(ByVal value As Double)
      pProd_LPMaxDesc2 = value
    End Set
  End Property

  Public Property Prod_LPMaxDesc3() As Double Implements IProductosLD.Prod_LPMaxDesc3
    Get
      Return pProd_LPMaxDesc3
    End Get
    Set(ByVal value As Double)
      pProd_LPMaxDesc3 = value
    End Set
  End Property

  Public Property Prod_LPMaxDesc4() As Double Implements IProductosLD.Prod_LPMaxDesc4
    Get
      Return pProd_LPMaxDesc4
    End Get
    Set(ByVal value As Double)
      pProd_LPMaxDesc4 = value
    End Set
  End Property

  Public Property Prod_LPMaxDesc5() As Double Implements IProductosLD.Prod_LPMaxDesc5
    Get
      Return pProd_LPMaxDesc5
    End Get
    Set(ByVal value As Double)
      pProd_LPMaxDesc5 = value
    End Set
  End Property

  Public Property Prod_LPMoneda() As String Implements IProductosLD.Prod_LPMoneda
    Get
      Return pProd_LPMoneda
    End Get
    Set(ByVal value As String)
      pProd_LPMoneda = value
    End Set
  End Property

  Public Property Prod_LpPorcAsignado() As Double Implements IProductosLD.Prod_LpPorcAsignado
    Get
      Return pProd_LpPorcAsignado
    End Get
    Set(ByVal value As Double)
      ' The stored percentage is not tied to Prod_MontoAsignado or to any price. Changing it
      ' triggers no recalculation.
      pProd_LpPorcAsignado = value
    End Set
  End Property

  Public Property Prod_LPPorcInt() As Double Implements IProductosLD.Prod_LPPorcInt
    Get
      Return pProd_LPPorcInt
    End Get
    Set(ByVal value As Double)
      pProd_LPPorcInt = value
    End Set
  End Property

  Public Property Prod_LPPrecio() As Double Implements IProductosLD.Prod_LPPrecio
    Get
      Return pProd_LPPrecio
    End Get
    Set(ByVal value As Double)
      pProd_LPPrecio = value
    End Set
  End Property

  Public Property Prod_LPPrecioI() As Double Implements IProductosLD.Prod_LPPrecioI
    Get
      Return pProd_LPPrecioI
    End Get
    Set(ByVal value As Double)
      pProd_LPPrecioI = value
    End Set
  End Property

  Public Property Prod_LPPrecioVol() As Double Implements IProductosLD.Prod_LPPrecioVol
    Get
      Return pProd_LPPrecioVol
    End Get
    Set(ByVal value As Double)
      pProd_LPPrecioVol = value
    End Set
  End Property

  Public Property Prod_LPTipoVol() As String Implements IProductosLD.Prod_LPTipoVol
    Get
      Return pProd_LPTipoVol
    End Get
    Set(ByVal value As String)
      pProd_LPTipoVol = value
    End Set
  End Property

  Public Property Prod_LPValorVol() As Double Implements IProductosLD.Prod_LPValorVol
    Get
      Return pProd_LPValorVol
    End Get
    Set(ByVal value As Double)
      pProd_LPValorVol = value
    End Set
  End Property

  Public Property Prod_MascaraSerie() As String Implements IProductosLD.Prod_MascaraSerie
    Get
      Return pProd_MascaraSerie
    End Get
    Set(ByVal value As String)
      pProd_MascaraSerie = value
    End Set
  End Property

  Public Property Prod_MontoAsignado() As Double Implements IProductosLD.Prod_MontoAsignado
    Get
      Return pProd_MontoAsignado
    End Get
    Set(ByVal value As Double)
      pProd_MontoAsignado = value
    End Set
  End Property

  Public Property Prod_PrecioListaP() As Double Implements IProductosLD.Prod_PrecioListaP
    Get
      Return pProd_PrecioListaP
    End Get
    Set(ByVal value As Double)
      pProd_PrecioListaP = value
    End Set
  End Property

  ''' <summary>
  ''' Exposed as Object over a Double field. The getter always returns a boxed Double, Nothing
  ''' stores 0, and a value that cannot convert to Double throws InvalidCastException.
  ''' </summary>
  Public Property Prod_PrecioOferta() As Object Implements IProductosLD.Prod_PrecioOferta
    Get
      ' The Double is boxed into a new Object on each read. Two reads are equal by value but are
      ' not the same reference when compared with Is.
      Return pProd_PrecioOferta
    End Get
    Set(ByVal value As Object)
      ' The conversion from Object to Double happens on this assignment. A String value is parsed
      ' under the current culture, so the same text can convert differently on machines with
      ' different settings.
      pProd_PrecioOferta = value
    End Set
  End Property

  Public Property Prod_PrecioVenta() As Double Implements IProductosLD.Prod_PrecioVenta
    Get
      Return pProd_PrecioVenta
    End Get
    Set(ByVal value As Double)
      pProd_PrecioVenta = value
    End Set
  End Property

  ''' <summary>
  ''' Independent of Prod_MascaraSerie. Turning this flag on neither requires a mask nor sets one.
  ''' </summary>
  Public Property Prod_Serie() As Boolean Implements IProductosLD.Prod_Serie
    Get
      Return pProd_Serie
    End Get
    Set(ByVal value As Boolean)
      pProd_Serie = value
    End Set
  End Property

  ''' <summary>
  ''' Visual Basic names are case-insensitive, so the lowercase spellings here and in pProd_codbarra
  ''' bind to the same members whatever casing callers use.
  ''' </summary>
  Public Property prod_stockminimo() As Double Implements IProductosLD.prod_stockminimo
    Get
      Return pprod_stockminimo
    End Get
    Set(ByVal value As Double)
      pprod_stockminimo = value
    End Set
  End Property

  Public Property Prod_TipoProducto() As String Implements IProductosLD.Prod_TipoProducto
    Get
      Return pProd_TipoProducto
    End Get
    Set(ByVal value As String)
      pProd_TipoProducto = value
    End Set
  End Property

  Public Property Prod_Ubicacion() As Boolean Implements IProductosLD.Prod_Ubicacion
    Get
      Return pProd_Ubicacion
    End Get
    Set(ByVal value As Boolean)
      pProd_Ubicacion = value
    End Set
  End Property

  ''' <summary>
  ''' Prod_Unidad, Prod_UnidadAlt and Prod_UnidadCB are three unrelated strings. No unit conversion
  ''' happens here, and Prod_FactorAlt is never consulted.
  ''' </summary>
  Public Property Prod_Unidad() As String Implements IProductosLD.Prod_Unidad
    Get
      Return pProd_Unidad
    End Get
    Set(ByVal value As String)
      pProd_Unidad = value
    End Set
  End Property

  Public Property Prod_UnidadAlt() As String Implements IProductosLD.Prod_UnidadAlt
    Get
      Return pProd_UnidadAlt
    End Get
    Set(ByVal value As String)
      pProd_UnidadAlt = value
    End Set
  End Property

  Public Property Prod_UnidadCB() As String Implements IProductosLD.Prod_UnidadCB
    Get
      Return pProd_UnidadCB
    End Get
    Set(ByVal value As String)
      pProd_UnidadCB = value
    End Set
  End Property

  ''' <summary>
  ''' Stored without reference to prod_stockminimo. The flag can be True while the minimum is still
  ''' 0.
  ''' </summary>
  Public Property Prod_ValidaStock() As Boolean Implements IProductosLD.Prod_ValidaStock
    Get
      Return pProd_ValidaStock
    End Get
    Set(ByVal value As Boolean)
      pProd_ValidaStock = value
    End Set
  End Property

  ''' <summary>
  ''' Like Prod_Aux, this accepts a value of any type and performs no checks.
  ''' </summary>
  Public Property Prod_Valor() As Object Implements IProductosLD.Prod_Valor
    Get
      Return pProd_Valor
    End Get
    Set(ByVal value As Object)
      pProd_Valor = value
    End Set
  End Property
  ''' <summary>
  ''' Independent of Prod_Producto. Setting a barcode neither looks up nor changes the product code,
  ''' and several products may hold the same barcode.
  ''' </summary>
  Public Property Prod_Codbarra() As String Implements IProductosLD.Prod_Codbarra
    Get
      Return pProd_codbarra
    End Get
    Set(ByVal value As String)
      pProd_codbarra = value
    End Set
  End Property

  ''' <summary>
  ''' The code is stored without trimming or case folding, so " ABC" and "abc" are kept as distinct
  ''' values.
  ''' </summary>
  Public Property Prod_Producto() As String Implements IProductosLD.Prod_Producto
    Get
      Return pProd_Producto
    End Get
    Set(ByVal value As String)
      pProd_Producto = value
    End Set
  End Property

  Public Property Prod_TipoTramo() As String Implements IProductosLD.Prod_TipoTramo
    Get
      Return pProd_TipoTramo
    End Get
    Set(ByVal value As String)
      pProd_TipoTramo = value
    End Set
  End Property

  Public Property Prod_TipoTramoDif() As String Implements IProductosLD.Prod_TipoTramoDif
    Get
      Return pProd_TipoTramoDif
    End Get
    Set(ByVal value As String)
      pProd_TipoTramoDif = value
    End Set
  End Property
  ''' <summary>
  ''' After construction Prod_Factor is never Nothing, unless a caller sets it to Nothing.
  ''' </summary>
  Sub New()
    ' An upper bound of 20 gives 21 slots, indices 0 to 20, all Nothing until they are filled.
    Dim i(20) As Object
    ' Assigns through the Prod_Factor setter. The getter then returns this same array object, and
    ' writes into its slots persist on the product.
    Prod_Factor = i
  End Sub
End Class
End Namespace
