' Declares the designer-side half of a Windows Forms window: its menu items, date-choice check
' boxes, radio buttons and Infragistics buttons, plus form-level state such as the user, SQL
' connection, company string and a data table. Dispose releases the component container before
' letting the base form clean up.
Imports System.Windows.Forms
Imports welreLix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmWIntegracion
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TópicoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcercaDeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChkFechaDS As System.Windows.Forms.CheckBox
    Friend WithEvents ChkFechaSel As System.Windows.Forms.CheckBox
    Friend WithEvents GrFecha As System.Windows.Forms.GroupBox
    Friend WithEvents RdProceso As System.Windows.Forms.RadioButton
    Friend WithEvents DtFecha As System.Windows.Forms.DateTimePicker
    Friend WithEvents RdFecha As System.Windows.Forms.RadioButton
    Friend WithEvents RdDocumento As System.Windows.Forms.RadioButton
    Friend WithEvents UBtnCtaCte As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UbtnNumeroDesde As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraButton1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents chkProvLP As System.Windows.Forms.CheckBox

    Public Usuario As String
    Dim ConexionGL As SqlClient.SqlConnection
    Dim EmpresaGL As String
    Dim tSistema As String
    Dim Doctos As elvavelComercial
    Dim BDeGenerar As Boolean
    Dim tblTypes As System.Data.DataTable
    Dim GrupoCtaCte As String
    ''' <summary>
    ''' Shared, so a single instance is held across every instance of this form.
    ''' </summary>
    Private Shared oCambioFacing As SYSADEX.Framework.cambioFacingCore
    ''' <summary>
    ''' Calls the HtmlHelpA entry of hhctrl.ocx, so the help file path is marshalled as an ANSI
    ''' string.
    ''' </summary>
    Private Declare Function HTMLHelp_BaseCall Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container can be Nothing, and owned components are released only on explicit
            ' disposal, not from the finalizer path.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
