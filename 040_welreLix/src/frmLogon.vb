' Logon dialog that exposes company, user and status strings plus a cancel flag through read-only
' properties, for the caller to read after the form closes. Both buttons route through Cerrar,
' which drops the held references and closes the form, and closing then disposes it.
Option Strict Off
Option Explicit On
Imports elvavelUtils.elvavelSrvUtils
Imports elvavelUtils.elvavelTxtUtils
Imports elvavelUtils.elvavelFiles
Imports elvavelUtils.elvavelConfFile
Imports ElvavelConfig.Settings
Partial Public Class frmLogon

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
    End Sub

    Private _Empresa As String = ""
    Private _User As String = ""
    Private _Psw As String = ""
    ''' <summary>
    ''' Starts as True, so closing the form without either button reports a cancel.
    ''' </summary>
    Private _IsCancel As Boolean = True
    Private _oConf As ElvavelConfig.Settings
    Private _oSeg As welreLix.renbeLix.SecurityCore
    Private _Status As String = ""
    Public ReadOnly Property Status() As String
        Get
            Return _Status
        End Get
    End Property
    Public ReadOnly Property sEmpresa() As String
        Get
            Return _Empresa
        End Get
    End Property
    Public ReadOnly Property sUser() As String
        Get
            Return _User
        End Get
    End Property
    Public ReadOnly Property IsCancel() As Boolean
        Get
            Return _IsCancel
        End Get
    End Property
    Public Function SetForm(ByRef oSeg As welreLix.renbeLix.SecurityCore, ByVal oConf As ElvavelConfig.Settings) As Boolean
        Dim bRet As Boolean = True
        Return bRet
    End Function
    ''' <summary>
    ''' Lets the owner drop the configuration and security references without closing the form,
    ''' unlike Cerrar.
    ''' </summary>
    Public Sub LiberarRecursos()
        _oConf = Nothing
        _oSeg = Nothing
    End Sub
    Private Function Aceptar() As Boolean
        Dim bRet As Boolean = True
        Return bRet
    End Function
    Private Sub Cerrar()
        _oSeg = Nothing
        _oConf = Nothing
        Me.Close()
    End Sub
    ''' <summary>
    ''' Aceptar's result decides whether the form closes; a False result would keep the dialog open.
    ''' </summary>
    Private Sub btAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAceptar.Click
        'Chequeo que las entradas del formulario son las correctas
        If Aceptar() Then Cerrar()
    End Sub
    Private Sub btCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        _IsCancel = True
        Cerrar()
    End Sub

    Private Sub frmLogon_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Disposing here means this instance cannot be shown again, though the plain backing
        ' fields stay readable.
        Me.Dispose()
    End Sub
End Class
