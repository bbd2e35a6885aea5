' Stand-in for CrystalDecisions.Windows.Forms.CrystalReportViewer (Crystal Reports cannot be had
' here): shows the report it is given as its heading lines above a grid of its data.
Imports System.Data
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine

Namespace CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits UserControl

        Private ReadOnly encabezado As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Top}
        Private ReadOnly grilla As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}
        Private _reportSource As Object

        Public Property ActiveViewIndex As Integer
        ''' <summary>
        ''' Only stored; no rows are filtered, unlike Crystal Reports, where the selection formula
        ''' limits the records shown.
        ''' </summary>
        Public Property SelectionFormula As String = ""
        Public Property ViewTimeSelectionFormula As String = ""

        Public Sub New()
            Controls.Add(grilla)
            Controls.Add(encabezado)
            AddHandler grilla.DataBindingComplete, AddressOf Formatear
        End Sub

        Public Property ReportSource As Object
            Get
                Return _reportSource
            End Get
            Set(ByVal value As Object)
                _reportSource = value
                Dim r As ReportDocument = TryCast(value, ReportDocument)
                ' A report path is kept but nothing shows, unlike Crystal Reports, which loads the
                ' file.
                If r Is Nothing Then Return
                Dim lineas As String() = r.Encabezado().ToArray()
                encabezado.Lines = lineas
                encabezado.Height = (lineas.Length + 1) * encabezado.Font.Height
                grilla.DataSource = r.Datos
            End Set
        End Property

        ''' <summary>
        ''' Numeric fields of the report show with their decimals, right-aligned.
        ''' </summary>
        Private Sub Formatear(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs)
            Dim r As ReportDocument = TryCast(_reportSource, ReportDocument)
            If r Is Nothing Then Return
            For Each c As DataGridViewColumn In grilla.Columns
                c.DefaultCellStyle.Format = r.Formato(c.DataPropertyName)
                If c.DefaultCellStyle.Format <> "" Then c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
        End Sub

    End Class

End Namespace
