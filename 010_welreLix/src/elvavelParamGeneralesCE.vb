' Declares contracts only, with no behaviour. A security and session record exposes PermisosAp, a
' set of rights whose Parametros property holds further Boolean flags, so callers reach those
' flags through that chain. Two further contracts pair a company string with Collection lookups or
' configuration and a SQL Server connection. A last contract describes a single parameter row with
' text and numeric slots.
Imports System
Imports Microsoft.VisualBasic
''' <summary>
''' The interfaces are nested in this class, so other modules name them through it, as in
''' elvavelParamGeneralesCE.IPermisosAP.
''' </summary>
Public Class elvavelParamGeneralesCE
    ''' <summary>
    ''' Groups application identity, user credentials and database settings; the database is
    ''' described several ways at once, as a .NET connection string, an ODBC string, separate server
    ''' and catalog values, or an open SqlConnection.
    ''' </summary>
    Public Interface IParamSeguridadERP
        Property ApComponente() As String
        Property ApSistema() As String
        Property ApVersion() As String
        Property ApEmpresa() As String
        Property ApLinea() As String
        Property ApNivelAuditoria() As String
        Property ApNombreEmpresa() As String
        Property ApPassword() As String
        Property ApPermisos() As String
        Property ApPermisosParam() As String
        Property ApUsuario() As String
        Property BdTipoBD() As String
        Property BdStrConexionNet() As String
        Property BdConexionNet() As System.Data.SqlClient.SqlConnection
        Property BdStrConexionODBC() As String
        Property BdServidor() As String
        Property BdBaseDatos() As String
        Property BdUsuario() As String
        Property BdPassword() As String
        Property BdUsuarioSeg() As String
        Property BdPasswordSeg() As String
        ''' <summary>
        ''' Nesting the rights contract here lets one session object carry both its settings and its
        ''' permissions.
        ''' </summary>
        Property PermisosAp() As IPermisosAP
    End Interface

    ''' <summary>
    ''' Four Boolean rights, with the finer flag set reached through Parametros.
    ''' </summary>
    Public Interface IPermisosAP
        Property Grabar() As Boolean
        Property Borrar() As Boolean
        Property Leer() As Boolean
        Property Ejecutar() As Boolean
        Property Parametros() As IParametrosAP
    End Interface

    Public Interface IParametrosAP
        Property Anula() As Boolean
        Property BDNT() As Boolean
        Property BR() As Boolean
        Property Descentraliza() As Boolean
        Property I() As Boolean
        Property Deshacer() As Boolean
        Property Integra() As Boolean
        Property Reemitir() As Boolean
        Property S() As Boolean
        Property V() As Boolean
        Property Super() As Boolean
        Property Dsl() As Boolean
        Property Pme() As Boolean
    End Interface

    Public Interface IParamGeneralesERP
        Property Empresa() As String
        ''' <summary>
        ''' Collection resolves to Microsoft.VisualBasic.Collection through the Imports above, so
        ''' items are untyped and indexed from one or looked up by key.
        ''' </summary>
        Property Comuna() As Collection
        Property Ciudad() As Collection
        Property Moneda() As Collection
        Property Banco() As Collection
        Property Area() As Collection
        Property Nacion() As Collection
        Property ConexionGL() As System.Data.SqlClient.SqlConnection
    End Interface
    Public Interface IParamConfigEmpresaERP
        Property Empresa() As String
        Property ConfigEmpresa() As Collection
        Property ConexionGL() As System.Data.SqlClient.SqlConnection
    End Interface
    ''' <summary>
    ''' One parameter row: a code and description plus six text slots and five Double values.
    ''' </summary>
    Public Interface IParametrosERP
        Property Codigo() As String
        Property Descripcion() As String
        Property Nemotecnico() As String
        Property Texto() As String
        Property Texto1() As String
        Property Texto2() As String
        Property Texto3() As String
        Property Texto4() As String
        Property Texto5() As String
        Property Valor1() As Double
        Property Valor2() As Double
        Property Valor3() As Double
        Property Valor4() As Double
        Property Valor5() As Double
    End Interface
End Class
