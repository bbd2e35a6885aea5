Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class brimeMex
    ''' <summary>
    ''' Customer account contract. The Date members, such as VigenciaCredito, cannot hold Nothing:
    ''' assigning Nothing yields Date.MinValue, so a NULL read from the database must be mapped to a
    ''' chosen value before it is assigned. LimiteCredito and PorcDr1 to PorcDr4 are Doubles, which
    ''' hold most decimal fractions only approximately, so compare them after rounding rather than
    ''' with =. The contract exposes both a connection string and a live SqlConnection. A
    ''' SqlConnection is not thread-safe. Without MARS enabled in the connection string it allows
    ''' one open data reader at a time, so one instance must not serve parallel callers.
    ''' </summary>
    Public Interface ICtaCte
        ''' <summary>
        ''' Same spelling and meaning as BNuevo on the other contracts; the Idocumento comment marks
        ''' it as a new record.
        ''' </summary>
        Property BNuevo As Boolean

        ''' <summary>
        ''' Cadena de conexion a base de datos
        ''' </summary>
        Property StrConeccion As String

        ''' <summary>
        '''     Conexion a base de datos
        ''' </summary>
        Property ConexionGL As SqlConnection

        ''' <summary>
        ''' Indica que la estructura es SAP?
        ''' </summary>
        Property EsSap As Boolean

        ''' <summary>
        ''' Codigo de la empresa
        ''' </summary>
        Property Empresa As String

        ''' <summary>
        '''     Cta Cte asociada al documento ?
        ''' </summary>
        Property Cliente As String

        ''' <summary>
        '''     Razon social del cliete (SAP = LICTRADNAME [OCRD]
        ''' </summary>
        Property RazonSocial As String

        ''' <summary>
        '''     rut del cliete (SAP =  [CFMODFC1])
        ''' </summary>
        Property rut As String

        ''' <summary>
        '''     Limite de Credito
        ''' </summary>
        Property LimiteCredito As Double

        ''' <summary>
        '''     Nombre de la direccion por defecto
        ''' </summary>
        Property NombreDireccion As String

        ''' <summary>
        '''     Nombre de la direccion
        ''' </summary>
        Property Direccion As String

        ''' <summary>
        '''     Ciudad de la direccion
        ''' </summary>
        Property Ciudad As String

        ''' <summary>
        '''     Region de la direccion
        ''' </summary>
        Property Region As String

        ''' <summary>
        '''     Comuna de la dirección
        ''' </summary>
        Property Comuna As String

        ''' <summary>
        '''     Pais de la direccion
        ''' </summary>
        Property Pais As String

        ''' <summary>
        '''     Telefono Cliente 1
        ''' </summary>
        Property TelefonoCliente1 As String

        ''' <summary>
        '''     Telefono Cliente 2
        ''' </summary>
        Property TelefonoCliente2 As String

        ''' <summary>
        '''     Email del Cliente
        ''' </summary>
        Property EmailCliente As String

        ''' <summary>
        '''     Tipo de Cliente, sobre su comportamiento en renovación automática
        ''' </summary>
        Property Tipo As String

        ''' <summary>
        '''     Compañia a la que pertenece
        ''' </summary>
        Property Id As String

        ''' <summary>
        '''     Codigo legal
        ''' </summary>
        Property CodLegal As String

        ''' <summary>
        '''     validez de la cuenta corriente
        ''' </summary>
        Property Vigencia As String

        '//Variables de extension system.persistence._____________________________________________________________________

        ''' <summary>
        '''     Ejecutivo encargado de la atencion de la cuenta corriente del cliente
        ''' </summary>
        Property Ejecutivo As String

        ''' <summary>
        '''     Lista de precio del cliente
        ''' </summary>
        Property LPrecio As String

        ''' <summary>
        '''     condion de venta del cliente
        ''' </summary>
        Property condpago As String

        ''' <summary>
        '''     Zona del cliente
        ''' </summary>
        Property Zona As String

        ''' <summary>
        '''     Vigencia del cliente (En servicio recurrente validez para compra automática)
        ''' </summary>
        Property VigenciaCredito As Date

        ''' <summary>
        '''     Dias de retraso permitidos desde la vigencia (Compra cliente)
        ''' </summary>
        Property RetrasoCredito As Long

        ''' <summary>
        '''     condicion de pago, para consumo automático (Galnodor Local)
        ''' </summary>
        Property iCondPago As Integer

        ''' <summary>
        '''     tipo de moneda para el limite de credito
        ''' </summary>
        Property LimMoneda As String

        ''' <summary>
        '''     es Cliente bloqueado?
        ''' </summary>
        Property IsBloqueado As Boolean

        ''' <summary>
        '''     Comentario de bloqueo del Clientel
        ''' </summary>
        Property ComenBloqueo As String

        ''' <summary>
        '''     Porcentaje Descuento global de duplas de contratos asociados, nivel 1:
        ''' </summary>
        Property PorcDr1 As Double

        ''' <summary>
        '''     Porcentaje Descuento global de duplas de contratos asociados, nivel 2:
        ''' </summary>
        Property PorcDr2 As Double

        ''' <summary>
        '''     Porcentaje Descuento global de duplas de contratos asociados, nivel 3:
        ''' </summary>
        Property PorcDr3 As Double

        ''' <summary>
        '''     Porcentaje Descuento global de duplas de contratos asociados, nivel 4:
        ''' </summary>
        Property PorcDr4 As Double

        ''' <summary>
        '''     Sigla
        ''' </summary>
        Property sigla As String

        ''' <summary>
        '''     Giro
        ''' </summary>
        Property giro As String

        ''' <summary>
        '''     Telefono
        ''' </summary>
        Property telefono As String

        ''' <summary>
        '''     fax
        ''' </summary>
        Property fax As String

        ''' <summary>
        '''     email
        ''' </summary>
        Property email As String

        ''' <summary>
        '''     Codigo postal
        ''' </summary>
        Property codPostal As String

        ''' <summary>
        '''     modo envio
        ''' </summary>
        Property ModoEnvio As String

        ''' <summary>
        '''     comentario
        ''' </summary>
        Property Comentario As String

        ''' <summary>
        '''     tcoupon
        ''' </summary>
        Property Grupo As String

        ''' <summary>
        '''     tipoc
        ''' </summary>
        Property TipoC As String

        ''' <summary>
        '''     Dir Envío
        ''' </summary>
        Property DireccionEnvio As String

        ''' <summary>
        '''     EstadoDir
        ''' </summary>
        Property EstadoDir As String

        ''' <summary>
        '''     Contacto
        ''' </summary>
        Property Contacto As String

    End Interface
End Class
