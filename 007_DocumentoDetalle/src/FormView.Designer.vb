Partial Class FormView
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents View As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormView))
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.View = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 509)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(696, 16)
        Me.StatusBar1.TabIndex = 3
        '
        'View
        '
        Me.View.ActiveViewIndex = -1
        Me.View.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.View.Dock = System.Windows.Forms.DockStyle.Fill
        Me.View.Location = New System.Drawing.Point(0, 0)
        Me.View.Name = "View"
        Me.View.SelectionFormula = ""
        Me.View.Size = New System.Drawing.Size(696, 509)
        Me.View.TabIndex = 4
        Me.View.ViewTimeSelectionFormula = ""
        '
        'FormView
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(696, 525)
        Me.Controls.Add(Me.View)
        Me.Controls.Add(Me.StatusBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormView"
        Me.Text = "Documento Detalle NET"
        Me.ResumeLayout(False)

    End Sub

End Class
