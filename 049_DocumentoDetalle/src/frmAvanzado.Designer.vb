<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAvanzado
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents F8Cons As System.Windows.Forms.Button
    Friend WithEvents txtValorA As System.Windows.Forms.TextBox
    Friend WithEvents cboCondicionA As System.Windows.Forms.ComboBox
    Friend WithEvents cboConceptoA As System.Windows.Forms.ComboBox
    Friend WithEvents F8ConsB As System.Windows.Forms.Button
    Friend WithEvents txtValorB As System.Windows.Forms.TextBox
    Friend WithEvents cboConceptoB As System.Windows.Forms.ComboBox
    Friend WithEvents optLogico As System.Windows.Forms.RadioButton
    Friend WithEvents optLogico1 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCerrar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboCondicionB As System.Windows.Forms.ComboBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAvanzado))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optLogico1 = New System.Windows.Forms.RadioButton()
        Me.optLogico = New System.Windows.Forms.RadioButton()
        Me.F8ConsB = New System.Windows.Forms.Button()
        Me.txtValorB = New System.Windows.Forms.TextBox()
        Me.cboConceptoB = New System.Windows.Forms.ComboBox()
        Me.F8Cons = New System.Windows.Forms.Button()
        Me.txtValorA = New System.Windows.Forms.TextBox()
        Me.cboCondicionA = New System.Windows.Forms.ComboBox()
        Me.cboConceptoA = New System.Windows.Forms.ComboBox()
        Me.cboCondicionB = New System.Windows.Forms.ComboBox()
        Me.cmdCerrar = New System.Windows.Forms.Button()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.optLogico1)
        Me.GroupBox1.Controls.Add(Me.optLogico)
        Me.GroupBox1.Controls.Add(Me.F8ConsB)
        Me.GroupBox1.Controls.Add(Me.txtValorB)
        Me.GroupBox1.Controls.Add(Me.cboConceptoB)
        Me.GroupBox1.Controls.Add(Me.F8Cons)
        Me.GroupBox1.Controls.Add(Me.txtValorA)
        Me.GroupBox1.Controls.Add(Me.cboCondicionA)
        Me.GroupBox1.Controls.Add(Me.cboConceptoA)
        Me.GroupBox1.Controls.Add(Me.cboCondicionB)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(458, 120)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Filtros"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(307, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 12)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Valor"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(159, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(115, 12)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Condición"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(9, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(131, 12)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Concepto"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(306, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 12)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Valor"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(160, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(129, 12)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Condición"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(131, 12)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Concepto"
        '
        'optLogico1
        '
        Me.optLogico1.Location = New System.Drawing.Point(88, 56)
        Me.optLogico1.Name = "optLogico1"
        Me.optLogico1.Size = New System.Drawing.Size(104, 14)
        Me.optLogico1.TabIndex = 22
        Me.optLogico1.Text = "O"
        '
        'optLogico
        '
        Me.optLogico.Location = New System.Drawing.Point(16, 56)
        Me.optLogico.Name = "optLogico"
        Me.optLogico.Size = New System.Drawing.Size(72, 14)
        Me.optLogico.TabIndex = 21
        Me.optLogico.Text = "Y"
        '
        'F8ConsB
        '
        Me.F8ConsB.BackColor = System.Drawing.SystemColors.Control
        Me.F8ConsB.Location = New System.Drawing.Point(428, 87)
        Me.F8ConsB.Name = "F8ConsB"
        Me.F8ConsB.Size = New System.Drawing.Size(18, 18)
        Me.F8ConsB.TabIndex = 20
        Me.F8ConsB.Text = "?"
        Me.F8ConsB.UseVisualStyleBackColor = False
        '
        'txtValorB
        '
        Me.txtValorB.Location = New System.Drawing.Point(300, 86)
        Me.txtValorB.Name = "txtValorB"
        Me.txtValorB.Size = New System.Drawing.Size(126, 20)
        Me.txtValorB.TabIndex = 19
        '
        'cboConceptoB
        '
        Me.cboConceptoB.Location = New System.Drawing.Point(8, 86)
        Me.cboConceptoB.Name = "cboConceptoB"
        Me.cboConceptoB.Size = New System.Drawing.Size(136, 21)
        Me.cboConceptoB.TabIndex = 17
        '
        'F8Cons
        '
        Me.F8Cons.BackColor = System.Drawing.SystemColors.Control
        Me.F8Cons.Location = New System.Drawing.Point(428, 31)
        Me.F8Cons.Name = "F8Cons"
        Me.F8Cons.Size = New System.Drawing.Size(18, 18)
        Me.F8Cons.TabIndex = 16
        Me.F8Cons.Text = "?"
        Me.F8Cons.UseVisualStyleBackColor = False
        '
        'txtValorA
        '
        Me.txtValorA.Location = New System.Drawing.Point(300, 31)
        Me.txtValorA.Name = "txtValorA"
        Me.txtValorA.Size = New System.Drawing.Size(126, 20)
        Me.txtValorA.TabIndex = 15
        '
        'cboCondicionA
        '
        Me.cboCondicionA.Location = New System.Drawing.Point(152, 31)
        Me.cboCondicionA.Name = "cboCondicionA"
        Me.cboCondicionA.Size = New System.Drawing.Size(136, 21)
        Me.cboCondicionA.TabIndex = 1
        '
        'cboConceptoA
        '
        Me.cboConceptoA.Location = New System.Drawing.Point(8, 31)
        Me.cboConceptoA.Name = "cboConceptoA"
        Me.cboConceptoA.Size = New System.Drawing.Size(136, 21)
        Me.cboConceptoA.TabIndex = 0
        '
        'cboCondicionB
        '
        Me.cboCondicionB.Location = New System.Drawing.Point(154, 86)
        Me.cboCondicionB.Name = "cboCondicionB"
        Me.cboCondicionB.Size = New System.Drawing.Size(136, 21)
        Me.cboCondicionB.TabIndex = 18
        '
        'cmdCerrar
        '
        Me.cmdCerrar.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCerrar.Location = New System.Drawing.Point(360, 123)
        Me.cmdCerrar.Name = "cmdCerrar"
        Me.cmdCerrar.Size = New System.Drawing.Size(87, 24)
        Me.cmdCerrar.TabIndex = 24
        Me.cmdCerrar.Text = "Cerrar"
        Me.cmdCerrar.UseVisualStyleBackColor = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusBar1.Location = New System.Drawing.Point(-59, 150)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(583, 16)
        Me.StatusBar1.TabIndex = 25
        '
        'frmAvanzado
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(456, 154)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.cmdCerrar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(472, 192)
        Me.MinimumSize = New System.Drawing.Size(472, 192)
        Me.Name = "frmAvanzado"
        Me.Text = "Generación de Filtros Avanzados"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
