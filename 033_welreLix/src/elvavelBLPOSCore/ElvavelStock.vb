' Loads stock data for a product through a data-access object and keeps the result for display,
' alongside plain properties that describe one stock record. LeerStocks holds the only logic. It
' passes the lookup to elvavelPOSDA_Stock, shows a message box when the load fails or finds
' nothing, and on success stores the loaded DataSet in DS and its first table in DtGrStocks. The
' other properties only hold values set by callers, and LeerStocks reads none of them.
Imports System.Data.SqlClient
Imports zennoTec
Imports brimeMex.brimeMex
Namespace elvavelBLPOSCore
Public Class ElvavelStock
  Implements IStock

  Private pStrConeccion As String
  Private pConexionGL As SqlConnection
  Private pEmpresa As String
  Private pEsSap As Boolean
  Private pProducto As String
  Private pDescripcion As String
  Private pBodega As String
  Private pStock As Double
  Private pDisponible As Double
  Private pStockMinimo As Double
  Private pStockMaximo As Double
  ''' <summary>
  ''' These status codes are compared against the result of LoadStock, and LeerStocks returns them
  ''' to its caller: "0" means no data, "1" means loaded and "2" means error.
  ''' </summary>
  Private ReturnVac As Char = "0"c
  Private ReturnOk As Char = "1"c
  Private ReturnErr As Char = "2"c

  ''' <summary>
  ''' DS is set only when a load succeeds, so after an empty or failed load it keeps its previous
  ''' value, or Nothing.
  ''' </summary>
  Public DS As DataSet
  Private pDtGrStocks As DataTable

  ''' <summary>
  ''' The stock argument, not Me, is handed to the data-access object, so the record it fills can be
  ''' a different instance from the one being called.
  ''' </summary>
  Public Function LeerStocks(ByVal stock As ElvavelStock, ByVal producto As String, ByVal descripcion As String, ByVal bodega As String) As Char

    Dim pStockDA As New elvavelPOSDA_Stock
    pStockDA.stock = stock

    Dim res As Char = pStockDA.LoadStock(producto, descripcion, bodega)

    ' Only "2" and "0" are handled here. Any other code from LoadStock falls through to the
    ' success path and returns "1".
    Select Case res
      Case ReturnErr
        MsgBox("Error al obtener los datos del producto", MsgBoxStyle.Critical, "Consulta de Stock")
        Return ReturnErr
      Case ReturnVac
        MsgBox("No existen datos del producto", MsgBoxStyle.Information, "Consulta de Stock")
        Return ReturnVac
    End Select
    DS = pStockDA.ReturnDS
    ' This step needs a DataSet with at least one table, because the grid always shows table 0.
    pDtGrStocks = DS.Tables(0)
    Return ReturnOk
  End Function

  Public Property Bodega() As String Implements IStock.Bodega
    Get
      Return pBodega
    End Get
    Set(ByVal Value As String)
      pBodega = Value
    End Set
  End Property

  Public Property ConexionGL() As SqlConnection Implements IStock.ConexionGL
    Get
      Return pConexionGL
    End Get
    Set(ByVal Value As SqlConnection)
      pConexionGL = Value
    End Set
  End Property

  Public Property Descripcion() As String Implements IStock.Descripcion
    Get
      Return pDescripcion
    End Get
    Set(ByVal Value As String)
      pDescripcion = Value
    End Set
  End Property

  Public Property Disponible() As Double Implements IStock.Disponible
    Get
      Return pDisponible
    End Get
    Set(ByVal Value As Double)
      pDisponible = Value
    End Set
  End Property

  Public Property Empresa() As String Implements IStock.Empresa
    Get
      Return pEmpresa
    End Get
    Set(ByVal Value As String)
      pEmpresa = Value
    End Set
  End Property

  Public Property Producto() As String Implements IStock.Producto
    Get
      Return pProducto
    End Get
    Set(ByVal Value As String)
      pProducto = Value
    End Set
  End Property

  Public Property Stock() As Double Implements IStock.Stock
    Get
      Return pStock
    End Get
    Set(ByVal Value As Double)
      pStock = Value
    End Set
  End Property

  Public Property StockMaximo() As Double Implements IStock.StockMaximo
    Get
      Return pStockMaximo
    End Get
    Set(ByVal Value As Double)
      pStockMaximo = Value
    End Set
  End Property

  Public Property StockMinimo() As Double Implements IStock.StockMinimo
    Get
      Return pStockMinimo
    End Get
    Set(ByVal Value As Double)
      pStockMinimo = Value
    End Set
  End Property

  Public Property StrConexion() As String Implements IStock.StrConexion
    Get
      Return pStrConeccion
    End Get
    Set(ByVal Value As String)
      pStrConeccion = Value
    End Set
  End Property

  Public Property EsSap() As Boolean Implements IStock.EsSap
    Get
      Return pEsSap
    End Get
    Set(ByVal Value As Boolean)
      pEsSap = Value
    End Set
  End Property


  Public Property DtGrStocks() As DataTable Implements IStock.DtGrStocks
    Get
      Return pDtGrStocks
    End Get
    Set(ByVal Value As DataTable)
      pDtGrStocks = Value
    End Set
  End Property
End Class
End Namespace
