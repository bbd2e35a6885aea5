Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class brimeMex
    ''' <summary>
    ''' Document header. The product, payment, formula and series collections are VB Collections:
    ''' one-based, with case-insensitive string keys and Object items. Date members cannot hold
    ''' Nothing; assigning Nothing gives Date.MinValue, so a database NULL needs an explicit
    ''' mapping, and an unset date cannot be told apart from that value.
    ''' </summary>
    Public Interface Idocumento
        ''' <summary>
        ''' Correlativo on this header is a Long. IUbicacionesBodega stores it as a Double, which is
        ''' exact only up to 2^53 (9,007,199,254,740,992); above that, neighbouring numbers collapse
        ''' into one.
        ''' </summary>
        Property Empresa As String

        ''' <summary>
        '''     Tipo de Documento
        ''' </summary>
        Property TipoDocto As String

        ''' <summary>
        '''     Numero de Documento
        ''' </summary>
        Property Numero As String

        ''' <summary>
        '''     Correlativo de Documento
        ''' </summary>
        Property Correlativo As Long

        ''' <summary>
        '''     Fecha de Documento
        ''' </summary>
        Property Fecha As Date

        ''' <summary>
        '''     Fecha de contabilidad
        ''' </summary>
        Property FechaContab As Date

        ''' <summary>
        '''     Fecha Máxima de Vencimiento del Documento
        ''' </summary>
        Property FechaVcto As Date

        ''' <summary>
        '''     Fecha de apertura: ObtenerLotes cuenta el stock desde ella
        ''' </summary>
        Property FechaApertura As Date

        ''' <summary>
        '''     Cuenta Corriente del Cliente
        ''' </summary>
        Property ctacte As String

        ''' <summary>
        '''     ¿ES CLIENTE O PROVEEDOR?
        ''' </summary>
        Property TipoCtaCte As String

        ''' <summary>
        '''     Código Local (Sucursal del cliente)
        ''' </summary>
        Property IdCtacte As String

        ''' <summary>
        '''     Código de Cliente
        ''' </summary>
        Property Cliente As String

        ''' <summary>
        ''' Proveedor sits beside Cliente; TipoCtaCte states which side the account belongs to.
        ''' </summary>
        Property Proveedor As String

        ''' <summary>
        '''     Código de Bodega
        ''' </summary>
        Property Bodega As String

        ''' <summary>
        '''     Código Local (Sucursal del cliente)
        ''' </summary>
        Property CodLocal As String

        ''' <summary>
        '''     Vendedor
        ''' </summary>
        Property Vendedor As String

        ''' <summary>
        '''     centro de costo
        ''' </summary>
        Property CentroCosto As String

        ''' <summary>
        '''     Lista de Precio
        ''' </summary>
        Property ListaPrecio As String

        ''' <summary>
        '''     ID de la LP
        ''' </summary>
        Property ListaPrecioID As Long

        ''' <summary>
        '''     es Lista Neta
        ''' </summary>
        Property ListaPrecioNeto As Boolean

        ''' <summary>
        '''     analisis
        ''' </summary>
        Property Analisis As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos exstendidos)
        '''     ***Campos extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis1 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos exstendidos)
        '''     ***Campos extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis2 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos exstendidos)
        '''     ***Campos extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     opcion para almacenar datos BANALISIS
        ''' </summary>
        Property Analisis3 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos exstendidos)
        '''     ***Campos extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis4 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos exstendidos)
        '''     ***Campos extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis5 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos exstendidos)
        '''     ***Campos extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis6 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos exstendidos)
        '''     ***Campos extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis7 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos exstendidos)
        '''     ***Campos extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis8 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos exstendidos)
        '''     ***Campos extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis9 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis10 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis11 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis12 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis13 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis14 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis15 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis16 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis17 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis18 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis19 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis20 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis21 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis22 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis23 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis24 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis25 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis26 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis27 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis28 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis29 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis30 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis31 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis32 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis33 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis34 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis35 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis36 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis37 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis38 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis39 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis40 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis41 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis42 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis43 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis44 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis45 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis46 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis47 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis48 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis49 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis50 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis51 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis52 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis53 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis54 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis55 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis56 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis57 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis58 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis59 As String

        ''' <summary>
        '''     Análisis de Documento #... (Campos extendidos)
        '''     ***Campos Extendidos que pueden ser utilizados para capturar informacion solicitada por el cliente.***
        '''     2013/02/04 ***Se definio usar solo los 30 primeros, los demas en BAnalisis1 a 30***
        ''' </summary>
        Property Analisis60 As String

        '// BANALISIS

        '//Variales de enlace
        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis1 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis2 As String

        ''' <summary>
        '''     DESARROLLO Peticion 3109 2013-07-16 se agrega analisis60
        ''' </summary>
        Property BAnalisis3 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis4 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis5 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis6 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis7 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis8 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis9 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis10 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis11 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis12 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis13 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis14 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis15 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis16 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis17 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis18 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis19 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis20 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis21 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis22 As String

        ''' <summary>
        '''     variables de enlace
        ''' </summary>
        Property BAnalisis23 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis24 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis25 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis26 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis27 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis28 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis29 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis30 As String

        ''' <summary>
        '''     variables de enlace
        ''' </summary>
        Property BAnalisis31 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis32 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis33 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis34 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis35 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis36 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis37 As String

        ''' <summary>
        '''     variable de enlace
        ''' </summary>
        Property BAnalisis38 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis39 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis40 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis41 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis42 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis43 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis44 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis45 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis46 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis47 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis48 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis49 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis50 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis51 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis52 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis53 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis54 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis55 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis56 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis57 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis58 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis59 As String

        ''' <summary>
        '''     Variable normal para la impresion
        ''' </summary>
        Property BAnalisis60 As String

        ''contable
        ''' <summary>
        '''     Zona...
        ''' </summary>
        Property Zona As String

        ''' <summary>
        '''     Tipo de Cuenta Corriente
        ''' </summary>
        Property TipoCta As String

        ''' <summary>
        '''     Moneda del Documento
        ''' </summary>
        Property Moneda As String

        ''' <summary>
        '''     Paridad del Documento
        ''' </summary>
        Property Paridad As Double

        ''' <summary>
        '''     Tipo de Docto de referencia
        ''' </summary>
        Property RefTipoDocto As String

        ''' <summary>
        '''     Correlativo de Docto de referencia
        ''' </summary>
        Property RefCorrelativo As Double

        ''' <summary>
        '''     Numero de la referencia externa
        ''' </summary>
        Property RefNumero As String

        ''' <summary>
        '''     Referencia externa
        ''' </summary>
        Property ReferenciaExterna As String

        ''' <summary>
        '''     Neto del documento en MonedaFuncional
        ''' </summary>
        Property Neto As Double

        ''' <summary>
        '''     Subtotal del documento MonedaFuncional
        ''' </summary>
        Property Subtotal As Double

        ''' <summary>
        '''     Total del documento en MonedaFuncional
        ''' </summary>
        Property total As Double

        ''' <summary>
        '''     Neto en MonedaOriginal (Ingreso)
        ''' </summary>
        Property NetoIngreso As Double

        ''' <summary>
        '''     Subtotal en MOnedaOriginal
        ''' </summary>
        Property SubtotalIngreso As Double

        ''' <summary>
        '''     Total en MonedaOriginal
        ''' </summary>
        Property totalIngreso As Double

        ''' <summary>
        '''     Neto en MonedaBimoneda
        ''' </summary>
        Property NetoBimoneda As Double

        ''' <summary>
        '''     Subtotal en MonedaBimoneda
        ''' </summary>
        Property SubTotalBimoneda As Double

        ''' <summary>
        '''     Total en MonedaBimoneda
        ''' </summary>
        Property TotalBimoneda As Double

        ''' <summary>
        '''     Paridad Con la Bimoneda que se esta trabajando en el documento
        ''' </summary>
        Property ParidadBimoneda As Double

        ''' <summary>
        '''     Estado de Centralización  N=No Centralizado Z=Centralización Parcial C=Centralizado Blanco = No aplica
        ''' </summary>
        Property centraliza As String

        ''' <summary>
        '''     Estado de Documento valorizado
        '''     backlog
        ''' </summary>
        Property Valoriza As String

        ''' <summary>
        '''     Costeo del documento:
        '''     N=No, Valoriza pero no Costea
        '''     S=Si, Costea y valoriza
        '''     Blanco = No Calcula
        ''' </summary>
        Property Costeo As String

        ''' <summary>
        '''     Aprobación del documento Z=En revision B=Aprobado Blanco=No Aplica
        ''' </summary>
        Property Aprobacion As String

        ''' <summary>
        '''     Estado del Documento
        ''' </summary>
        Property Estado As String

        ''' <summary>
        '''     Fecha de Estado del Documento
        ''' </summary>
        Property FechaEstado As Date

        ''' <summary>
        '''     Vigencia
        ''' </summary>
        Property Vigencia As String

        ''' <summary>
        '''     Estado de emisión del documento
        ''' </summary>
        Property Emitido As Boolean

        ''' <summary>
        '''     Si el documento es o no fiscal
        ''' </summary>
        Property Emision As Boolean

        ''' <summary>
        '''     Porcentaje de descuento asociado a la condicion de venta
        ''' </summary>
        Property DrCondPago As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcDr1 As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcDr2 As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcDr3 As Double

        ''' <summary>
        '''     Porcentaje de descuento adicional (Las observaciones son el mismo indicado en monto descuento adicional)
        ''' </summary>
        Property PorcDr4 As Double

        ''' <summary>
        '''     paridad adicional para capturar el valor de paridad de los pagos en una operación
        ''' </summary>
        Property ParidadAdic As Double

        ''' <summary>
        '''     Usuario que autoriza el Descuento
        ''' </summary>
        Property UsuarioAutDescuento As String

        ''' <summary>
        '''     Estampilla del sistema
        ''' </summary>
        Property SysStamp As String

        '//' Tipo de Comprobante Contable
        Property TipoComprobante As String

        ''' <summary>
        '''     Nro del Comprobante Contable (CUALE )
        ''' </summary>
        Property NroComprobante As Double

        ''' <summary>
        '''     Fecha del Comprobante Contable
        ''' </summary>
        Property FechaComprobante As Date

        ''' <summary>
        '''     Periodo del Libro
        ''' </summary>
        Property PeriodoLibro As Long

        ''' <summary>
        '''     Factor del Comprobante Contable Normal
        ''' </summary>
        Property FactorMonto As Long

        ''' <summary>
        '''     Factor del Comprobante Contable Proyectado
        ''' </summary>
        Property FactorMontoProyectado As Long

        ''' <summary>
        '''     Factor de Inventario Normal
        ''' </summary>
        Property FactorInventario As Long

        ''' <summary>
        '''     Factor de Inventario Proyectado
        ''' </summary>
        Property FactorInventarioProyectado As Long

        ''' <summary>
        '''     Glosa del Documento
        ''' </summary>
        Property Glosa As String

        ''' <summary>
        '''     Comentarios de Documento
        ''' </summary>
        Property Comentario As String

        ''' <summary>
        '''     % Asignado, Usado en la OV y Consignaciones
        '''     ==== Actualizado en 2013/09/13 incorpora para alcance orsansite ==================================
        ''' </summary>
        Property PorcentajeAsignado As Double

        ''' <summary>
        '''     Adjuntos
        ''' </summary>
        Property Adjuntos As Boolean

        ''' <summary>
        '''     Direccion de entrega
        ''' </summary>
        Property Direccion As String

        ''' <summary>
        '''     Ciudad
        ''' </summary>
        Property Ciudad As String

        ''' <summary>
        '''     Comuna
        ''' </summary>
        Property comuna As String

        ''' <summary>
        '''     Estado de dirección S/N (existe en la direccción del contiene en ctacte)
        ''' </summary>
        Property EstadoDir As String

        ''' <summary>
        '''     Pais
        ''' </summary>
        Property pais As String

        ''' <summary>
        '''     Persona de contacto
        ''' </summary>
        Property Contacto As String

        ''' <summary>
        '''     notas modificacion de documento
        ''' </summary>
        Property FechaModif As Date

        ''' <summary>
        '''     Ultima Fecha de Modificación del Documento
        ''' </summary>
        Property FechaUModif As Date

        ''' <summary>
        '''     Nombre del usuario que modifico el Documento
        ''' </summary>
        Property UsuarioModif As String

        ''' <summary>
        '''     Estampillación de la libreta de cheques y registro del movimiento de
        '''     libreta en la impresión del documento
        ''' </summary>
        Property caja As String

        ''' <summary>
        '''     sap 'PAGOS
        ''' </summary>
        Property CajaOrigen As String

        ''' <summary>
        '''     IDMOVCaja => Identificador del movimiento de caja
        ''' </summary>
        Property IdMovCaja As Double

        ''' <summary>
        '''     sap pagodocto
        ''' </summary>
        Property PagoDocto As Double

        ''' <summary>
        '''     donacion en la moneda original (Ingreso)
        ''' </summary>
        Property Donacion As Double

        ''' <summary>
        '''     Usuario del sistema
        ''' </summary>
        Property Usuario As String

        ''' <summary>
        '''     Tasa original adicional (iimpositem en la tasa)
        ''' </summary>
        Property TasaAcum As Double

        ''' <summary>
        '''     aprobacion de pagos GALNODOR
        ''' </summary>
        Property Aprueba_P As Boolean

        ''' <summary>
        '''     quien aprue
        ''' </summary>
        Property UsuarioAprueb As String

        ''' <summary>
        '''     cuando se aprobó
        ''' </summary>
        Property FechaAprueb As Date

        ''' <summary>
        '''     cadena de conexion a la base
        ''' </summary>
        Property StrConexion As String

        ''' <summary>
        '''     Conexion a base de datos
        ''' </summary>
        Property ConexionGL As SqlConnection

        '// variables extendidas
        ''' <summary>
        '''     si es un documento nuevo
        ''' </summary>
        Property BNuevo As Boolean

        ''' <summary>
        '''     coleccion vigencias    no es usca
        ''' </summary>
        Property CollVigencia As Collection

        ''' <summary>
        '''     ESSAP
        ''' </summary>
        Property EsSap As Boolean

        '//empresa sap
        Property EmpresaSap As String

        ''' <summary>
        '''     variable que determina la no validahavenc
        ''' </summary>
        Property swNoValidaEnc As Boolean

        ''' <summary>
        '''     productos del documento
        ''' </summary>
        Property Productos As Collection

        ''' <summary>
        '''     sys Dkits
        ''' </summary>
        Property DBDetailsKitPrec As Collection

        ''' <summary>
        '''     Collection SYS de Detalles del banco
        ''' </summary>
        Property DBDetailsKit As Collection

        ''' <summary>
        '''     Collecton d eproductos borrados ...
        ''' </summary>
        Property DeletedProductos As Collection

        ''' <summary>
        '''     Collection de formulas
        ''' </summary>
        Property Formulas As Collection

        ''' <summary>
        '''     datawindow
        ''' </summary>
        Property DtGrProductos As DataTable

        ''' <summary>
        '''     DATAWINDOW
        ''' </summary>
        Property DtGrDocumentos As DataTable

        ''' <summary>
        '''     DATAWINDOW
        ''' </summary>
        Property DtGrFormulas As DataTable

        ''' <summary>
        '''     pagos
        ''' </summary>
        Property Pagos As Collection

        ''' <summary>
        ''' Pagos, PagosT and PagosE each have their own Deleted collection and DtGr table, so a
        ''' further payment group needs all three members.
        ''' </summary>
        Property DeletedPagos As Collection

        ''' <summary>
        '''     SysDBMoniProvider
        ''' </summary>
        Property DtGrPagos As DataTable

        ''' <summary>
        '''     pagos
        ''' </summary>
        Property PagosT As Collection

        ''' <summary>
        ''' Companion to PagosT, in the same way DeletedPagos pairs with Pagos.
        ''' </summary>
        Property DeletedPagosT As Collection

        ''' <summary>
        '''     SysDBMoniProvider
        ''' </summary>
        Property DtGrPagosT As DataTable

        ''' <summary>
        '''     pagos
        ''' </summary>
        Property PagosE As Collection

        ''' <summary>
        ''' Companion to PagosE, in the same way DeletedPagos pairs with Pagos.
        ''' </summary>
        Property DeletedPagosE As Collection

        ''' <summary>
        '''     datawindow
        ''' </summary>
        Property DtGrPagosE As DataTable

        ''' <summary>
        '''     series del documento
        ''' </summary>
        Property Series As Collection

        ''' <summary>
        '''     variable para ver si es el valor ha cambiado y poder asi cambia el valor
        ''' </summary>
        Property Save_TipoDocto As String

        ''' <summary>
        '''     variable para ver si es el valor ha cambiado y poder asi cambia el valor
        ''' </summary>
        Property Save_Numero As String

        '//double
        Property Save_Correlativo As Double

        ''' <summary>
        ''' Values captured before editing, so the header can tell which fields changed.
        ''' Save_Correlativo is a Double against the Long Correlativo, exact up to 2^53.
        ''' </summary>
        Property Save_Fecha As Date
        Property Save_IdCtaCte As String
        Property Save_Bodega As String
        Property Save_CodLocal As String
        Property Save_Vendedor As String
        Property Save_CentroCosto As String
        Property Save_FechaVcto As Date
        Property Save_ListaPrecio As String
        ''' <summary>
        ''' Save_Analisis pairs with Analisis, and Save_Analisis1 to 60 pair with Analisis1 to 60.
        ''' </summary>
        Property Save_Analisis As String
        Property Save_Analisis1 As String
        Property Save_Analisis2 As String
        Property Save_Analisis3 As String
        Property Save_Analisis4 As String
        Property Save_Analisis5 As String
        Property Save_Analisis6 As String
        Property Save_Analisis7 As String
        Property Save_Analisis8 As String
        Property Save_Analisis9 As String
        Property Save_Analisis10 As String
        Property Save_Analisis11 As String
        Property Save_Analisis12 As String
        Property Save_Analisis13 As String
        Property Save_Analisis14 As String
        Property Save_Analisis15 As String
        Property Save_Analisis16 As String
        Property Save_Analisis17 As String
        Property Save_Analisis18 As String
        Property Save_Analisis19 As String
        Property Save_Analisis20 As String
        Property Save_Analisis21 As String
        Property Save_Analisis22 As String
        Property Save_Analisis23 As String
        Property Save_Analisis24 As String
        Property Save_Analisis25 As String
        Property Save_Analisis26 As String
        Property Save_Analisis27 As String
        Property Save_Analisis28 As String
        Property Save_Analisis29 As String
        Property Save_Analisis30 As String
        Property Save_Analisis31 As String
        Property Save_Analisis32 As String
        Property Save_Analisis33 As String
        Property Save_Analisis34 As String
        Property Save_Analisis35 As String
        Property Save_Analisis36 As String
        Property Save_Analisis37 As String
        Property Save_Analisis38 As String
        Property Save_Analisis39 As String
        Property Save_Analisis40 As String
        Property Save_Analisis41 As String
        Property Save_Analisis42 As String
        Property Save_Analisis43 As String
        Property Save_Analisis44 As String
        Property Save_Analisis45 As String
        Property Save_Analisis46 As String
        Property Save_Analisis47 As String
        Property Save_Analisis48 As String
        Property Save_Analisis49 As String
        Property Save_Analisis50 As String
        Property Save_Analisis51 As String
        Property Save_Analisis52 As String
        Property Save_Analisis53 As String
        Property Save_Analisis54 As String
        Property Save_Analisis55 As String
        Property Save_Analisis56 As String
        Property Save_Analisis57 As String
        Property Save_Analisis58 As String
        Property Save_Analisis59 As String
        Property Save_Analisis60 As String
        Property save_AdjuntoCla1 As String
        Property save_AdjuntoCla2 As String
        Property save_AdjuntoCla3 As String
        Property save_AdjuntoCla4 As String
        Property save_AdjuntoCla5 As String
        Property save_AdjuntoCla6 As String
        Property save_AdjuntoCla7 As String
        Property save_AdjuntoCla8 As String
        Property save_AdjuntoCla9 As String
        Property save_AdjuntoCla10 As String
        Property save_AdjuntoCla11 As String
        Property save_AdjuntoCla12 As String
        Property save_AdjuntoCla13 As String
        Property save_AdjuntoCla14 As String
        Property save_AdjuntoCla15 As String
        Property save_AdjuntoCla16 As String
        Property save_AdjuntoCla17 As String
        Property save_AdjuntoCla18 As String
        Property save_AdjuntoCla19 As String
        Property save_AdjuntoCla20 As String
        Property save_AdjuntoCla21 As String
        Property save_AdjuntoCla22 As String
        Property save_AdjuntoCla23 As String
        Property save_AdjuntoCla24 As String
        Property save_AdjuntoCla25 As String
        Property save_AdjuntoCla26 As String
        Property save_AdjuntoCla27 As String
        Property save_AdjuntoCla28 As String
        Property save_AdjuntoCla29 As String
        Property save_AdjuntoCla30 As String
        Property Save_Zona As String
        Property Save_TipoCta As String
        Property Save_Moneda As String
        ''' <summary>
        ''' Rates are Doubles, and = fails on tiny representation differences, so compare them with
        ''' the live values after rounding.
        ''' </summary>
        Property Save_Paridad As Double
        Property Save_RefTipoDocto As String
        Property Save_RefCorrelativo As Double
        Property Save_ReferenciaExterna As String
        ''' <summary>
        ''' Snapshots cover the functional, Ingreso and Bimoneda sets. A change check that reads
        ''' only one set misses edits to the others.
        ''' </summary>
        Property Save_Neto As Double
        Property Save_SubTotal As Double
        Property Save_Total As Double
        Property Save_NetoIngreso As Double
        Property Save_SubTotalIngreso As Double
        Property Save_TotalIngreso As Double
        ''' <summary>
        ''' These hold the one-letter codes listed on the live members, where blank is also a valid
        ''' value.
        ''' </summary>
        Property Save_Centraliza As String
        Property Save_Valoriza As String
        Property Save_Costeo As String
        Property Save_Aprobacion As String
        ''' <summary>
        ''' Long snapshots; FactorMontoProyectado has its own snapshot.
        ''' </summary>
        Property Save_PeriodoLibro As Long
        Property Save_FactorMonto As Long
        Property Save_FactorMontoProyectado As Long
        Property Save_TipoCtaCte As String
        Property Save_Glosa As String
        Property Save_Comentario As String
        Property Save_Estado As String
        ''' <summary>
        ''' An unset snapshot date reads Date.MinValue, the same as an unset live date, so equality
        ''' cannot tell never set from unchanged.
        ''' </summary>
        Property Save_FechaEstado As Date
        Property Save_NroMensaje As Double
        Property Save_IdFolioSucursal As String
        Property Save_Vigencia As String
        ''' <summary>
        ''' Boolean snapshots default to False, the same as an unset live flag.
        ''' </summary>
        Property Save_Emitido As Boolean
        Property Save_Adjuntos As Boolean
        Property Save_Direccion As String
        Property Save_Ciudad As String
        Property Save_Comuna As String
        Property Save_EstadoDir As String
        Property Save_Pais As String
        Property Save_Contacto As String
        Property Save_Caja As String
        ''' <summary>
        ''' Save_IdMovCaja is a String while IdMovCaja is a Double. Comparing them under Option
        ''' Strict Off converts with the current culture.
        ''' </summary>
        Property Save_IdMovCaja As String
        Property Save_NetoBimoneda As Double
        Property Save_SubTotalBimoneda As Double
        Property Save_TotalBimoneda As Double
        ''' <summary>
        ''' Pairs with ParidadBimoneda, the rate of the document against the second currency.
        ''' </summary>
        Property Save_ParidadBimoneda As Double

        ''' <summary>
        ''' A switch separate from swNoValidaEnc; the two Booleans are not linked here.
        ''' </summary>
        Property swValidaDocto As Boolean

        '//CLASIFICACIOND EL DOCUMENTO
        Property Clasificacion As String

        'el que recibe el pago de la manga
        Property Comprador As String
    End Interface
End Class
