Imports Xunit
Imports welreLix.elvavelDAL
Imports welreLix.elvavelDLSecurity

Public Class DataAccessTests

    ''' <summary>
    ''' Rows are written through DataAccess with parameters and read back through the security
    ''' layer, all under the description Prueba 014, which the Finally block deletes.
    ''' </summary>
    <Fact>
    Public Sub Lo_escrito_con_parametros_lo_lee_la_conexion_de_seguridad()
        Dim oDal As New DataAccess With {.ConnectionString = TestDb.ConnectionString}
        Dim oParams As New ParameterCollection
        ' The parameter names are given both with and without "@", and each binds to its
        ' placeholder. The apostrophe in T'14 goes in as a value and comes back unchanged.
        oParams.Add("Conecta", "T'14", "", ParameterDirection.Input, DbType.String)
        oParams.Add("@Descripcion", "Prueba 014", "", ParameterDirection.Input, DbType.String)
        ' A Nothing value is stored as SQL NULL and reads back as DBNull.Value.
        oParams.Add("Servidor", Nothing, "", ParameterDirection.Input, DbType.String)
        Try
            Assert.Equal(1, oDal.ExecNonQuery("INSERT INTO security.seg_conex (Conecta, Descripcion, Servidor) VALUES (@Conecta, @Descripcion, @Servidor)", CommandType.Text, oParams))

            Dim oCore As New elvavelDLSecurityCore
            Dim ds As DataSet = oCore.GetDCSecCnn(TestDb.ConnectionString, "T'14")
            Assert.False(oCore.ErrorFound)
            Assert.Equal(1, ds.Tables(0).Rows.Count)
            Assert.Equal("Prueba 014", ds.Tables(0).Rows(0)("Descripcion"))
            Assert.Equal(DBNull.Value, ds.Tables(0).Rows(0)("Servidor"))

            Using oReader As IDataReader = oDal.ExecDataReader("SELECT Conecta FROM security.seg_conex WHERE Descripcion = 'Prueba 014'", CommandType.Text)
                Assert.True(oReader.Read())
                Assert.Equal("T'14", oReader("Conecta"))
            End Using

            ' Port 1 with a 2-second timeout cannot connect. GetDCSecCnn then returns Nothing and
            ' reports the failure through ErrorFound and Status instead of throwing.
            Assert.Null(oCore.GetDCSecCnn("Server=127.0.0.1,1;Database=suite;User ID=sa;Password=x;Connect Timeout=2", "T'14"))
            Assert.True(oCore.ErrorFound)
            Assert.StartsWith("No se pudo recuperar DataSet de seg_Empresa", oCore.Status)
        Finally
            oDal.ExecNonQuery("DELETE FROM security.seg_conex WHERE Descripcion = 'Prueba 014'", CommandType.Text)
        End Try
    End Sub

End Class
