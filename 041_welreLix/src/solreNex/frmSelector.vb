' Shows a checklist dialog built from a DataSet. SetForm fills lstLista from the first table
' through uFlSetControls.LoadListView and sets the title. The select-all and invert buttons change
' the checks, and the exit button records the indices of the checked rows before closing. The
' caller then calls GetSelection to get a copy of those indices. Skinning uses the same shared
' one-time pattern as the start form: the constructor binds the shared object, and the first Paint
' in the process applies a white skin.
Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient
''' <summary>
''' Formularios Capa Interface
''' </summary>
''' <remarks></remarks>
Namespace solreNex
Public Class frmSelector
    ''' <summary>
    ''' Holds ListView indices, not data rows, and is refilled only when the exit button is clicked.
    ''' </summary>
    Private _colListSelect As New ArrayList

#Region "Procedimientos de Iniciar"
    Private Shared bCambiarSkin As Boolean = True
    Private Shared oCambioFacing As SYSADEX.Framework.cambioFacingCore

    Public Sub New()
        Dim oSkinGlobal As XtremeSkinFramework.SkinFrameworkGlobalSettings
        oSkinGlobal = New XtremeSkinFramework.SkinFrameworkGlobalSettings
        oSkinGlobal.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & vbCrLf & _
                              "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & vbCrLf & _
                              "VALIDATE-CODE: <VALIDATE-CODE>"
        IniciarSkin()
        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
    End Sub

    Private Sub frmSelector_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        CambioSkin()
    End Sub

    Private Sub IniciarSkin()
        oCambioFacing = New SYSADEX.Framework.cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    Private Sub CambioSkin()
        If Not bCambiarSkin Then
            Exit Sub
        End If
        bCambiarSkin = False
        Dim RutaImagenFondo As String = ""
        oCambioFacing.setFacingWinForm(System.Drawing.Color.White, RutaImagenFondo, Nothing)

    End Sub

#End Region

    ''' <summary>
    ''' Returns False and leaves colSelects untouched when nothing was captured. Otherwise it
    ''' empties the list the caller passed in and points colSelects at a shallow clone. If the
    ''' caller's variable held a list of 3 items, that list object ends up empty.
    ''' </summary>
    Public Function GetSelection(ByRef colSelects As ArrayList) As Boolean
        GetSelection = True
        If _colListSelect.Count = 0 Then
            Return False
        End If
        If Not colSelects Is Nothing Then
            colSelects.Clear()
        End If
        ' Option Strict Off lets Clone's Object result be assigned to an ArrayList without a cast.
        colSelects = _colListSelect.Clone
    End Function

    ''' <summary>
    ''' Requires oDs to hold at least one table, and only Tables(0) is read. The field list, header
    ''' list and separator are handed to LoadListView as they are.
    ''' </summary>
    Public Sub SetForm(ByRef oDs As DataSet, Optional ByVal sCaption As String = "", Optional ByVal sLstFields As String = "", _
                                                Optional ByVal sLstHeaders As String = "", Optional ByVal IsChecks As Boolean = True, Optional ByVal sSep As String = ";")
        Dim bTieneClave As Boolean = False
        Dim iAli As HorizontalAlignment = HorizontalAlignment.Center

        'validar que hayan registros
        If oDs.Tables(0).Rows.Count = 0 Then
            ' An empty table returns before the caption or list is touched, so the dialog keeps
            ' its previous title and contents.
            Exit Sub
        End If
        '--------------------------------------------
        'cargar el caption
        If sCaption.Trim.Length = 0 Then
            sCaption = "Selección"
        End If
        Me.Text = sCaption
        uFlSetControls.LoadListView(oDs, lstLista, sLstFields, sLstHeaders, Nothing, IsChecks, sSep)
    End Sub

    ''' <summary>
    ''' Collects the zero-based index of each checked item in list order, so checks on rows 0 and 2
    ''' give {0, 2}.
    ''' </summary>
    Private Sub CaptureSelection()
        Dim lst As ListViewItem
        _colListSelect.Clear()
        For Each lst In lstLista.Items
            If lst.Checked = True Then
                _colListSelect.Add(lst.Index)
            End If
        Next
    End Sub

    ''' <summary>
    ''' All takes precedence, so SelectItems(True, True) checks everything without inverting. With
    ''' both arguments False nothing changes.
    ''' </summary>
    Private Sub SelectItems(Optional ByVal All As Boolean = False, Optional ByVal IsInvert As Boolean = False)
        Dim lst As ListViewItem
        For Each lst In lstLista.Items
            If All Then
                'selecciona todos los items
                lst.Checked = True
            ElseIf IsInvert Then
                ' With rows 0 and 2 of 4 checked, inverting leaves rows 1 and 3 checked.
                lst.Checked = Not lst.Checked
            End If
        Next
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        ' Only this button captures the checks. Closing the dialog any other way leaves the
        ' earlier selection, or none, for GetSelection.
        CaptureSelection()
        Me.Close()
    End Sub

    Private Sub cmdSelTodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelTodo.Click
        SelectItems(True)
    End Sub

    Private Sub cmdInvSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInvSel.Click
        SelectItems(False, True)
    End Sub
End Class
End Namespace
