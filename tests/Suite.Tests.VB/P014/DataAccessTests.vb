Imports Xunit
Imports welreLix.elvavelDAL
Imports welreLix.elvavelDLSecurity

Public Class DataAccessTests

    <Fact>
    Public Sub La_configuracion_del_programa_se_lee_se_reescribe_y_da_la_conexion()
        Dim sFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(sFile, "<?xml version=""1.0""?><configuration><appSettings><add key=""ConnectionString"" value=""SERVER=a;"" /><add key=""ExportaAscii"" value=""True"" /></appSettings></configuration>")
        Try
            Dim sStatus As String = ""
            Dim oConf As New ElvavelConfig.Settings With {.FilePath = sFile}
            Assert.True(oConf.Read(sStatus))
            Assert.True(oConf.GetBool("ExportaAscii"))
            Assert.False(oConf.GetBool("EsProcesoPDB"))
            Assert.Equal("", oConf.GetString("RUC"))
            oConf.SetValue("ConnectionString", "SERVER=b;")
            oConf.SetValue("RUC", "76")

            Dim oOtra As New ElvavelConfig.Settings With {.FilePath = sFile}
            Dim oDal As New DataAccess
            oDal.SetConfig(oOtra)
            Assert.Equal("SERVER=b;", oDal.ConnectionString)
            Assert.Equal("76", oOtra.GetString("RUC"))

            oConf.FilePath = sFile & ".no"
            Assert.False(oConf.Read(sStatus))
            Assert.NotEqual("", sStatus)
        Finally
            IO.File.Delete(sFile)
        End Try
    End Sub

    <Fact>
    Public Sub Lo_escrito_con_parametros_lo_lee_la_conexion_de_seguridad()
        Dim oDal As New DataAccess With {.ConnectionString = TestDb.ConnectionString}
        Dim oParams As New ParameterCollection
        oParams.Add("Conecta", "T'14", "", ParameterDirection.Input, DbType.String)
        oParams.Add("@Descripcion", "Prueba 014", "", ParameterDirection.Input, DbType.String)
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

            Assert.Null(oCore.GetDCSecCnn("Server=127.0.0.1,1;Database=suite;User ID=sa;Password=x;Connect Timeout=2", "T'14"))
            Assert.True(oCore.ErrorFound)
            Assert.StartsWith("No se pudo recuperar DataSet de seg_Empresa", oCore.Status)
        Finally
            oDal.ExecNonQuery("DELETE FROM security.seg_conex WHERE Descripcion = 'Prueba 014'", CommandType.Text)
        End Try
    End Sub

End Class
