Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Edits the comment of a report of the program, the text from which Leer_Rpt sets the filters,
''' and saves it into the report file.
''' </summary>
Public Class frmComentario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The report's name as DD_Format lists it, without folder or extension.
    ''' </summary>
    Public NombreReporte As String

    ''' <summary>
    ''' The text box holds the report's comment and takes all space above the button strip.
    ''' </summary>
    Friend WithEvents txtComentario As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
    Friend WithEvents cmdAceptar As New Button With {.Text = "Aceptar"}
    ''' <summary>
    ''' Cancelar's DialogResult closes a modal dialog without saving, while Aceptar has none and
    ''' closes the form itself after writing.
    ''' </summary>
    Friend WithEvents cmdCancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Dim botones As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        ' Right-to-left flow puts the first control at the right edge, so Cancelar sits rightmost
        ' with Aceptar to its left.
        botones.Controls.AddRange(New Control() {cmdCancelar, cmdAceptar})
        ' The text box is added first, so the strip docks first and the text box fills only what
        ' is left above it.
        Controls.AddRange(New Control() {txtComentario, botones})
        AcceptButton = cmdAceptar
        CancelButton = cmdCancelar
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(520, 180)
    End Sub

    Private Function ArchivoReporte() As String
        ' NombreReporte must be set before loading. For example, "Ventas" with StrAplicacionExe
        ' "App " gives StartupPath\reportes\App\Ventas.rpt.
        Return Application.StartupPath & "\reportes\" & Trim(StrAplicacionExe) & "\" & NombreReporte & ".rpt"
    End Function

    Private Sub frmComentario_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = "Comentario - " & NombreReporte
        Dim Reporte As New ReportDocument
        Reporte.Load(ArchivoReporte())
        txtComentario.Text = Reporte.SummaryInfo.ReportComments
        Reporte.Close()
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Dim Reporte As New ReportDocument
        ' The file is loaded again here and then saved back to the same path. If Load or SaveAs
        ' throws, the form stays open.
        Reporte.Load(ArchivoReporte())
        Reporte.SummaryInfo.ReportComments = txtComentario.Text
        Reporte.SaveAs(ArchivoReporte())
        Reporte.Close()
        Close()
    End Sub

End Class
