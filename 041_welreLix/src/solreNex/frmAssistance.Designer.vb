Namespace solreNex
Partial Class frmAssistance
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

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
    Friend WithEvents cmdIniciar As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdConsultar As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAssistance))
    Me.cmdInvSel = New System.Windows.Forms.Button
    Me.cmdSelTodo = New System.Windows.Forms.Button
    Me.cmdConsultar = New System.Windows.Forms.Button
    Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
    Me.cmdIniciar = New Infragistics.Win.Misc.UltraButton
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
    Me.cmdInvSel.Location = New System.Drawing.Point(54, 212)
    Me.cmdInvSel.Name = "cmdInvSel"
    Me.cmdInvSel.Size = New System.Drawing.Size(48, 20)
    Me.cmdInvSel.TabIndex = 4
    Me.cmdInvSel.Text = "&Inv. Sel."
    '
    'cmdSelTodo
    '
    Me.cmdSelTodo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.cmdSelTodo.Font = New System.Drawing.Font("Tahoma", 8.0!)
    Me.cmdSelTodo.Location = New System.Drawing.Point(0, 208)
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
    Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
    Appearance1.BackColorAlpha = Infragistics.Win.Alpha.Transparent
    Me.UltraGroupBox1.Appearance = Appearance1
    Me.UltraGroupBox1.Controls.Add(Me.cmdIniciar)
    Me.UltraGroupBox1.Controls.Add(Me.cmdAvanzar)
    Me.UltraGroupBox1.Controls.Add(Me.cmdCancelar)
    Me.UltraGroupBox1.Controls.Add(Me.cmdSalir)
    Me.UltraGroupBox1.Controls.Add(Me.panParametros)
    Me.UltraGroupBox1.Controls.Add(Me.GRLista)
    Me.UltraGroupBox1.Controls.Add(Me.cmdInvSel)
    Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 0)
    Me.UltraGroupBox1.Name = "UltraGroupBox1"
    Me.UltraGroupBox1.Size = New System.Drawing.Size(309, 240)
    Me.UltraGroupBox1.TabIndex = 5
    Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
    '
    'cmdIniciar
    '
    Me.cmdIniciar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Appearance2.Image = CType(resources.GetObject("Appearance2.Image"), Object)
    Appearance2.ImageHAlign = Infragistics.Win.HAlign.Center
    Appearance2.ImageVAlign = Infragistics.Win.VAlign.Middle
    Me.cmdIniciar.Appearance = Appearance2
    Me.cmdIniciar.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton
    Me.cmdIniciar.ImageSize = New System.Drawing.Size(15, 17)
    Me.cmdIniciar.ImageTransparentColor = System.Drawing.Color.White
    Me.cmdIniciar.Location = New System.Drawing.Point(32, 212)
    Me.cmdIniciar.Name = "cmdIniciar"
    Me.cmdIniciar.ShowOutline = False
    Me.cmdIniciar.Size = New System.Drawing.Size(23, 23)
    Me.cmdIniciar.TabIndex = 59
    '
    'cmdAvanzar
    '
    Me.cmdAvanzar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Appearance3.Image = CType(resources.GetObject("Appearance3.Image"), Object)
    Appearance3.ImageHAlign = Infragistics.Win.HAlign.Center
    Appearance3.ImageVAlign = Infragistics.Win.VAlign.Middle
    Me.cmdAvanzar.Appearance = Appearance3
    Me.cmdAvanzar.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton
    Me.cmdAvanzar.ImageSize = New System.Drawing.Size(15, 17)
    Me.cmdAvanzar.ImageTransparentColor = System.Drawing.Color.White
    Me.cmdAvanzar.Location = New System.Drawing.Point(8, 212)
    Me.cmdAvanzar.Name = "cmdAvanzar"
    Me.cmdAvanzar.ShowOutline = False
    Me.cmdAvanzar.Size = New System.Drawing.Size(23, 23)
    Me.cmdAvanzar.TabIndex = 2
    '
    'cmdCancelar
    '
    Me.cmdCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdCancelar.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton
    Me.cmdCancelar.Location = New System.Drawing.Point(224, 213)
    Me.cmdCancelar.Name = "cmdCancelar"
    Me.cmdCancelar.Size = New System.Drawing.Size(75, 23)
    Me.cmdCancelar.TabIndex = 4
    Me.cmdCancelar.Text = "&Cancelar"
    '
    'cmdSalir
    '
    Me.cmdSalir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdSalir.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton
    Me.cmdSalir.Location = New System.Drawing.Point(143, 213)
    Me.cmdSalir.Name = "cmdSalir"
    Me.cmdSalir.Size = New System.Drawing.Size(75, 23)
    Me.cmdSalir.TabIndex = 3
    Me.cmdSalir.Text = "&Aceptar"
    '
    'panParametros
    '
    Appearance4.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
    Appearance4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
    Appearance4.BackColorAlpha = Infragistics.Win.Alpha.Transparent
    Me.panParametros.Appearance = Appearance4
    Me.panParametros.Controls.Add(Me.lblFieldName)
    Me.panParametros.Controls.Add(Me.txtField)
    Me.panParametros.Location = New System.Drawing.Point(8, 5)
    Me.panParametros.Name = "panParametros"
    Me.panParametros.Size = New System.Drawing.Size(228, 48)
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
    Me.txtField.Location = New System.Drawing.Point(1, 21)
    Me.txtField.Name = "txtField"
    Me.txtField.Size = New System.Drawing.Size(100, 20)
    Me.txtField.TabIndex = 5
    '
    'GRLista
    '
    Me.GRLista.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(255, Byte), Integer))
    Appearance5.BorderColor = System.Drawing.SystemColors.InactiveCaption
    Me.GRLista.DisplayLayout.Appearance = Appearance5
    Me.GRLista.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
    Me.GRLista.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
    Appearance6.BackColor = System.Drawing.SystemColors.ActiveBorder
    Appearance6.BackColor2 = System.Drawing.SystemColors.ControlDark
    Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
    Appearance6.BorderColor = System.Drawing.SystemColors.Window
    Me.GRLista.DisplayLayout.GroupByBox.Appearance = Appearance6
    Appearance7.ForeColor = System.Drawing.SystemColors.GrayText
    Me.GRLista.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance7
    Me.GRLista.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
    Appearance8.BackColor = System.Drawing.SystemColors.ControlLightLight
    Appearance8.BackColor2 = System.Drawing.SystemColors.Control
    Appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
    Appearance8.ForeColor = System.Drawing.SystemColors.GrayText
    Me.GRLista.DisplayLayout.GroupByBox.PromptAppearance = Appearance8
    Me.GRLista.DisplayLayout.MaxColScrollRegions = 1
    Me.GRLista.DisplayLayout.MaxRowScrollRegions = 1
    Appearance9.BackColor = System.Drawing.SystemColors.Window
    Appearance9.ForeColor = System.Drawing.SystemColors.ControlText
    Me.GRLista.DisplayLayout.Override.ActiveCellAppearance = Appearance9
    Appearance10.BackColor = System.Drawing.SystemColors.Highlight
    Appearance10.ForeColor = System.Drawing.SystemColors.HighlightText
    Me.GRLista.DisplayLayout.Override.ActiveRowAppearance = Appearance10
    Me.GRLista.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
    Me.GRLista.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
    Appearance11.BackColor = System.Drawing.SystemColors.Window
    Me.GRLista.DisplayLayout.Override.CardAreaAppearance = Appearance11
    Appearance12.BorderColor = System.Drawing.Color.Silver
    Appearance12.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
    Me.GRLista.DisplayLayout.Override.CellAppearance = Appearance12
    Me.GRLista.DisplayLayout.Override.CellPadding = 0
    Appearance13.BackColor = System.Drawing.SystemColors.Control
    Appearance13.BackColor2 = System.Drawing.SystemColors.ControlDark
    Appearance13.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
    Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
    Appearance13.BorderColor = System.Drawing.SystemColors.Window
    Me.GRLista.DisplayLayout.Override.GroupByRowAppearance = Appearance13
    Appearance14.TextHAlignAsString = "Left"
    Me.GRLista.DisplayLayout.Override.HeaderAppearance = Appearance14
    Me.GRLista.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
    Appearance15.BackColor = System.Drawing.SystemColors.Window
    Appearance15.BorderColor = System.Drawing.Color.Silver
    Me.GRLista.DisplayLayout.Override.RowAppearance = Appearance15
    Appearance16.BackColor = System.Drawing.SystemColors.ControlLight
    Me.GRLista.DisplayLayout.Override.TemplateAddRowAppearance = Appearance16
    Me.GRLista.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
    Me.GRLista.Location = New System.Drawing.Point(8, 52)
    Me.GRLista.Name = "GRLista"
    Me.GRLista.Size = New System.Drawing.Size(291, 156)
    Me.GRLista.TabIndex = 1
    '
    'frmAssistance
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(305, 238)
    Me.Controls.Add(Me.UltraGroupBox1)
    Me.Controls.Add(Me.cmdConsultar)
    Me.Controls.Add(Me.cmdSelTodo)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(321, 276)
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
End Namespace
