' Holds the state of one document detail line and exposes it through properties of the IDocumentoD
' interface. The values are kept in private fields for the entered (Ingreso) amounts, the
' local-currency amounts and the bimoneda amounts, along with discount/surcharge slots,
' origin-document links and twenty analysis strings. DefProd and SecuenciaKit convert the value
' implicitly, and only the Bodega and CantidadIngreso setters do more than store it.
' CantidadIngreso validates the entered quantity, may reprice the line, reloads taxes and
' recalculates through Calc_Update. It sets swValidaProd around that call, and both setters then
' only store their value. Option Compare Text makes string tests such as TipoCod = "CodBarra"
' case-insensitive, and Option Strict Off allows the late-bound Object fields and string-to-number
' conversions used below.
Option Compare Text
Option Strict Off
Option Explicit On
Imports welreLix.ElvavelGeneral

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumentoD
    Implements brimeMex.brimeMex.IDocumentoD



    ''' <summary>
    ''' Helper instance created with each detail; CantidadIngreso uses its RoundB to round a
    ''' recalculated price.
    ''' </summary>
    Public FuncGeneral As New ElvavelGeneral

    ''' <summary>
    ''' Product definition behind DefProd, created with the line so DefProd does not return Nothing
    ''' unless the setter later stores Nothing. CantidadIngreso reads the units, decimals, factors,
    ''' prices and offer flags from it.
    ''' </summary>
    Public pDefProd As New elvavelProductos



    ''' <summary>
    ''' Declared As Object, so any member access on it is resolved late, at run time.
    ''' </summary>
    Public TabRecetas As Object
    ''' <summary>
    ''' Backing field of ProductosKit; it holds whatever Collection reference the setter receives.
    ''' </summary>
    Public pproductosKit As Collection
    Private Const MAXCANTIDAD As Double = 9999999999.0#
    Private ValVencto As String



    Private pIndicadorImpuesto As String
    ''' <summary>
    ''' No type is given, so under Option Strict Off this field is an Object and VImpuesto can hold
    ''' any value.
    ''' </summary>
    Private pVimpuesto

    '// Propiedades del detalle (ingreso)
    Private pSecuencia As Long
    Private pLinea As Long

    Private pproducto As String
    Private pDescripcion As String
    Private pUnidadIngreso As String
    ''' <summary>
    ''' Quantity in the unit the user entered, written by the CantidadIngreso setter after
    ''' validation and any barcode factor.
    ''' </summary>
    Private pCantidadIngreso As Double
    ''' <summary>
    ''' Entered-unit price, passed to LPrecio_SetValues when the price list fills the line from
    ''' CantidadIngreso.
    ''' </summary>
    Private pPrecioIngreso As Double
    Private pSubTotalIngreso As Double
    Private pImpuestoIngreso As Double
    Private pNetoIngreso As Double
    Private pTotalIngreso As Double
    Private pComentario As String

    '// Sistema de moneda local
    Private pSubtotal As Double
    Private pImpuesto As Double
    Private pNeto As Double
    Private ptotal As Double
    Private pPrecioAjustado As Double
    Private pCosto As Double

    '// descuentos y recargos centralizados
    Private pOrigenIngreso As String
    Private pOrigenCodigo As String
    Private pDRGlobal As Double
    Private pDRGlobal1 As Double
    Private pDRGlobal2 As Double
    Private pDRGlobal3 As Double
    Private pDRGlobal4 As Double
    Private pDRGlobal5 As Double

    ''' <summary>
    ''' Six percentage slots, the unnumbered one and 1 to 5, that CantidadIngreso passes together to
    ''' LPrecio_SetValues for the price list to fill.
    ''' </summary>
    Private pPorcentajeDR As Double
    Private pPorcentajeDR1 As Double
    Private pPorcentajeDR2 As Double
    Private pPorcentajeDR3 As Double
    Private pPorcentajeDR4 As Double
    Private pPorcentajeDR5 As Double

    ''' <summary>
    ''' Each of the five percentage slots has a value field in local currency, in the entered
    ''' currency and in bimoneda, fifteen fields in all with matching names.
    ''' </summary>
    Private pValPorcentajeDR1 As Double
    Private pValPorcentajeDR2 As Double
    Private pValPorcentajeDR3 As Double
    Private pValPorcentajeDR4 As Double
    Private pValPorcentajeDR5 As Double
    Private pValPorcentajeDR1Ingreso As Double
    Private pValPorcentajeDR2Ingreso As Double
    Private pValPorcentajeDR3Ingreso As Double
    Private pValPorcentajeDR4Ingreso As Double
    Private pValPorcentajeDR5Ingreso As Double
    Private pValPorcentajeDR1Bimoneda As Double
    Private pValPorcentajeDR2Bimoneda As Double
    Private pValPorcentajeDR3Bimoneda As Double
    Private pValPorcentajeDR4Bimoneda As Double
    Private pValPorcentajeDR5Bimoneda As Double

    Private pDRGlobalIngreso As Double
    Private pDRGlobal1Ingreso As Double
    Private pDRGlobal2Ingreso As Double
    Private pDRGlobal3Ingreso As Double
    Private pDRGlobal4Ingreso As Double
    Private pDRGlobal5Ingreso As Double

    '// Propiedades del sistema de moneda bimoneda
    Private pPrecioBimoneda As Double
    Private pSubTotalBimoneda As Double
    Private pImpuestoBimoneda As Double
    Private pNetoBimoneda As Double
    '// descuentos y recargos centralizados
    Private pDRGlobalBimoneda As Double
    Private pDRGlobal1Bimoneda As Double
    Private pDRGlobal2Bimoneda As Double
    Private pDRGlobal3Bimoneda As Double
    Private pDRGlobal4Bimoneda As Double
    Private pDRGlobal5Bimoneda As Double
    Private pTotalBimoneda As Double

    '// Propiedades del detalle de cuadratura
    Private pSerie As String
    Private pLote As String
    Private pFechaVcto As Date
    Private pFechaEntrega As Date
    Private pCentroCosto As String

    Private pBodega As String
    Private pUbicacion As String

    Private pTipodoctoOrigen As String
    ''' <summary>
    ''' Stored as Double even though it names a correlative of the origin document.
    ''' </summary>
    Private pCorrelativoOrigen As Double
    Private pSecuenciaOrigen As Long
    Private pNumeroOrigen As String
    Private pLineaOrigen As Long
    Private pSaldoOrigen As Double
    Private pSaldoOrigenReal As Double
    Private pSerieOrigen As String
    Private pLoteOrigen As String
    Private pFechaVctoOrigen As Date
    Private pFechaOrigen As Date
    Private pFechaVctorigenD As Date

    '// Propiedades de la cuenta
    Private pCuenta As String
    '// Propiedades de la asignación unívoca
    Private pCantidadAsignada As Double

    ''' <summary>
    ''' Whole-number factors, stored as Long, so any fraction assigned to them is rounded on
    ''' conversion.
    ''' </summary>
    Private pFactorInventario As Long
    Private pFactorInvProyectado As Long

    Private pFecha As Date
    ''' <summary>
    ''' Both fields are untyped and therefore Object, backing Aux_Valor and the value pair that has
    ''' saved copies further down.
    ''' </summary>
    Private pAux_Valor
    Private pValor

    Private pHavePost As Boolean
    Private pFactorOrigen As Integer

    ''' <summary>
    ''' Plain flags with public properties; nothing in these properties reads them.
    ''' </summary>
    Private pDetalleSimple As Boolean
    Private pConservaValores As Boolean

    ''' <summary>
    ''' Kept beside the document type's UniMedDynamic settings, which CantidadIngreso consults when
    ''' it chooses how to price an alternate unit.
    ''' </summary>
    Private pUniMedDynamic As Double
    Private pUniMedDynamicUm As String

    Private pProdAlias As String
    Private pSeriePrint As String
    Private pAgrupaSerie As Boolean


    'propiedades analisis
    ' arreglo -> aAnalisis
    'pProdVistaDetalle -> utilizada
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


    'Protiedades para anallof

    Private pSave_Aux_Valor, pSave_Valor
    ''' <summary>
    ''' Stock threshold as a Double.
    ''' </summary>
    Private pstockminimo As Double


    ''' <summary>
    ''' Saved copies of location, due date and delivery date, each with a property so the current
    ''' values can be kept and compared or restored.
    ''' </summary>
    Private pSave_Ubicacion As String
    Private pSave_FechaVcto As Date
    Private pSave_fechaentrega As Date

    Private pTipoCod As String
    ''' <summary>
    ''' Kept as text while the SecuenciaKit property is Long, so each get and set converts between
    ''' string and number.
    ''' </summary>
    Private pSecuenciaKit As String


    ''' <summary>
    ''' Consecutive indexes 0 to 6, one for each of product, description, unit, quantity, price,
    ''' first discount percentage and total.
    ''' </summary>
    Public Const fhc_Producto As Integer = 0
    Public Const fhc_Descripcion As Integer = 1
    Public Const fhc_Unidad As Integer = 2
    Public Const fhc_Cantidad As Integer = 3
    Public Const fhc_Precio As Integer = 4
    Public Const fhc_PorcentajeDr1 As Integer = 5
    Public Const fhc_Total As Integer = 6

    ''' <summary>
    ''' Three one-character codes, "0", "1" and "2", as Char values.
    ''' </summary>
    Private ReturnVac As Char = "0"c
    Private ReturnOk As Char = "1"c
    Private ReturnErr As Char = "2"c

    ''' <summary>
    ''' Public product reference separate from pDefProd; nothing in these properties reads it.
    ''' </summary>
    Public ElvavelProducto2 As elvavelProductos
    Private pBnuevo As Boolean
    ''' <summary>
    ''' Public flags and message text that callers can set and read directly, with no property
    ''' logic.
    ''' </summary>
    Public deleted As Boolean
    Public MsgErrorInt As String

    ''' <summary>
    ''' The Save_ properties only store and return their saved copy; keeping them in step with the
    ''' live values is up to the caller.
    ''' </summary>
    Public Property Save_FechaVcto() As Date Implements brimeMex.brimeMex.IDocumentoD.Save_FechaVcto
        Get
            Return pSave_FechaVcto
        End Get
        Set(ByVal Value As Date)
            pSave_FechaVcto = Value
        End Set
    End Property

    Public Property Save_Ubicacion() As String Implements brimeMex.brimeMex.IDocumentoD.Save_Ubicacion
        Get
            Return pSave_Ubicacion
        End Get
        Set(ByVal Value As String)
            pSave_Ubicacion = Value
        End Set
    End Property

    Public Property Save_fechaentrega() As Date Implements brimeMex.brimeMex.IDocumentoD.Save_fechaentrega
        Get
            Return pSave_fechaentrega
        End Get
        Set(ByVal Value As Date)
            pSave_fechaentrega = Value
        End Set
    End Property

    ''' <summary>
    ''' Collection is a reference type, so the getter returns the same object the setter stored, and
    ''' changes made through it are seen by every holder.
    ''' </summary>
    Public Property ProductosKit() As Collection Implements brimeMex.brimeMex.IDocumentoD.ProductosKit
        Get
            Return pproductosKit
        End Get
        Set(ByVal Value As Collection)
            pproductosKit = Value
        End Set
    End Property

    ''' <summary>
    ''' The Long is turned into text on set and back into a number on get through the string field
    ''' pSecuenciaKit.
    ''' </summary>
    Public Property SecuenciaKit() As Long Implements brimeMex.brimeMex.IDocumentoD.SecuenciaKit
        Get
            Return pSecuenciaKit
        End Get
        Set(ByVal Value As Long)
            pSecuenciaKit = Value
        End Set
    End Property

    Public Property TipoCod() As String Implements brimeMex.brimeMex.IDocumentoD.TipoCod
        'DataType="Char" Size="50"
        Get
            Return pTipoCod
        End Get
        Set(ByVal Value As String)
            pTipoCod = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the same elvavelProductos instance that CantidadIngreso reads its product
    ''' data from.
    ''' </summary>
    Public Property DefProd() As brimeMex.brimeMex.IProductosLD Implements brimeMex.brimeMex.IDocumentoD.DefProd
        Get
            Return pDefProd
        End Get
        Set(ByVal Value As brimeMex.brimeMex.IProductosLD)
            ' Option Strict Off lets the interface value be cast to elvavelProductos at run time.
            ' An object of any other class raises an invalid cast error here.
            pDefProd = Value
        End Set
    End Property

    Public Property bnuevo() As Boolean Implements brimeMex.brimeMex.IDocumentoD.bnuevo
        Get
            Return pBnuevo
        End Get
        Set(ByVal Value As Boolean)
            pBnuevo = Value
        End Set
    End Property

    Public Property Descripcion() As String Implements brimeMex.brimeMex.IDocumentoD.Descripcion
        'DataType="Long" Size="255"
        Get
            Return pDescripcion
        End Get
        Set(ByVal Value As String)
            pDescripcion = Value
        End Set
    End Property

    Public Property Linea() As Long Implements brimeMex.brimeMex.IDocumentoD.Linea
        'SortOrder="16374" DataType="Numeric" Mask="0" Decimals="0" Size="0"
        Get
            Return pLinea
        End Get
        Set(ByVal Value As Long)
            pLinea = Value
        End Set
    End Property

    Public Property ImpuestoIngreso() As Double Implements brimeMex.brimeMex.IDocumentoD.ImpuestoIngreso
        'SortOrder="16412" DataType="Numeric" Mask="0" Decimals="2" Size="0"
        Get
            Return pImpuestoIngreso
        End Get
        Set(ByVal Value As Double)
            pImpuestoIngreso = Value
        End Set
    End Property

    Public Property NetoIngreso() As Double Implements brimeMex.brimeMex.IDocumentoD.NetoIngreso
        'SortOrder="16414" DataType="Numeric" Mask="0" Decimals="2" Size="0"
        Get
            Return pNetoIngreso
        End Get
        Set(ByVal Value As Double)
            pNetoIngreso = Value
        End Set
    End Property

    Public Property SubTotalIngreso() As Double Implements brimeMex.brimeMex.IDocumentoD.SubTotalIngreso
        'SortOrder="16411" DataType="Numeric" Mask="0" Decimals="2" Size="0"
        Get
            Return pSubTotalIngreso
        End Get
        Set(ByVal Value As Double)
            pSubTotalIngreso = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any value because both the property and its field are Object.
    ''' </summary>
    Public Property VImpuesto() As Object Implements brimeMex.brimeMex.IDocumentoD.VImpuesto
        Get
            Return pVimpuesto
        End Get
        Set(ByVal Value As Object)

            pVimpuesto = Value

        End Set
    End Property

    Public Property AgrupaSerie() As Boolean Implements brimeMex.brimeMex.IDocumentoD.AgrupaSerie
        Get
            Return pAgrupaSerie
        End Get
        Set(ByVal Value As Boolean)
            pAgrupaSerie = Value
        End Set
    End Property

    Public Property Analisis1() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis1
        Get
            Return pAnalisis1
        End Get
        Set(ByVal Value As String)
            pAnalisis1 = Value
        End Set
    End Property

    Public Property Analisis10() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis10
        Get
            Return pAnalisis10
        End Get
        Set(ByVal Value As String)
            pAnalisis10 = Value
        End Set
    End Property

    Public Property Analisis11() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis11
        Get
            Return pAnalisis11
        End Get
        Set(ByVal Value As String)
            pAnalisis11 = Value
        End Set
    End Property

    Public Property Analisis12() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis12
        Get
            Return pAnalisis12
        End Get
        Set(ByVal Value As String)
            pAnalisis12 = Value
        End Set
    End Property

    Public Property Analisis13() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis13
        Get
            Return pAnalisis13
        End Get
        Set(ByVal Value As String)
            pAnalisis13 = Value
        End Set
    End Property

    Public Property Analisis14() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis14
        Get
            Return pAnalisis14
        End Get
        Set(ByVal Value As String)
            pAnalisis14 = Value
        End Set
    End Property

    Public Property Analisis15() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis15
        Get
            Return pAnalisis15
        End Get
        Set(ByVal Value As String)
            pAnalisis15 = Value
        End Set
    End Property

    Public Property Analisis16() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis16
        Get
            Return pAnalisis16
        End Get
        Set(ByVal Value As String)
            pAnalisis16 = Value
        End Set
    End Property

    Public Property Analisis17() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis17
        Get
            Return pAnalisis17
        End Get
        Set(ByVal Value As String)
            pAnalisis17 = Value
        End Set
    End Property

    Public Property Analisis18() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis18
        Get
            Return pAnalisis18
        End Get
        Set(ByVal Value As String)
            pAnalisis18 = Value
        End Set
    End Property

    Public Property Analisis19() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis19
        Get
            Return pAnalisis19
        End Get
        Set(ByVal Value As String)
            pAnalisis19 = Value
        End Set
    End Property

    Public Property Analisis2() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis2
        Get
            Return pAnalisis2
        End Get
        Set(ByVal Value As String)
            pAnalisis2 = Value
        End Set
    End Property

    Public Property Analisis20() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis20
        Get
            Return pAnalisis20
        End Get
        Set(ByVal Value As String)
            pAnalisis20 = Value
        End Set
    End Property

    Public Property Analisis3() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis3
        Get
            Return pAnalisis3
        End Get
        Set(ByVal Value As String)
            pAnalisis3 = Value
        End Set
    End Property

    Public Property Analisis4() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis4
        Get
            Return pAnalisis4
        End Get
        Set(ByVal Value As String)
            pAnalisis4 = Value
        End Set
    End Property

    Public Property Analisis5() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis5
        Get
            Return pAnalisis5
        End Get
        Set(ByVal Value As String)
            pAnalisis5 = Value
        End Set
    End Property

    Public Property Analisis6() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis6
        Get
            Return pAnalisis6
        End Get
        Set(ByVal Value As String)
            pAnalisis6 = Value
        End Set
    End Property

    Public Property Analisis7() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis7
        Get
            Return pAnalisis7
        End Get
        Set(ByVal Value As String)
            pAnalisis7 = Value
        End Set
    End Property

    Public Property Analisis8() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis8
        Get
            Return pAnalisis8
        End Get
        Set(ByVal Value As String)
            pAnalisis8 = Value
        End Set
    End Property

    Public Property Analisis9() As String Implements brimeMex.brimeMex.IDocumentoD.Analisis9
        Get
            Return pAnalisis9
        End Get
        Set(ByVal Value As String)
            pAnalisis9 = Value
        End Set
    End Property

    ''' <summary>
    ''' Late-bound Object value; it is stored and returned as is, with no conversion.
    ''' </summary>
    Public Property Aux_Valor() As Object Implements brimeMex.brimeMex.IDocumentoD.Aux_Valor
        Get

            Return pAux_Valor

        End Get
        Set(ByVal Value As Object)

            pAux_Valor = Value

        End Set
    End Property

    Public Property save_Aux_Valor() As Object Implements brimeMex.brimeMex.IDocumentoD.save_Aux_Valor
        Get
            Return pSave_Aux_Valor
        End Get
        Set(ByVal Value As Object)

            pSave_Aux_Valor = Value

        End Set
    End Property

    ''' <summary>
    ''' Storing a warehouse normally also replaces the location with the one BuscarUbicacion finds
    ''' for the new warehouse and the current product. Set producto first so the lookup uses the
    ''' right product.
    ''' </summary>
    Public Property Bodega() As String Implements brimeMex.brimeMex.IDocumentoD.Bodega
        Get
            Return pBodega
        End Get
        Set(ByVal Value As String)
            ' While swValidaProd is on, as during the recalculation started by CantidadIngreso,
            ' only the warehouse is stored and the current location is kept.
            If swValidaProd Then
                pBodega = Value
                Exit Property
            End If
            ' The warehouse is assigned before the lookup so that BuscarUbicacion receives the new
            ' value and not the old one.
            pBodega = Value
            pUbicacion = BuscarUbicacion(pBodega, producto)
        End Set
    End Property

    ''' <summary>
    ''' Stores pCantidad directly. Unlike CantidadIngreso it triggers no validation, repricing or
    ''' recalculation.
    ''' </summary>
    Public Property Cantidad() As Double Implements brimeMex.brimeMex.IDocumentoD.Cantidad
        'SortOrder="16372" DataType="Numeric" Mask="0.00" Decimals="2" Size="0"
        Get
            Return pCantidad
        End Get
        Set(ByVal Value As Double)
            pCantidad = Value
        End Set
    End Property

    Public Property CantidadAsignada() As Double Implements brimeMex.brimeMex.IDocumentoD.CantidadAsignada
        Get
            Return pCantidadAsignada
        End Get
        Set(ByVal Value As Double)
            pCantidadAsignada = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter validates the entered value, stores it as the quantity, may refresh the price,
    ''' and then reloads taxes and recalculates the line. Each failed check exits early and leaves
    ''' the earlier quantity in place.
    ''' </summary>
    Public Property CantidadIngreso() As Double Implements brimeMex.brimeMex.IDocumentoD.CantidadIngreso
        'SortOrder="16373" DataType="Numeric" Mask="0.00" Decimals="2" Size="0"
        Get
            Return pCantidadIngreso
        End Get
        Set(ByVal Value As Double)
            ' Untyped, so it holds whatever value the checks below produce; it is then read as the
            ' accepted quantity.
            Dim vCantidad
            Dim vFactorUB As Double

            ' A new parameters object is created on each set and used only to convert the text
            ' value.
            Dim prmg As New ElvavelParamGenerales

            ' The flag is on while Calc_Update runs from this setter, so a quantity written back
            ' during the recalculation is stored as is instead of starting validation and
            ' recalculation again.
            If swValidaProd Then
                pCantidadIngreso = Value
                Exit Property
            End If
            ' If the column check fails, the setter stops before changing the quantity or the
            ' price.
            If Not Valida_Col(False, "CantidadIngreso", vCantidad, False) Then
                Exit Property
            End If

            ' The decimals depend on the unit. When the entered unit equals the product's
            ' alternate unit, Prod_DecimalesAlt is used, otherwise Prod_Decimales. If the
            ' conversion fails, a warning box is shown and the quantity stays unchanged.
            If Not prmg.Text2Vb(Value, 5, vCantidad, IIf(pUnidadIngreso = DefProd.Prod_UnidadAlt, DefProd.Prod_DecimalesAlt, DefProd.Prod_Decimales)) Then
                MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                Exit Property
            End If

            ' The quantity is rewritten when it differs from the stored one, or always for a
            ' barcode entry whose unit factor is not "1". With a barcode, FACTORUB "12" and an
            ' entered 2, the stored quantity becomes 2 × 12 = 24. An empty factor counts as 1, and
            ' the string factor becomes a number under Option Strict Off.
            If CantidadIngreso <> vCantidad Or (TipoCod = "CodBarra" And DefProd.Prod_FACTORUB <> "1") Then
                If TipoCod = "CodBarra" Then
                    pCantidadIngreso = vCantidad * IIf(DefProd.Prod_FACTORUB = "", 1, DefProd.Prod_FACTORUB)
                Else
                    pCantidadIngreso = vCantidad
                End If
            End If

            ' Repricing is skipped entirely when the document type sets UniMedDynamicFac. Taxes
            ' and recalculation still run below.
            If Documento.CurTipoDocto.UniMedDynamicFac = False Then
                If Documento.CurTipoDocto.ListaPrecio Then
                    'Gestor de precios, puede leer 0 o 1 precios (el primero)
                    If DefProd.Prod_IsOferta = False And DefProd.Prod_DoctoOrigenVal = False Then
                        ' This runs only for products not on offer and not valued from an origin
                        ' document. The price list receives the price, the six percentage fields,
                        ' the unit and the new quantity.
                        LPrecio_SetValues(pPrecioIngreso, pPorcentajeDR, pPorcentajeDR1, pPorcentajeDR2, pPorcentajeDR3, pPorcentajeDR4, pPorcentajeDR5, pUnidadIngreso, pCantidadIngreso, False)
                    End If
                Else
                    ' Without a price list, a price is set only for an alternate unit with a
                    ' nonzero factor that is not valued from an origin document. With no offer, a
                    ' sale price of 100, a factor of 12, UniMedDynamic off and a parity and rate
                    ' of 1, the price is 100 × 12 / 1 / 1 = 1200, rounded to
                    ' DecimalesPrecioMoneda.
                    If DefProd.Prod_FactorAlt <> 0 Then
                        If UnidadIngreso = DefProd.Prod_UnidadAlt And (DefProd.Prod_DoctoOrigenVal = False) Then
                            ' An offer price above zero wins over the sale price. The price is
                            ' assigned through the PrecioIngreso property and not its field, so
                            ' whatever that setter does also runs.
                            PrecioIngreso = FuncGeneral.RoundB((IIf(DefProd.Prod_PrecioOferta > 0, DefProd.Prod_PrecioOferta, DefProd.Prod_PrecioVenta) * IIf(Documento.CurTipoDocto.UniMedDynamic = False, DefProd.Prod_FactorAlt, 1)) / Documento.Paridad / Documento.TasaAcum, ParamGeneral.DecimalesPrecioMoneda)
                        End If
                    End If
                End If
            End If

            ' Taxes are reloaded after the quantity and price are settled and before
            ' recalculation, so Calc_Update works with the new values.
            Call Get_TabImpto(True, True)
            ' The flag brackets the recalculation so that writes into this line during Calc_Update
            ' only store their values. It is cleared afterwards so later edits by the user are
            ' validated again.
            swValidaProd = True
            Call Calc_Update(Me, Documento, calc, True)
            swValidaProd = False

        End Set
    End Property

    Public Property CentroCosto() As String Implements brimeMex.brimeMex.IDocumentoD.CentroCosto
        'DataType="Char" Size="10"
        Get
            Return pCentroCosto
        End Get
        Set(ByVal Value As String)
            pCentroCosto = Value
        End Set
    End Property

    Public Property Comentario() As String Implements brimeMex.brimeMex.IDocumentoD.Comentario
        'DataType="Char" Size="255"
        Get
            Return pComentario
        End Get
        Set(ByVal Value As String)
            pComentario = Value
        End Set
    End Property

    Public Property ConservaValores() As Boolean Implements brimeMex.brimeMex.IDocumentoD.ConservaValores
        Get
            Return pConservaValores
        End Get
        Set(ByVal Value As Boolean)
            pConservaValores = Value
        End Set
    End Property

    Public Property CorrelativoOrigen() As Double Implements brimeMex.brimeMex.IDocumentoD.CorrelativoOrigen
        Get
            Return pCorrelativoOrigen
        End Get
        Set(ByVal Value As Double)
            pCorrelativoOrigen = Value
        End Set
    End Property

    Public Property Costo() As Double Implements brimeMex.brimeMex.IDocumentoD.Costo
        'SortOrder="16401" DataType="Numeric" Mask="0" Decimals="2" Size="0"
        Get
            Return pCosto
        End Get
        Set(ByVal Value As Double)
            pCosto = Value
        End Set
    End Property

    Public Property OrigenCodigo() As String Implements brimeMex.brimeMex.IDocumentoD.OrigenCodigo
        'SortOrder="16417" DataType="Char" Mask="!AAAAAAAAAA;0;_" Decimals="0" Size="15"
        Get
            Return pOrigenCodigo
        End Get
        Set(ByVal Value As String)
            pOrigenCodigo = Value
        End Set
    End Property

    Public Property OrigenIngreso() As String Implements brimeMex.brimeMex.IDocumentoD.OrigenIngreso
        'SortOrder="16416" DataType="Char" Mask="&lt;" Decimals="0" Size="1"
        Get
            Return pOrigenIngreso
        End Get
        Set(ByVal Value As String)
            pOrigenIngreso = Value
        End Set
    End Property

    Public Property Cuenta() As String Implements brimeMex.brimeMex.IDocumentoD.Cuenta
        'SortOrder="16405" DataType="Char" Mask="!AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA;0;_" Expression="valorMascara(Len([me].[Cuenta]))" Decimals="0" Size="52"
        Get
            Return pCuenta
        End Get
        Set(ByVal Value As String)
            pCuenta = Value
        End Set
    End Property

    Public Property DetalleSimple() As Boolean Implements brimeMex.brimeMex.IDocumentoD.DetalleSimple
        Get
            Return pDetalleSimple
        End Get
        Set(ByVal Value As Boolean)
            pDetalleSimple = Value
        End Set
    End Property

    ''' <summary>
    ''' The six DRGlobal slots, the unnumbered one and 1 to 5, exist in three parallel sets: local
    ''' currency, entered (Ingreso) and bimoneda. Setting any of them only stores the value and does
    ''' not recalculate the line.
    ''' </summary>
    Public Property DRGlobal() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal
        'DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal
        End Get
        Set(ByVal Value As Double)
            pDRGlobal = Value
        End Set
    End Property

    Public Property DRGlobal1() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal1
        'DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal1
        End Get
        Set(ByVal Value As Double)
            pDRGlobal1 = Value
        End Set
    End Property

    Public Property DRGlobal1Bimoneda() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal1Bimoneda
        'SortOrder="16440" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal1Bimoneda
        End Get
        Set(ByVal Value As Double)
            pDRGlobal1Bimoneda = Value
        End Set
    End Property

    ''' <summary>
    ''' Entered-currency counterpart of DRGlobal1. It is stored alone, so keeping it consistent with
    ''' the local and bimoneda slots is up to the caller.
    ''' </summary>
    Public Property DRGlobal1Ingreso() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal1Ingreso
        'SortOrder="16425" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal1Ingreso
        End Get
        Set(ByVal Value As Double)
            pDRGlobal1Ingreso = Value
        End Set
    End Property

    Public Property DRGlobal2() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal2
        'SortOrder="16419" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal2
        End Get
        Set(ByVal Value As Double)
            pDRGlobal2 = Value
        End Set
    End Property

    Public Property DRGlobal2Bimoneda() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal2Bimoneda
        'SortOrder="16441" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal2Bimoneda
        End Get
        Set(ByVal Value As Double)
            pDRGlobal2Bimoneda = Value
        End Set
    End Property

    Public Property DRGlobal2Ingreso() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal2Ingreso
        'SortOrder="16426" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal2Ingreso
        End Get
        Set(ByVal Value As Double)
            pDRGlobal2Ingreso = Value
        End Set
    End Property

    Public Property DRGlobal3() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal3
        'SortOrder="16420" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal3
        End Get
        Set(ByVal Value As Double)
            pDRGlobal3 = Value
        End Set
    End Property

    Public Property DRGlobal3Bimoneda() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal3Bimoneda
        'SortOrder="16442" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal3Bimoneda
        End Get
        Set(ByVal Value As Double)
            pDRGlobal3Bimoneda = Value
        End Set
    End Property

    Public Property DRGlobal3Ingreso() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal3Ingreso
        'SortOrder="16427" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal3Ingreso
        End Get
        Set(ByVal Value As Double)
            pDRGlobal3Ingreso = Value
        End Set
    End Property

    Public Property DRGlobal4() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal4
        'SortOrder="16421" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal4
        End Get
        Set(ByVal Value As Double)
            pDRGlobal4 = Value
        End Set
    End Property

    Public Property DRGlobal4Bimoneda() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal4Bimoneda
        'SortOrder="16443" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal4Bimoneda
        End Get
        Set(ByVal Value As Double)
            pDRGlobal4Bimoneda = Value
        End Set
    End Property

    Public Property DRGlobal4Ingreso() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal4Ingreso
        'SortOrder="16428" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal4Ingreso
        End Get
        Set(ByVal Value As Double)
            pDRGlobal4Ingreso = Value
        End Set
    End Property

    Public Property DRGlobal5() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal5
        'DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal5
        End Get
        Set(ByVal Value As Double)
            pDRGlobal5 = Value
        End Set
    End Property

    Public Property DRGlobal5Bimoneda() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal5Bimoneda
        'SortOrder="16444" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal5Bimoneda
        End Get
        Set(ByVal Value As Double)
            pDRGlobal5Bimoneda = Value
        End Set
    End Property

    ''' <summary>
    ''' Last entered-currency slot; like the others it has no range check on set.
    ''' </summary>
    Public Property DRGlobal5Ingreso() As Double Implements brimeMex.brimeMex.IDocumentoD.DRGlobal5Ingreso
        'SortOrder="16429" DataType="Numeric" Mask="-100.00" Decimals="2" Size="0"
        Get
            Return pDRGlobal5Ingreso
        End Get
        Set(ByVal Value As Double)
            pDRGlobal5Ingreso = Value
        End Set
    End Property

End Class
End Namespace
