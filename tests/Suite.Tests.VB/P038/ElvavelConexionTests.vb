Imports System.Data.SqlClient
Imports Xunit

''' <summary>
''' Signs in through the Flex32 stand-in, pointed (FLEX32_INI) at a settings file that names the
''' test database.
''' </summary>
Public Class ElvavelConexionTests

    <Fact>
    Public Sub Logon_deja_la_empresa_el_usuario_y_una_conexion_SqlClient_que_abre()
        Dim oCnn As New SqlConnectionStringBuilder(TestDb.ConnectionString)
        ' FirmarCon takes company, user and the server of the test database, and the lambda runs
        ' inside it.
        FirmarCon("T38", "ANA", oCnn.DataSource, Sub()
            Dim oLogin As New DraviFen.Servicios.ElvavelConexion
            Dim sMensaje As String = Nothing

            ' Logon returns 1 and leaves sMensaje empty when the sign-in works.
            Assert.Equal(1L, oLogin.Logon("COMERCIAL", "INYECTADOCUMENTO ", "7.12", sMensaje))
            Assert.Equal("", sMensaje)
            Assert.Equal("T38", CStr(oLogin.CodigoEmpresa))
            Assert.Equal("ANA", CStr(oLogin.CodigoUsuario))
            Assert.Equal("Empresa T38", CStr(oLogin.NombreEmpresa))
            Assert.Equal(30L, oLogin.TimeOut)
            ' The connection string that Logon returns must open and land on the test database's
            ' catalog.
            Using cn As New SqlConnection(CStr(oLogin.StringConexion))
                cn.Open()
                Assert.Equal(oCnn.InitialCatalog, cn.Database)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub Un_logon_rechazado_devuelve_Cancel_con_su_mensaje()
        ' An empty server name makes the logon fail.
        FirmarCon("T38", "ANA", "", Sub()
            Dim sMensaje As String = Nothing
            ' The rejected logon returns the Cancel value of Results as a Long.
            Assert.Equal(CLng(DraviFen.Servicios.Results.Cancel), New DraviFen.Servicios.ElvavelConexion().Logon("COMERCIAL", "INYECTADOCUMENTO ", "7.12", sMensaje))
            Assert.Equal("Imposible establecer conexion con Raltaren ERP", sMensaje)
        End Sub)
    End Sub

End Class
