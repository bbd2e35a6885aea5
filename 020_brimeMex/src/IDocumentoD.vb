Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Partial Public Class brimeMex
    ''' <summary>
    ''' Detail line of a document. Amounts come in three sets by suffix, as IDocumentoP and
    ''' Idocumento document them: no suffix is the functional currency, Ingreso the original
    ''' currency and Bimoneda the second currency. The Save_ members keep values from before an
    ''' edit, so the edit checks described on Save_Secuencia and Save_Lote can compare old and new.
    ''' </summary>
    Public Interface IDocumentoD
        ''' <summary>
        ''' VImpuesto is Object, and under Option Strict Off access to it is late-bound: a wrong
        ''' member or cast fails only at run time.
        ''' </summary>
        Property VImpuesto As Object
        Property Secuencia As Long

        '//long
        Property Linea As Long

        '//Llave   Producto
        Property producto As String

        '//producto
        Property Descripcion As String

        ''' <summary>
        '''     UnidadIngreso
        ''' </summary>
        Property UnidadIngreso As String

        ''' <summary>
        '''     variable no usada en el datawindows
        ''' </summary>
        Property CantidadIngreso As Double
        ''' <summary>
        ''' Original-currency set; the suffix means the same as on IDocumentoP.MontoIngreso.
        ''' </summary>
        Property PrecioIngreso As Double
        Property SubTotalIngreso As Double
        Property ImpuestoIngreso As Double
        Property NetoIngreso As Double
        Property TotalIngreso As Double

        '//variables extendidas ======================================================================================
        Property Comentario As String

        '//variables visuales ========================================================================================
        Property Cantidad As Double

        ''' <summary>
        '''     Precio final considerando descuentos aplicados  (precio Unitario * % Descuento)
        ''' </summary>
        Property precio As Double

        '' <summary>     Subtotal igual a Precio * Cantidad
        '' </summary>
        Property Subtotal As Double
        ''' <summary>
        ''' Functional-currency counterparts of ImpuestoIngreso, NetoIngreso and TotalIngreso.
        ''' </summary>
        Property Impuesto As Double
        Property Neto As Double
        Property total As Double

        ' <summary>     Precio Final Indicado, luego de aplicado cualquier otro ajuste.
        ' </summary>
        Property PrecioAjustado As Double

        '' <summary>     Costo Unitario
        '' </summary>
        Property Costo As Double
        ''' <summary>
        ''' Each of DRGlobal to DRGlobal5 has an Ingreso and a Bimoneda twin below, so adding a
        ''' level means adding all three members.
        ''' </summary>
        Property DRGlobal As Double
        Property DRGlobal1 As Double
        Property DRGlobal2 As Double
        Property DRGlobal3 As Double
        Property DRGlobal4 As Double
        Property DRGlobal5 As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcentajeDR As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcentajeDR1 As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcentajeDR2 As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcentajeDR3 As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcentajeDR4 As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcentajeDR5 As Double
        ''' <summary>
        ''' ValPorcentajeDR1 to DR5 run alongside PorcentajeDR1 to DR5, and each again has Ingreso
        ''' and Bimoneda twins. PorcentajeDR has no Val partner.
        ''' </summary>
        Property ValPorcentajeDR1 As Double
        Property ValPorcentajeDR2 As Double
        Property ValPorcentajeDR3 As Double
        Property ValPorcentajeDR4 As Double
        Property ValPorcentajeDR5 As Double
        Property ValPorcentajeDR1Ingreso As Double
        Property ValPorcentajeDR2Ingreso As Double
        Property ValPorcentajeDR3Ingreso As Double
        Property ValPorcentajeDR4Ingreso As Double
        Property ValPorcentajeDR5Ingreso As Double
        Property ValPorcentajeDR1Bimoneda As Double
        Property ValPorcentajeDR2Bimoneda As Double
        Property ValPorcentajeDR3Bimoneda As Double
        Property ValPorcentajeDR4Bimoneda As Double
        Property ValPorcentajeDR5Bimoneda As Double
        Property DRGlobalIngreso As Double
        Property DRGlobal1Ingreso As Double
        Property DRGlobal2Ingreso As Double
        Property DRGlobal3Ingreso As Double
        Property DRGlobal4Ingreso As Double
        Property DRGlobal5Ingreso As Double
        ''' <summary>
        ''' Bimoneda set, in the second currency of the document as IDocumentoP defines the suffix.
        ''' </summary>
        Property PrecioBimoneda As Double
        Property SubTotalBimoneda As Double
        Property ImpuestoBimoneda As Double
        Property NetoBimoneda As Double
        Property DRGlobalBimoneda As Double
        Property DRGlobal1Bimoneda As Double
        Property DRGlobal2Bimoneda As Double
        Property DRGlobal3Bimoneda As Double
        Property DRGlobal4Bimoneda As Double
        Property DRGlobal5Bimoneda As Double
        Property TotalBimoneda As Double

        '//variables primarias y comentario ==========================================================================
        Property Serie As String
        ''' <summary>
        ''' Serie and Lote are Strings. Nothing and an empty string are distinct values, and
        ''' String.IsNullOrEmpty treats them alike.
        ''' </summary>
        Property Lote As String

        ''' <summary>
        '''     variable no usada en el datawindows
        ''' </summary>
        Property FechaVcto As Date
        ''' <summary>
        ''' Like FechaVcto, FechaEntrega cannot hold Nothing; assigning Nothing gives Date.MinValue.
        ''' </summary>
        Property FechaEntrega As Date
        Property CentroCosto As String
        Property Bodega As String
        Property Ubicacion As String

        '//Variables de la tabla DMOVDI==============================================================================

        ''' <summary>
        '''     Tipo de Documento de Origen desde el cual se descarga el inventario
        ''' </summary>
        Property TipodoctoOrigen As String

        ''' <summary>
        '''     Correlativo de Documento de Origen desde el cual se descarga el inventario
        ''' </summary>
        Property CorrelativoOrigen As Double

        ''' <summary>
        '''     Secuencia del detalle del documento de origen (Secuencia DMOVDI)
        ''' </summary>
        Property SecuenciaOrigen As Long

        ''' <summary>
        '''     En caso de descargar los componentes de kit, almacena la secuencia del padre del kit
        ''' </summary>
        Property SecuenciaKit As Long

        ''' <summary>
        '''     tipodocto+ numero+ banco+ entidad+ referencia
        ''' </summary>
        Property NumeroOrigen As String

        ''' <summary>
        '''     Linea del documento de origen (linea DMOVDI)
        ''' </summary>
        Property LineaOrigen As Long

        ''' <summary>
        '''     saldo del documento de origen (Union Estado.DMOVST,DMOVSTRES)
        '''     segun'ALTER TABLE dmovdi DROP COLUMN SaldoOrigen
        ''' </summary>
        Property SaldoOrigen As Double
        Property SaldoOrigenReal As Double

        ''' <summary>
        '''     Serie de Originen  Descarga de Inventario
        ''' </summary>
        Property SerieOrigen As String

        ''' <summary>
        '''     Serie de Originen  Descarga de Inventario
        ''' </summary>
        Property LoteOrigen As String

        ''' <summary>
        '''     Serie de Originen  Descarga de Inventario
        ''' </summary>
        Property FechaVctoOrigen As Date
        ''' <summary>
        ''' The origin dates default to Date.MinValue as well, so a line without an origin cannot be
        ''' told apart by a null date.
        ''' </summary>
        Property FechaOrigen As Date

        ''' <summary>
        '''     la devolucion automatica la gatilla el reporte
        ''' </summary>
        Property FechaVctorigenD As Date

        ''' <summary>
        '''     Cuenta del documento de origen. Aplica para Créditos, es lo mismo que CodLinie+NumPagare+TipoPaga en DCREDI y
        '''     Cuenta DPLAN (tipodoctoOrigen+NumeroOrigen en Plan de Pago)
        '''     implementado modifcacion en origen de las cuentas en alcance a los seguros
        '''     en el documento contable la cuenta esta en la glosa
        ''' </summary>
        Property Cuenta As String

        ''' <summary>
        '''     variable no usada en el datawindows
        ''' </summary>
        Property CantidadAsignada As Double

        ''' <summary>
        '''     Factor de actualización de stock
        ''' </summary>
        Property FactorInventario As Long
        ''' <summary>
        ''' A Long, like ITipoDocumento.FactorInvProyectado. Idocumento names its counterpart
        ''' FactorInventarioProyectado.
        ''' </summary>
        Property FactorInvProyectado As Long

        ''' <summary>
        '''     Fecha de Cancelación = FechaModifDetallePago? Pregunta Confusa
        ''' </summary>
        Property Fecha As Date

        '// variables no extenddidas ===================================================================================
        Property Aux_Valor As Object

        ''' <summary>
        ''' Valor, Aux_Valor and Factor are Object. Their members bind at run time, and a Nothing
        ''' value raises NullReferenceException only when it is used.
        ''' </summary>
        Property Valor As Object
        Property Vigente As String
        Property HavePost As Boolean
        ''' <summary>
        ''' FactorOrigen is Integer while FactorInventario is Long. Assigning a Long above
        ''' Integer.MaxValue (2,147,483,647) here throws OverflowException.
        ''' </summary>
        Property FactorOrigen As Integer
        Property DetalleSimple As Boolean
        Property ConservaValores As Boolean
        ''' <summary>
        ''' This UniMedDynamic is a Double quantity. ITipoDocumento.UniMedDynamic, with the same
        ''' name, is a Boolean switch.
        ''' </summary>
        Property UniMedDynamic As Double
        Property UniMedDynamicUm As String
        Property ProdAlias As String
        Property SeriePrint As String
        Property AgrupaSerie As Boolean
        Property Factor As Object

        '//===========================================================================================================

        '//echas totalmente llaves
        '//Analisis Documento Producto
        Property save_Analisis1 As String
        ''' <summary>
        ''' save_Analisis, Analisis and BAnalisis each run to 30 on a line, whereas Idocumento
        ''' carries 60 of each at document level.
        ''' </summary>
        Property save_Analisis2 As String
        Property save_Analisis3 As String
        Property save_Analisis4 As String
        Property save_Analisis5 As String
        Property save_Analisis6 As String
        Property save_Analisis7 As String
        Property save_Analisis8 As String
        Property save_Analisis9 As String
        Property save_Analisis10 As String
        Property save_Analisis11 As String
        Property save_Analisis12 As String
        Property save_Analisis13 As String
        Property save_Analisis14 As String
        Property save_Analisis15 As String
        Property save_Analisis16 As String
        Property save_Analisis17 As String
        Property save_Analisis18 As String
        Property save_Analisis19 As String
        Property save_Analisis20 As String
        Property save_Analisis21 As String
        Property save_Analisis22 As String
        Property save_Analisis23 As String
        Property save_Analisis24 As String
        Property save_Analisis25 As String
        Property save_Analisis26 As String
        Property save_Analisis27 As String
        Property save_Analisis28 As String
        Property save_Analisis29 As String
        Property save_Analisis30 As String
        '////=================================================================
        Property save_Aux_Valor As Object
        ''' <summary>
        ''' These Object snapshots copy only the reference when Valor holds a reference type. The
        ''' snapshot and the live value are then one object, and a change through either shows in
        ''' both.
        ''' </summary>
        Property save_Valor As Object
        '//===================================================================

        '//BAnalisis
        '//Variales de enlace
        '//*****DEFINIR ANALISIS DOCUMENTO      
        Property Analisis1 As String
        ''' <summary>
        ''' Per-line analysis fields, separate from the document-level Analisis1 to 60 on
        ''' Idocumento.
        ''' </summary>
        Property Analisis2 As String
        Property Analisis3 As String
        Property Analisis4 As String
        Property Analisis5 As String
        Property Analisis6 As String
        Property Analisis7 As String
        Property Analisis8 As String
        Property Analisis9 As String
        Property Analisis10 As String
        Property Analisis11 As String
        Property Analisis12 As String
        Property Analisis13 As String
        Property Analisis14 As String
        Property Analisis15 As String
        Property Analisis16 As String
        Property Analisis17 As String
        Property Analisis18 As String
        Property Analisis19 As String
        Property Analisis20 As String
        Property Analisis21 As String
        Property Analisis22 As String
        Property Analisis23 As String
        Property Analisis24 As String
        Property Analisis25 As String
        Property Analisis26 As String
        Property Analisis27 As String
        Property Analisis28 As String
        Property Analisis29 As String
        Property Analisis30 As String
        ''' <summary>
        ''' Same numbering as Analisis1 to 30 above.
        ''' </summary>
        Property BAnalisis1 As String
        Property BAnalisis2 As String
        Property BAnalisis3 As String
        Property BAnalisis4 As String
        Property BAnalisis5 As String
        Property BAnalisis6 As String
        Property BAnalisis7 As String
        Property BAnalisis8 As String
        Property BAnalisis9 As String
        Property BAnalisis10 As String
        Property BAnalisis11 As String
        Property BAnalisis12 As String
        Property BAnalisis13 As String
        Property BAnalisis14 As String
        Property BAnalisis15 As String
        Property BAnalisis16 As String
        Property BAnalisis17 As String
        Property BAnalisis18 As String
        Property BAnalisis19 As String
        Property BAnalisis20 As String
        Property BAnalisis21 As String
        Property BAnalisis22 As String
        Property BAnalisis23 As String ' variables de enlace
        Property BAnalisis24 As String
        Property BAnalisis25 As String
        Property BAnalisis26 As String
        Property BAnalisis27 As String
        Property BAnalisis28 As String
        Property BAnalisis29 As String
        Property BAnalisis30 As String
        ''' <summary>
        ''' Matches IProductosLD.prod_stockminimo by name; both are Double.
        ''' </summary>
        Property stockminimo As Double
        Property isPrecioNeto As Boolean
        ''' <summary>
        ''' MontoAsignado and SaldoMontoAsignado are Doubles, so compare them after rounding; binary
        ''' doubles rarely hold decimal amounts exactly.
        ''' </summary>
        Property MontoAsignado As Double
        Property swValidaProd As Boolean
        Property SaldoMontoAsignado As Double
        Property Exento As Boolean
        Property Receta As String

        ''' <summary>
        '''     El documento del cual se trajo el detalle
        ''' </summary>
        Property OrigenIngreso As String

        ''' <summary>
        '''     El correlativo del documento del cual se trajo el detalle
        ''' </summary>
        Property OrigenCodigo As String

        ''' <summary>
        '''     variables necesarias para validar en script de edit factor y el modify porcdr1
        ''' </summary>
        Property Save_Secuencia As Long

        ''' <summary>
        ''' Snapshots of the live members with the same names, kept for the edit-factor and discount
        ''' checks named on Save_Secuencia.
        ''' </summary>
        Property Save_Linea As Long
        Property Save_Producto As String
        Property Save_UnidadIngreso As String
        Property Save_Cantidad As Double
        Property Save_CantidadIngreso As Double
        Property Save_PrecioIngreso As Double
        Property Save_PorcentajeDR As Double
        Property Save_PorcentajeDR1 As Double
        Property Save_PorcentajeDR2 As Double
        Property Save_PorcentajeDR3 As Double
        Property Save_PorcentajeDR4 As Double
        Property Save_PorcentajeDR5 As Double
        Property Save_SubTotalIngreso As Double
        Property Save_ImpuestoIngreso As Double
        Property Save_NetoIngreso As Double
        Property Save_TotalIngreso As Double
        Property Save_Serie As String

        ''' <summary>
        '''     variables necesarias para validar en script de modif del impuestoitem
        ''' </summary>
        Property Save_Lote As String

        ''' <summary>
        ''' Save_Impuesto backs the tax-edit check described on Save_Lote.
        ''' </summary>
        Property Save_Impuesto As Double
        Property Save_TipoDoctoOrigen As String
        Property Save_CorrelativoOrigen As Double

        ''' <summary>
        '''     para el dataobjtin
        ''' </summary>
        Property Save_SecuenciaOrigen As Double

        ''' <summary>
        '''     variable no usada en el datawindows
        ''' </summary>
        Property Save_Bodega As String

        ''' <summary>
        '''     variable no usada en el datawindows
        ''' </summary>
        Property Save_Ubicacion As String

        ''' <summary>
        '''     variable no usada en el datawindows
        ''' </summary>
        Property Save_FechaVcto As Date
        Property Save_Comentario As String
        Property Save_vigente As String

        ''' <summary>
        '''     variable no usada en el datawindows
        ''' </summary>
        Property Save_fechaentrega As Date
        ''' <summary>
        ''' Spelled bnuevo here. VB identifiers are case-insensitive, so it is the same name as
        ''' BNuevo on the other contracts.
        ''' </summary>
        Property bnuevo As Boolean

        ''' <summary>
        '''     tamb puede ser Kit
        '''     variable que controla el estado del sistema.
        '''     carga los datos del producto al agregar al datawindow
        ''' </summary>
        Property DefProd As brimeMex.IProductosLD

        Property TipoCod As String
        ''' <summary>
        ''' Line-level flag with the same name as ITipoDocumento.TicketCambio, which marks writing
        ''' the exchange document on the POS ticket.
        ''' </summary>
        Property TicketCambio As Boolean
        ''' <summary>
        ''' Two independent Booleans; nothing in the contract stops both from being True.
        ''' </summary>
        Property SysProductosModif As Boolean
        Property SysProductosNull As Boolean

        ''' <summary>
        ''' One-based VB Collection of Object items. Per the SecuenciaKit comment, kit components
        ''' store the sequence of their parent line.
        ''' </summary>
        Property ProductosKit As Collection


    End Interface
End Class
