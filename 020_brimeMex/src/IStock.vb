' Declares one product's stock figures for a Bodega along with its own connection data;
' StrConexion and ConexionGL repeat the pair declared in IAperturaCaja.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class brimeMex
    Public Interface IStock
        Property Producto As String
        Property Descripcion As String
        Property Bodega As String
        Property Stock As Double
        Property Disponible As Double
        Property StockMinimo As Double
        Property StockMaximo As Double
        Property Empresa As String
        Property StrConexion As String
        Property ConexionGL As SqlConnection
        Property EsSap As Boolean
        ''' <summary>
        ''' DtGrStocks is a DataTable, held beside the single Stock and Disponible Doubles.
        ''' </summary>
        Property DtGrStocks As DataTable
    End Interface
End Class
