Imports System.Data.SqlClient
Imports Xunit
Imports welreLix

''' <summary>
''' The pending documents that WIntegracion lists and checks before it generates the next
''' document: approved, in force, of a type the user may use, with lines not fully assigned.
''' </summary>
Public Class PendientesTests
    ''' <summary>
    ''' Company code that every delete and insert below is scoped to, so these rows stay apart from
    ''' the data of other test classes in the same database.
    ''' </summary>
    Private Const Emp As String = "T27"

    ' Order 1 has 2 of 5 units delivered, order 2 all of them; type NV is open to every user and
    ' type RE only to another one.
    Private Shared Function Preparar(cn As SqlConnection) As elvavelComercial
        ' Each run starts from only the rows inserted below, with the detail lines cleared along
        ' with their headers, types, type permissions and accounts.
        For Each t In {"DocumentoD", "Documento", "TipoDocumento", "TipoDocumentoSeg", "CtaCte"}
            Ejecutar("DELETE FROM " & t & " WHERE Empresa = @p0", Emp)
        Next
        Ejecutar("INSERT INTO TipoDocumento (Empresa, TipoDocto, Cliente, Proveedor, Emision) VALUES (@p0, 'NV', 'S', 'N', 'N'), (@p0, 'RE', 'S', 'N', 'N')", Emp)
        ' The '*' user opens NV to anyone, while RE is granted only to 'otro', so user "ana" may
        ' not use RE.
        Ejecutar("INSERT INTO TipoDocumentoSeg (Empresa, TipoDocto, Usr) VALUES (@p0, 'NV', '*'), (@p0, 'RE', 'otro')", Emp)
        Ejecutar("INSERT INTO CtaCte (Empresa, CtaCte, TipoCtaCte, CodLegal, RazonSocial, AgruparDoctoSig) VALUES (@p0, 'C1', 'CLIENTE', '11111111-1', 'Cliente Uno', 'N')", Emp)
        Ejecutar("INSERT INTO Documento (Empresa, TipoDocto, Correlativo, Numero, CtaCte, IdCtaCte, Fecha, FechaVcto, Total, Aprobacion, Vigencia, Emitido) VALUES " &
                     "(@p0, 'NV', 1, '101', 'C1', 'C1', '2024-03-05', '2024-04-04', 100, 'S', 'S', 'N'), (@p0, 'NV', 2, '102', 'C1', 'C1', '2024-03-05', '2024-04-04', 100, 'S', 'S', 'N'), " &
                     "(@p0, 'RE', 1, '201', 'C1', 'C1', '2024-03-05', '2024-04-04', 100, 'S', 'S', 'N')", Emp)
        ' The balance is Cantidad less CantidadAsignada: NV 1 has 5 - 2 = 3 units pending, NV 2
        ' has 5 - 5 = 0 and is fully assigned, and RE 1 has 5 pending.
        Ejecutar("INSERT INTO DocumentoD (Empresa, TipoDocto, Correlativo, Secuencia, Cantidad, CantidadAsignada, SubTotal, MontoAsignado) VALUES " &
                     "(@p0, 'NV', 1, 1, 5, 2, 100, 0), (@p0, 'NV', 2, 1, 5, 5, 100, 0), (@p0, 'RE', 1, 1, 5, 0, 100, 0)", Emp)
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
            ' '1' reports that pending documents were found; of the two NV orders only order 1
            ' still has a balance.
            Assert.Equal("1"c, com.LeerDocumentosPendientes("ana", com, "NV", #1/1/1900#, #1/1/1900#, "", "", ""))
            ' One grid row per pending document, so the single row shows order 2 was left out.
            Assert.Equal({"NV/101/Cliente Uno"}, com.DtGrDoctos.Rows.Cast(Of DataRow).Select(Function(r) r("Tipo") & "/" & r("Numero") & "/" & r("RazonSocial")))
            ' RE 1 still has 5 units pending, yet the answer is '0' because its type is not
            ' granted to ana.
            Assert.Equal("0"c, com.LeerDocumentosPendientes("ana", com, "RE", #1/1/1900#, #1/1/1900#, "", "", ""))
        End Using
    End Sub

    <Fact>
    Public Sub VerificarDoctoPendiente_rechaza_el_documento_ya_asignado()
        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            Dim com = Preparar(cn)
            ' Order 1, with 3 units open, sets pVerifOK to True; order 2, fully assigned, sets it
            ' to False.
            com.VerificarDoctoPendiente("ana", com, "NV", "1")
            Assert.True(com.pVerifOK)
            com.VerificarDoctoPendiente("ana", com, "NV", "2")
            Assert.False(com.pVerifOK)
        End Using
    End Sub
End Class
