Partial Class frmAssistance
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdInvSel As System.Windows.Forms.Button
    Friend WithEvents cmdSelTodo As System.Windows.Forms.Button
    Private WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents cmdCancelar As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdSalir As Infragistics.Win.Misc.UltraButton
    Friend WithEvents panParametros As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents lblFieldName As System.Windows.Forms.Label
    Friend WithEvents txtField As System.Windows.Forms.TextBox
    Private WithEvents GRLista As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cmdAvanzar As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdConsultar As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAssistance))
        Me.cmdInvSel = New System.Windows.Forms.Button
        Me.cmdSelTodo = New System.Windows.Forms.Button
        Me.cmdConsultar = New System.Windows.Forms.Button
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.cmdAvanzar = New Infragistics.Win.Misc.UltraButton
        Me.cmdCancelar = New Infragistics.Win.Misc.UltraButton
        Me.cmdSalir = New Infragistics.Win.Misc.UltraButton
        Me.panParametros = New Infragistics.Win.Misc.UltraGroupBox
        Me.lblFieldName = New System.Windows.Forms.Label
        Me.txtField = New System.Windows.Forms.TextBox
        Me.GRLista = New Infragistics.Win.UltraWinGrid.UltraGrid
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.panParametros, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panParametros.SuspendLayout()
        CType(Me.GRLista, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdInvSel
        '
        Me.cmdInvSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdInvSel.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdInvSel.Location = New System.Drawing.Point(55, 335)
        Me.cmdInvSel.Name = "cmdInvSel"
        Me.cmdInvSel.Size = New System.Drawing.Size(48, 20)
        Me.cmdInvSel.TabIndex = 4
        Me.cmdInvSel.Text = "&Inv. Sel."
        '
        'cmdSelTodo
        '
        Me.cmdSelTodo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelTodo.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdSelTodo.Location = New System.Drawing.Point(0, 332)
        Me.cmdSelTodo.Name = "cmdSelTodo"
        Me.cmdSelTodo.Size = New System.Drawing.Size(56, 20)
        Me.cmdSelTodo.TabIndex = 3
        Me.cmdSelTodo.Text = "&S. Todo"
        '
        'cmdConsultar
        '
        Me.cmdConsultar.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdConsultar.Location = New System.Drawing.Point(160, 0)
        Me.cmdConsultar.Name = "cmdConsultar"
        Me.cmdConsultar.Size = New System.Drawing.Size(75, 23)
        Me.cmdConsultar.TabIndex = 1
        Me.cmdConsultar.Text = "&Consultar"
        Me.cmdConsultar.Visible = False
        '
        'UltraGroupBox1
        '
        Me.UltraGroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance13.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance13.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance13.BackColorAlpha = Infragistics.Win.Alpha.Transparent
        Me.UltraGroupBox1.Appearance = Appearance13
        Me.UltraGroupBox1.Controls.Add(Me.cmdAvanzar)
        Me.UltraGroupBox1.Controls.Add(Me.cmdCancelar)
        Me.UltraGroupBox1.Controls.Add(Me.cmdSalir)
        Me.UltraGroupBox1.Controls.Add(Me.panParametros)
        Me.UltraGroupBox1.Controls.Add(Me.GRLista)
        Me.UltraGroupBox1.Controls.Add(Me.cmdInvSel)
        Me.UltraGroupBox1.Location = New System.Drawing.Point(-2, 0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(290, 364)
        Me.UltraGroupBox1.TabIndex = 5
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'cmdAvanzar
        '
        Me.cmdAvanzar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.cmdAvanzar.Appearance = Appearance5
        Me.cmdAvanzar.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.cmdAvanzar.ImageSize = New System.Drawing.Size(15, 17)
        Me.cmdAvanzar.ImageTransparentColor = System.Drawing.Color.White
        Me.cmdAvanzar.Location = New System.Drawing.Point(9, 335)
        Me.cmdAvanzar.Name = "cmdAvanzar"
        Me.cmdAvanzar.ShowOutline = False
        Me.cmdAvanzar.Size = New System.Drawing.Size(23, 23)
        Me.cmdAvanzar.TabIndex = 2
        Me.cmdAvanzar.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance7.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance7.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.cmdCancelar.Appearance = Appearance7
        Me.cmdCancelar.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.cmdCancelar.Location = New System.Drawing.Point(204, 336)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancelar.TabIndex = 4
        Me.cmdCancelar.Text = "&Cancelar"
        Me.cmdCancelar.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'cmdSalir
        '
        Me.cmdSalir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.cmdSalir.Appearance = Appearance2
        Me.cmdSalir.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.cmdSalir.Location = New System.Drawing.Point(123, 336)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(75, 23)
        Me.cmdSalir.TabIndex = 3
        Me.cmdSalir.Text = "&Aceptar"
        Me.cmdSalir.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'panParametros
        '
        Me.panParametros.Controls.Add(Me.lblFieldName)
        Me.panParametros.Controls.Add(Me.txtField)
        Me.panParametros.Location = New System.Drawing.Point(8, 5)
        Me.panParametros.Name = "panParametros"
        Me.panParametros.Size = New System.Drawing.Size(271, 48)
        Me.panParametros.TabIndex = 58
        Me.panParametros.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'lblFieldName
        '
        Me.lblFieldName.BackColor = System.Drawing.Color.Transparent
        Me.lblFieldName.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblFieldName.Location = New System.Drawing.Point(4, 2)
        Me.lblFieldName.Name = "lblFieldName"
        Me.lblFieldName.Size = New System.Drawing.Size(95, 16)
        Me.lblFieldName.TabIndex = 19
        Me.lblFieldName.Text = "FieldName"
        '
        'txtField
        '
        Me.txtField.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.txtField.Location = New System.Drawing.Point(7, 22)
        Me.txtField.Name = "txtField"
        Me.txtField.Size = New System.Drawing.Size(100, 20)
        Me.txtField.TabIndex = 5
        '
        'GRLista
        '
        Me.GRLista.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GRLista.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.GRLista.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Me.GRLista.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.GRLista.DisplayLayout.MaxColScrollRegions = 1
        Me.GRLista.DisplayLayout.MaxRowScrollRegions = 1
        Me.GRLista.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.GRLista.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.GRLista.DisplayLayout.Override.CellPadding = 0
        Me.GRLista.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Me.GRLista.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.GRLista.Location = New System.Drawing.Point(9, 59)
        Me.GRLista.Name = "GRLista"
        Me.GRLista.Size = New System.Drawing.Size(270, 272)
        Me.GRLista.TabIndex = 1
        '
        'frmAssistance
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(284, 362)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Controls.Add(Me.cmdConsultar)
        Me.Controls.Add(Me.cmdSelTodo)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 400)
        Me.Name = "frmAssistance"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "F8"
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        CType(Me.panParametros, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panParametros.ResumeLayout(False)
        Me.panParametros.PerformLayout()
        CType(Me.GRLista, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
