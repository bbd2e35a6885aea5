Partial Class FormView

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents View As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormView))
        View = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        StatusBar1 = New System.Windows.Forms.StatusBar
        SuspendLayout()
        '
        'View
        '
        View.ActiveViewIndex = -1
        View.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        View.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        View.Location = New System.Drawing.Point(0, 0)
        View.Name = "View"
        View.SelectionFormula = ""
        View.Size = New System.Drawing.Size(696, 504)
        View.TabIndex = 0
        View.ViewTimeSelectionFormula = ""
        '
        'StatusBar1
        '
        StatusBar1.Location = New System.Drawing.Point(0, 509)
        StatusBar1.Name = "StatusBar1"
        StatusBar1.Size = New System.Drawing.Size(696, 16)
        StatusBar1.TabIndex = 3
        '
        'FormView
        '
        AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        ClientSize = New System.Drawing.Size(696, 525)
        Controls.Add(StatusBar1)
        Controls.Add(View)
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Name = "FormView"
        Text = "Visualiza Reportes"
        ResumeLayout(False)

    End Sub

End Class
