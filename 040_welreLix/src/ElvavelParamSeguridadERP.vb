''' <summary>
''' A program's security parameters. The program sets ApSistema, ApComponente and ApVersion, and
''' CargarSeguridad signs it in through sConexion.conect, which fills the rest: company, user, the
''' open .NET connection and the user's permissions.
''' </summary>
Public Class ElvavelParamSeguridadERP
    Implements IParamSeguridadERP

    Public Property ApComponente As String Implements IParamSeguridadERP.ApComponente
    Public Property ApSistema As String Implements IParamSeguridadERP.ApSistema
    Public Property ApVersion As String Implements IParamSeguridadERP.ApVersion
    Public Property ApEmpresa As String Implements IParamSeguridadERP.ApEmpresa
    Public Property ApLinea As String Implements IParamSeguridadERP.ApLinea
    Public Property ApNivelAuditoria As String Implements IParamSeguridadERP.ApNivelAuditoria
    Public Property ApNombreEmpresa As String Implements IParamSeguridadERP.ApNombreEmpresa
    Public Property ApPassword As String Implements IParamSeguridadERP.ApPassword
    Public Property ApPermisos As String Implements IParamSeguridadERP.ApPermisos
    Public Property ApPermisosParam As String Implements IParamSeguridadERP.ApPermisosParam
    Public Property ApUsuario As String Implements IParamSeguridadERP.ApUsuario
    Public Property BdTipoBD As String Implements IParamSeguridadERP.BdTipoBD
    Public Property BdStrConexionNet As String Implements IParamSeguridadERP.BdStrConexionNet
    Public Property BdConexionNet As System.Data.SqlClient.SqlConnection Implements IParamSeguridadERP.BdConexionNet
    Public Property BdStrConexionODBC As String Implements IParamSeguridadERP.BdStrConexionODBC
    Public Property BdServidor As String Implements IParamSeguridadERP.BdServidor
    Public Property BdBaseDatos As String Implements IParamSeguridadERP.BdBaseDatos
    Public Property BdUsuario As String Implements IParamSeguridadERP.BdUsuario
    Public Property BdPassword As String Implements IParamSeguridadERP.BdPassword
    Public Property BdUsuarioSeg As String Implements IParamSeguridadERP.BdUsuarioSeg
    Public Property BdPasswordSeg As String Implements IParamSeguridadERP.BdPasswordSeg
    Public Property PermisosAp As IPermisosAP = New ElvavelPermisosAP Implements IParamSeguridadERP.PermisosAp

    ''' <summary>
    ''' Runs both logons into oParam (the caller passes itself) and returns False when a logon or
    ''' connection fails.
    ''' </summary>
    Public Function CargarSeguridad(ByVal oParam As IParamSeguridadERP) As Boolean
        Dim oConexion As New sConexion

        oConexion.ParamGeneralesSeguridadERP = oParam
        Return oConexion.conect()
    End Function
End Class
