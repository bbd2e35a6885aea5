Imports System.Data.SqlClient
Imports Xunit
Imports welreLix

''' <summary>
''' Signs in through the Flex32 stand-in, pointed (FLEX32_INI) at a settings file that names the
''' test database.
''' </summary>
Public Class ElvavelParamSeguridadERPTests

    Private Shared Function NuevoParam() As ElvavelParamSeguridadERP
        Dim oParam As New ElvavelParamSeguridadERP
        ' System COMERCIAL and component INGDOCTO match the seg_permiso rows these tests insert.
        oParam.ApComponente = "INGDOCTO"
        oParam.ApVersion = "7.12.0.2"
        oParam.ApSistema = "COMERCIAL"
        Return oParam
    End Function

    <Fact>
    Public Sub CargarSeguridad_firma_y_llena_empresa_usuario_permisos_y_conexion()
        Ejecutar("delete from seg_permiso where empresa='T40'")
        ' The permission string RW-D, read letter by letter.
        Ejecutar("insert into seg_permiso (sistema,componente,empresa,usr,permisos,parametro) values ('COMERCIAL','INGDOCTO','T40','USR40','RW-D','')")
        Dim oParam As ElvavelParamSeguridadERP = NuevoParam()

        ' CargarSeguridad receives the object itself and fills it while FirmarCon is in effect.
        FirmarCon("T40", "USR40", New SqlConnectionStringBuilder(TestDb.ConnectionString).DataSource, Sub() Assert.True(oParam.CargarSeguridad(oParam)))

        Assert.Equal("T40", oParam.ApEmpresa)
        Assert.Equal("USR40", oParam.ApUsuario)
        Assert.Equal("Empresa T40", oParam.ApNombreEmpresa)
        ' The connection is left open and is closed at the end of the test.
        Assert.Equal(ConnectionState.Open, oParam.BdConexionNet.State)
        Assert.Equal(New SqlConnectionStringBuilder(TestDb.ConnectionString).InitialCatalog, oParam.BdBaseDatos)
        ' By position, R allows reading, W writing, - denies executing, and D allows deleting.
        Assert.True(oParam.PermisosAp.Leer)
        Assert.True(oParam.PermisosAp.Grabar)
        Assert.False(oParam.PermisosAp.Ejecutar)
        Assert.True(oParam.PermisosAp.Borrar)
        oParam.BdConexionNet.Close()
    End Sub

    <Fact>
    Public Sub RegistraTransacciones_escribe_AUD_LOG_segun_el_nivel_de_auditoria()
        Dim oConexion As New sConexion
        oConexion.ParamGeneralesSeguridadERP = NuevoParam()
        Ejecutar("delete from AUD_LOG where CodEmpresa='T40'")
        ' An existing log row with CodLog 41 for the company.
        Ejecutar("insert into AUD_LOG (CodEmpresa,CodLog,Usuario,Sistema,Accion,Opcion,Texto) values ('T40',41,'USR40','COMERCIAL','I','INGDOCTO','antes')")

        FirmarCon("T40", "USR40", New SqlConnectionStringBuilder(TestDb.ConnectionString).DataSource, Sub() Assert.True(oConexion.conect()))
        ' Level 1 logs inserts (0) but not annulments (2).
        oConexion.RegistraTransacciones("2", "anula")
        ' With level 1, the insert ("0") is logged and the annulment ("2") is not.
        oConexion.RegistraTransacciones("0", "ingresa")

        Assert.Equal(0, CInt(Ejecutar("select count(*) from AUD_LOG where CodEmpresa='T40' and Texto='anula'")))
        ' The new row gets CodLog 42, the next after the existing 41.
        Assert.Equal(42, CInt(Ejecutar("select CodLog from AUD_LOG where CodEmpresa='T40' and Texto='ingresa' and Accion='I' and Usuario='USR40' and Fecha is not null")))
        oConexion.ParamGeneralesSeguridadERP.BdConexionNet.Close()
    End Sub

    <Fact>
    Public Sub Conect_con_la_base_de_seguridad_rechazada_no_firma()
        Dim oConexion As New sConexion
        oConexion.ParamGeneralesSeguridadERP = NuevoParam()

        ' The stand-in refuses the "*" logon when its settings name no BaseDatosSeguridad.
        FirmarCon("T40", "USR40", New SqlConnectionStringBuilder(TestDb.ConnectionString).DataSource,
                  Sub()
                      Dim sIni As String = Environment.GetEnvironmentVariable("FLEX32_INI")
                      ' Rewrites the settings file named by FLEX32_INI without its
                      ' BaseDatosSeguridad line, before conect runs.
                      IO.File.WriteAllLines(sIni, IO.File.ReadAllLines(sIni).Where(Function(s) Not s.StartsWith("BaseDatosSeguridad=")).ToArray())
                      Assert.False(oConexion.conect())
                  End Sub)
        oConexion.ParamGeneralesSeguridadERP.BdConexionNet.Close()
    End Sub

    <Fact>
    Public Sub PermisosUsuario_lee_las_letras_por_posicion_y_los_parametros_por_texto()
        Dim oConexion As New sConexion
        oConexion.ParamGeneralesSeguridadERP = NuevoParam()
        ' Parameters given as comma-separated text.
        oConexion.ParamGeneralesSeguridadERP.ApPermisosParam = "anula,dsl"

        ' With no connection and an explicit string, the letters come from R--D and the parameters
        ' from ApPermisosParam.
        oConexion.PermisosUsuario(Nothing, "R--D")

        With oConexion.ParamGeneralesSeguridadERP.PermisosAp
            Assert.True(.Leer)
            Assert.False(.Grabar)
            Assert.False(.Ejecutar)
            Assert.True(.Borrar)
            Assert.True(.Parametros.Anula)
            Assert.True(.Parametros.Dsl)
            ' S is expected true and Super false, though neither is in the list.
            Assert.True(.Parametros.S)
            Assert.False(.Parametros.Super)
        End With
    End Sub

    <Fact>
    Public Sub PermisosUsuario_sin_permisos_toma_los_parametros_de_seg_permiso()
        Ejecutar("delete from seg_permiso where empresa='T40'")
        ' Permissions R--- with parameter anula for the company and user set below.
        Ejecutar("insert into seg_permiso (sistema,componente,empresa,usr,permisos,parametro) values ('COMERCIAL','INGDOCTO','T40','USR40','R---','anula')")
        Dim oConexion As New sConexion
        oConexion.ParamGeneralesSeguridadERP = NuevoParam()
        oConexion.ParamGeneralesSeguridadERP.ApEmpresa = "T40"
        oConexion.ParamGeneralesSeguridadERP.ApUsuario = "USR40"

        Using cn As New SqlConnection(TestDb.ConnectionString)
            cn.Open()
            ' Only the connection is passed, so both the letters and the parameters are read from
            ' seg_permiso.
            oConexion.PermisosUsuario(cn)
        End Using

        Assert.True(oConexion.ParamGeneralesSeguridadERP.PermisosAp.Leer)
        Assert.True(oConexion.ParamGeneralesSeguridadERP.PermisosAp.Parametros.Anula)
    End Sub
End Class
