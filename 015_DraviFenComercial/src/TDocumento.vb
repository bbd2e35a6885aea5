Imports System.Data.SqlClient

''' <summary>
''' Documento grabado (tablas documento y documentod) como lo lee el informe de recepción de
''' DraviFen.Servicios.ConsultaReporte: ReadDocto de GenDocumento trae el encabezado y las líneas,
''' y Details(i).Producto da la fila de la tabla producto del producto de la línea i.
''' </summary>
Public Class TDocumento
    Inherits GenDocumento

    Private ReadOnly gConexion As String
    ' El producto de cada línea se lee una vez, en la primera llamada a Details de esa línea.
    Private ReadOnly gLineas As New Dictionary(Of TDocumentoDetalle, Linea)

    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal QueryTimeOut As String, ByVal Usuario As String)
        MyBase.New(Empresa, StrConexion, QueryTimeOut, Usuario)
        gConexion = StrConexion
    End Sub

    ''' <summary>
    ''' La línea Index (desde 1) del documento, con su producto.
    ''' </summary>
    Public Shadows Function Details(ByVal Index As Integer) As Linea
        Dim oDetalle As TDocumentoDetalle = MyBase.Details(Index)
        Dim oLinea As Linea = Nothing
        If Not gLineas.TryGetValue(oDetalle, oLinea) Then
            oLinea = New Linea(oDetalle, Empresa, gConexion)
            gLineas.Add(oDetalle, oLinea)
        End If
        Return oLinea
    End Function

    Public Class Linea
        Public ReadOnly Detalle As TDocumentoDetalle
        Public ReadOnly Producto As Fila

        Friend Sub New(ByVal oDetalle As TDocumentoDetalle, ByVal Empresa As String, ByVal StrConexion As String)
            Dim dt As New DataTable
            Detalle = oDetalle
            Using da As New SqlDataAdapter("select * from producto where empresa = @empresa and producto = @producto", StrConexion)
                da.SelectCommand.Parameters.AddWithValue("@empresa", Empresa)
                da.SelectCommand.Parameters.AddWithValue("@producto", oDetalle.Producto)
                da.Fill(dt)
            End Using
            Producto = New Fila(dt)
        End Sub
    End Class

    ''' <summary>
    ''' Los valores de la primera fila de una tabla, por número de columna (desde 0); "" si no hay fila.
    ''' </summary>
    Public Class Fila
        Private ReadOnly gFila As DataRow

        Friend Sub New(ByVal dt As DataTable)
            If dt.Rows.Count > 0 Then gFila = dt.Rows(0)
        End Sub

        Default Public ReadOnly Property TextValue(ByVal Column As Integer) As String
            Get
                If gFila Is Nothing Then Return ""
                Return gFila(Column).ToString
            End Get
        End Property
    End Class
End Class
