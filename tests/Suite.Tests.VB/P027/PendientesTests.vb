Imports System.Data.SqlClient
Imports Xunit
Imports welreLix

''' <summary>
''' The pending documents that WIntegracion lists and checks before it generates the next
''' document: approved, in force, of a type the user may use, with lines not fully assigned.
''' </summary>
Public Class PendientesTests
    Private Const Emp As String = "T27"

    Private Shared Sub Ejecutar(cn As SqlConnection, sql As String)
        Using cmd As New SqlCommand(sql, cn)
            cmd.Parameters.AddWithValue("@e", Emp)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Order 1 has 2 of 5 units delivered, order 2 all of them; type NV is open to every user and
    ' type RE only to another one.
    Private Shared Function Preparar(cn As SqlConnection) As elvavelComercial
        For Each t In {"DocumentoD", "Documento", "TipoDocumento", "TipoDocumentoSeg", "CtaCte"}
            Ejecutar(cn, "DELETE FROM " & t & " WHERE Empresa = @e")
        Next
        Ejecutar(cn, "INSERT INTO TipoDocumento (Empresa, TipoDocto, Cliente, Proveedor, Emision) VALUES (@e, 'NV', 'S', 'N', 'N'), (@e, 'RE', 'S', 'N', 'N')")
        Ejecutar(cn, "INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr) VALUES (@e, 'NV', '*'), (@e, 'RE', 'otro')")
        Ejecutar(cn, "INSERT INTO CtaCte (Empresa, CtaCte, TipoCtaCte, CodLegal, RazonSocial, AgruparDoctoSig) VALUES (@e, 'C1', 'CLIENTE', '11111111-1', 'Cliente Uno', 'N')")
        Ejecutar(cn, "INSERT INTO Documento (Empresa, TipoDocto, Correlativo, Numero, CtaCte, IdCtaCte, Fecha, FechaVcto, Total, Aprobacion, Vigencia, Emitido) VALUES " &
                     "(@e, 'NV', 1, '101', 'C1', 'C1', '2024-03-05', '2024-04-04', 100, 'S', 'S', 'N'), (@e, 'NV', 2, '102', 'C1', 'C1', '2024-03-05', '2024-04-04', 100, 'S', 'S', 'N'), " &
                     "(@e, 'RE', 1, '201', 'C1', 'C1', '2024-03-05', '2024-04-04', 100, 'S', 'S', 'N')")
        Ejecutar(cn, "INSERT INTO DocumentoD (Empresa, TipoDocto, Correlativo, Secuencia, Cantidad, CantidadAsignada, SubTotal, MontoAsignado) VALUES " &
                     "(@e, 'NV', 1, 1, 5, 2, 100, 0), (@e, 'NV', 2, 1, 5, 5, 100, 0), (@e, 'RE', 1, 1, 5, 0, 100, 0)")
        Dim com As New elvavelComercial
        com.Empresa = Emp
        com.ConexionGL = cn
        com.DSimple = False
        Return com
    End Function

    <Fact>
    Public Sub LeerDocumentosPendientes_da_los_del_tipo_con_saldo_si_el_usuario_puede_usarlo()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Dim com = Preparar(cn)
            Assert.Equal("1"c, com.LeerDocumentosPendientes("ana", com, "NV", #1/1/1900#, #1/1/1900#, "", "", ""))
            Assert.Equal({"NV/101/Cliente Uno"}, com.DtGrDoctos.Rows.Cast(Of DataRow).Select(Function(r) r("Tipo") & "/" & r("Numero") & "/" & r("RazonSocial")))
            Assert.Equal("0"c, com.LeerDocumentosPendientes("ana", com, "RE", #1/1/1900#, #1/1/1900#, "", "", ""))
        End Using
    End Sub

    <Fact>
    Public Sub VerificarDoctoPendiente_rechaza_el_documento_ya_asignado()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Dim com = Preparar(cn)
            com.VerificarDoctoPendiente("ana", com, "NV", "1")
            Assert.True(com.pVerifOK)
            com.VerificarDoctoPendiente("ana", com, "NV", "2")
            Assert.False(com.pVerifOK)
        End Using
    End Sub
End Class
