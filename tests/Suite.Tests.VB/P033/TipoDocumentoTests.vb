Imports System.Data.SqlClient
Imports Xunit
Imports welreLix.elvavelBLPOSCore

''' <summary>
''' The document types the integration reads: all those of the company for the user, then the
''' types that may follow the origin type.
''' </summary>
Public Class TipoDocumentoTests
    Private Const Emp As String = "T33"

    ' NV leads to FV, which numbers its documents, to GD, which does not, and from the "*" row
    ' to nothing; OC leads to FV.
    Private Shared Function Preparar(cn As SqlConnection) As ElvavelTipoDocumento
        For Each t In {"TipoDocumentoRel", "TipoDocumentoSeg", "TipoDocumento"}
            Ejecutar("DELETE FROM " & t & " WHERE Empresa = @p0", Emp)
        Next
        Ejecutar("INSERT INTO TipoDocumento (Empresa, TipoDocto, Sistema, Clase, AsignaNumero, Vigente, FactorMonto, FactorInventario, FactorInvProyectado, FactorMontoProyectado) VALUES " &
                     "(@p0, 'NV', 'VENTAS', 'Nota de Venta', 'S', 'S', 0, 0, 1, 0), (@p0, 'FV', 'VENTAS', 'Factura', 'S', 'S', 1, -1, 0, 0), " &
                     "(@p0, 'GD', 'VENTAS', 'Guia', 'N', 'S', 0, -1, 0, 0), (@p0, 'OC', 'COMPRAS', 'Orden de Compra', 'S', 'S', 0, 0, 1, 0)", Emp)
        Ejecutar("INSERT INTO TipoDocumentoRel (Empresa, TipoDoctoOrigen, TipoDoctoDestino) VALUES (@p0, 'NV', 'FV'), (@p0, 'NV', 'GD'), (@p0, '*', 'NV'), (@p0, 'OC', 'FV')", Emp)
        Dim td As New ElvavelTipoDocumento
        td.ConexionGL = cn
        td.Empresa = Emp
        td.LeerTipoDoctosSistema(td, "ana", "(TODOS)")
        Return td
    End Function

    <Fact>
    Public Sub LeerTipoDoctosPosterior_da_los_tipos_que_siguen_al_origen_y_numeran()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Dim td = Preparar(cn)
            Assert.Equal(4, td.DBTipoDoctos.Count)
            td.LeerTipoDoctosPosterior(td, "NV", "ana")
            Assert.Equal(1, td.DBTipoDoctosPost.Count)
            Dim fv As ElvavelTipoDocumento = td.DBTipoDoctosPost("FV")
            Assert.Same(td.DBTipoDoctos("FV"), fv)
            Assert.Equal(-1L, fv.FactorInventario)
            td.LeerTipoDoctosPosterior(td, "FV", "ana")
            Assert.Equal(0, td.DBTipoDoctosPost.Count)
        End Using
    End Sub
End Class
