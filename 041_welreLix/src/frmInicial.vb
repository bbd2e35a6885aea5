' Shows a startup form whose two labels take their text from the TextoInicial1 and TextoInicial2
' properties, which must be set before the form loads. The constructor registers the skin
' framework's global license settings. It then creates the shared cambioFacingCore and binds it to
' the form, and only after that calls InitializeComponent. The first Paint anywhere in the process
' applies a white skin through that shared object, and later paints skip it.
Option Strict On
Option Explicit On

Imports SYSADEX.Framework

Public NotInheritable Class frmInicial
    ''' <summary>
    ''' Shared by every instance, so the skin is applied only on the first Paint of the first
    ''' instance created in the process.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True
    ''' <summary>
    ''' Shared as well, so each new form replaces it with an object bound to itself.
    ''' </summary>
    Private Shared oCambioFacing As cambioFacingCore
    Private pTextoInicial1 As String
    Private pTextoInicial2 As String

#Region "Procedimientos de Iniciar"

    Private Sub IniciarSkin()
        oCambioFacing = New cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    Private Sub CambioSkin()
        If Not bCambiarSkin Then
            Exit Sub
        End If
        ' The flag is cleared before the call, so if setFacingWinForm throws, the next Paint does
        ' not retry it.
        bCambiarSkin = False
        Dim RutaImagenFondo As String = ""
        oCambioFacing.setFacingWinForm(System.Drawing.Color.White, RutaImagenFondo, Nothing)

    End Sub

#End Region

    Public Property TextoInicial1() As String
        Get
            Return pTextoInicial1
        End Get
        Set(ByVal Value As String)
            pTextoInicial1 = Value
        End Set
    End Property
    Public Property TextoInicial2() As String
        Get
            Return pTextoInicial2
        End Get
        Set(ByVal Value As String)
            pTextoInicial2 = Value
        End Set
    End Property


    Private Sub frmInicial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Trim turns an unset (Nothing) or whitespace-only value into "", which leaves the label's
        ' designer text in place.
        If Trim(Me.pTextoInicial1) <> "" Then
            Me.lblInicial1.Text = Me.pTextoInicial1
        End If
        If Trim(Me.pTextoInicial2) <> "" Then
            Me.lblInicial2.Text = Me.pTextoInicial2
        Else
            ' The fallback order is the explicit text, then the assembly title, then the assembly
            ' name without its extension, so an assembly named "Tool.App" gives "Tool".
            If My.Application.Info.Title <> "" Then
                Me.lblInicial2.Text = My.Application.Info.Title
            Else
                Me.lblInicial2.Text = System.IO.Path.GetFileNameWithoutExtension( _
                                    My.Application.Info.AssemblyName)
            End If
        End If
    End Sub

    Public Sub New()
        Dim oSkinGlobal As XtremeSkinFramework.SkinFrameworkGlobalSettings
        oSkinGlobal = New XtremeSkinFramework.SkinFrameworkGlobalSettings
        oSkinGlobal.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & vbCrLf & _
                              "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & vbCrLf & _
                              "VALIDATE-CODE: <VALIDATE-CODE>"
        ' This runs before InitializeComponent, so Init receives the form before its controls
        ' exist.
        IniciarSkin()
        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
    End Sub

    Private Sub frmInicial_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        CambioSkin()
    End Sub
End Class
