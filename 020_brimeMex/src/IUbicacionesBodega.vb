Option Strict Off
Option Explicit On
Partial Public Class brimeMex
    ''' <summary>
    ''' Per the key comments, the keys are Tipodocto, Correlativo and Bodega. Correlativo is a
    ''' Double, exact for whole numbers only up to 2^53.
    ''' </summary>
    Public Interface IUbicacionesBodega

        '//*******llaves
        ''' <summary>
        '''     Tipo de Documento
        ''' </summary>
        Property Tipodocto As String

        ''' <summary>
        '''     Numero de correlativo de Documento
        ''' </summary>
        Property Correlativo As Double

        ''' <summary>
        '''     Codigo de bodega
        ''' </summary>
        Property Bodega As String

        '//BODEGA DE PRODUCTO
        Property ProdBodega As String

        '//ubicacion
        Property Ubicacion As String

    End Interface
End Class
