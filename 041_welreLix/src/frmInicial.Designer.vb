<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInicial
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInicial))
        Me.lblInicial2 = New System.Windows.Forms.Label()
        Me.lblInicial1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblInicial2
        '
        Me.lblInicial2.AutoSize = True
        Me.lblInicial2.BackColor = System.Drawing.Color.Transparent
        Me.lblInicial2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInicial2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblInicial2.Location = New System.Drawing.Point(12, 35)
        Me.lblInicial2.Name = "lblInicial2"
        Me.lblInicial2.Size = New System.Drawing.Size(82, 16)
        Me.lblInicial2.TabIndex = 6
        Me.lblInicial2.Text = "Raltaren ERP"
        '
        'lblInicial1
        '
        Me.lblInicial1.AutoSize = True
        Me.lblInicial1.BackColor = System.Drawing.Color.Transparent
        Me.lblInicial1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInicial1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblInicial1.Location = New System.Drawing.Point(12, 9)
        Me.lblInicial1.Name = "lblInicial1"
        Me.lblInicial1.Size = New System.Drawing.Size(82, 16)
        Me.lblInicial1.TabIndex = 5
        Me.lblInicial1.Text = "Raltaren ERP"
        '
        'frmInicial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(477, 309)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblInicial2)
        Me.Controls.Add(Me.lblInicial1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInicial"
        Me.Opacity = 0R
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblInicial2 As System.Windows.Forms.Label
    Friend WithEvents lblInicial1 As System.Windows.Forms.Label
End Class
