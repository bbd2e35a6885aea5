Imports System.Data.SqlClient
Imports Xunit
Imports zennoTec
Imports Doc = brimeMex.brimeMex

''' <summary>
''' The product lookup of the POS layer (ValidaProductos), as a document line's validation runs it:
''' by product code, bar code or account product code, on the document's own connection.
''' </summary>
Public Class ValidaProductosTests
    Private Const Emp As String = "T37V"

    Private Shared Function Abrir() As SqlConnection
        Dim cn As New SqlConnection(TestDb.ConnectionString)
        cn.Open()
        For Each t In {"Producto", "TipoDocumentoProd"}
            Ejecutar("DELETE FROM " & t & " WHERE Empresa = @p0", Emp)
        Next
        Ejecutar("INSERT INTO Producto (Empresa, Producto, Glosa, TipoProducto, Unidad, Decimales) VALUES (@p0, 'P1', 'Tornillo', 'NORMAL', 'UN', 0)", Emp)
        Ejecutar("INSERT INTO TipoDocumentoProd (Empresa, TipoDocto, TipoProducto) VALUES (@p0, 'FV', 'NORMAL')", Emp)
        Return cn
    End Function

    Private Shared Function Acceso(cn As SqlConnection, esSap As Boolean) As elvavelPOSDA_Documentos
        Dim d = Ficticio.Nuevo(Of Doc.Idocumento)()
        d.ConexionGL = cn : d.Empresa = Emp : d.TipoDocto = "FV" : d.IdCtacte = "C1" : d.EsSap = esSap : d.Fecha = #3/5/2024#
        Dim da As New elvavelPOSDA_Documentos
        da.Documento = d
        da.Curtipodocto = Ficticio.Nuevo(Of Doc.ITipoDocumento)()
        Return da
    End Function

    Private Shared Function Buscar(da As elvavelPOSDA_Documentos, codigo As String, ctacte As Boolean) As Char
        Dim p = Ficticio.Nuevo(Of Doc.IDocumentoD)()
        p.DefProd = Ficticio.Nuevo(Of Doc.IProductosLD)()
        Return da.ValidaProductos(codigo, p, ctacte, ctacte, "")
    End Function

    ' A code that no lookup finds leaves the connection free for the next line's lookup.
    <Fact>
    Public Sub Un_codigo_inexistente_no_deja_ocupada_la_conexion()
        Using cn = Abrir()
            Dim da = Acceso(cn, False)
            Assert.Equal({"0"c, "1"c}, {Buscar(da, "X9", False), Buscar(da, "P1", False)})
        End Using
    End Sub

    ' A SAP branch reads its product table by code alone, also where accounts manage products.
    <Fact>
    Public Sub Un_producto_Sap_se_busca_solo_por_su_codigo()
        Using cn = Abrir()
            Dim da = Acceso(cn, True)
            Assert.Equal({"1"c, "0"c}, {Buscar(da, "P1", True), Buscar(da, "X9", False)})
        End Using
    End Sub
End Class
