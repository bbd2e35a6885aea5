Namespace elvavelBLPOSCore
''' <summary>
''' One location of a warehouse for a document type. CargarColeccionUbicacionesBodega fills it,
''' keyed Tipodocto/Correlativo/Bodega/ProdBodega.
''' </summary>
Public Class ElvavelUbicacionesBodega
    Implements brimeMex.brimeMex.IUbicacionesBodega
    Public Property Tipodocto As String Implements brimeMex.brimeMex.IUbicacionesBodega.Tipodocto
    Public Property Correlativo As Double Implements brimeMex.brimeMex.IUbicacionesBodega.Correlativo
    Public Property Bodega As String Implements brimeMex.brimeMex.IUbicacionesBodega.Bodega
    Public Property ProdBodega As String Implements brimeMex.brimeMex.IUbicacionesBodega.ProdBodega
    Public Property Ubicacion As String Implements brimeMex.brimeMex.IUbicacionesBodega.Ubicacion
End Class
End Namespace
