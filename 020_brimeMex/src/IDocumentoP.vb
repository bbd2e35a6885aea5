Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class brimeMex
    ''' <summary>
    ''' Payment line of a document. Per their comments, CodigoPago and Tipopago hold
    ''' IParametros.Codigo and IParametros.Nemotecnico.
    ''' </summary>
    Public Interface IDocumentoP
        Property BNuevo As Boolean

        ''' <summary>
        '''     Cadena de conexion a las tablas DFORMADTO
        ''' </summary>
        Property StrConeccion As String

        '//llaves
        ''' <summary>
        '''     valor lineaTipo*100+K Linea
        ''' </summary>
        Property Linea As Long

        ''' <summary>
        '''     Codigo de Parametro de Pago (Parametros.Codigo) tipo Tipo Pagos
        ''' </summary>
        Property CodigoPago As String

        ''' <summary>
        '''     Nemotecnico del Codigo de Pago (Parametros.Nemotecnico)
        ''' </summary>
        Property Tipopago As String

        ''' <summary>
        '''     Fecha de Vencimiento del Documento o Pago
        ''' </summary>
        Property FechaVcto As Date

        ''' <summary>
        '''     Monto en Moneda Funcional
        ''' </summary>
        Property Monto As Double

        ''' <summary>
        '''     Monto en Moneda Original (Ingreso)
        ''' </summary>
        Property MontoIngreso As Double

        ''' <summary>
        '''     Monto en Moneda Bimoneda
        ''' </summary>
        Property MontoBimoneda As Double

        ''' <summary>
        '''     Tipo de Documento en el caso de existir Asociada al Crédito
        ''' </summary>
        Property TipoDoctoPago As String

        ''' <summary>
        '''     Número de Documento en el caso de existir Asociada al Crédito
        ''' </summary>
        Property NroDoctoPago As String

        ''' <summary>
        '''     Cuenta Corriente
        ''' </summary>
        Property Cuenta As String

        ''' <summary>
        '''     Indica la Entidad (Banco, TC, TD, Cia Financiera, Casa Comercial)
        ''' </summary>
        Property Entidad As String

        Property NroDoctoPagoING As String
        Property TabPago_Idx As Integer
        Property TabPago_TipoDoctoPago As String
        Property TabPago_CuentaDeclaracion As String
        Property TabPago_CuentaPago As String
        Property NumAutoriza As String
        Property CuentaPago As String
        ''' <summary>
        ''' FechaVctoTarjeta is a String, unlike the Date FechaVctoDocto, so the type neither parses
        ''' nor checks it.
        ''' </summary>
        Property FechaVctoTarjeta As String
        Property PropietarioTarjeta As String
        Property FechaVctoDocto As Date
        Property RutComprador As String
        Property RutGirador As String
        Property CodigoIf As String
        Property ValorGenerico As String
        Property MontoPago As Double
        Property MonedaPago As String
        Property Paridadpago As Double
        ''' <summary>
        ''' LineaTipo is the multiplier in Linea = LineaTipo*100 + K: type 3 with K 5 gives 305. K
        ''' must stay below 100, because type 3 with K 100 gives 400, the same as type 4 with K 0.
        ''' </summary>
        Property LineaTipo As Long
        Property CkeckCredito As Boolean
        Property swNoValidaPago As Boolean
        ''' <summary>
        ''' Values from before an edit; Modificado records whether anything in the detail changed.
        ''' </summary>
        Property Save_Linea As Long
        Property Save_LineaTipo As Long
        Property Save_CodigoPago As String
        Property Save_TipoPago As String
        Property Save_FechaVcto As Date
        Property Save_Monto As Double
        Property Save_MontoIngreso As Double
        Property Save_TipoDoctoPago As String
        Property Save_NroDoctoPago As String
        Property Save_Cuenta As String
        Property save_entidad As String
        Property save_NumAutoriza As String
        Property save_CuentaPago As String
        Property Save_FechaVctoTarjeta As String
        Property Save_PropietarioTarjeta As String

        '//billetera
        Property Save_FechaVctoDocto As Date
        Property Save_RutComprador As String
        Property Save_RutGirador As String
        Property Save_MontoPago As Double
        Property Save_MonedaPago As String
        Property Save_ParidadPago As Double
        Property save_ValorGenerico As String

        '//Verifica si se modifico algun cambio en el detalle
        Property Modificado As Boolean

    End Interface
End Class
