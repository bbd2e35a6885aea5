Namespace solreNex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAssistanceSE
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Friend WithEvents btndeseleccionar As Infragistics.Win.Misc.UltraButton
    Friend WithEvents BtnSeleccionar As Infragistics.Win.Misc.UltraButton
    Private WithEvents GridListSelec As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cmdConsultar As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAssistanceSE))
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance47 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance49 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance54 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance55 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance56 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance57 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance58 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance59 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance60 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.cmdInvSel = New System.Windows.Forms.Button()
        Me.cmdSelTodo = New System.Windows.Forms.Button()
        Me.cmdConsultar = New System.Windows.Forms.Button()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.GridListSelec = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.btndeseleccionar = New Infragistics.Win.Misc.UltraButton()
        Me.BtnSeleccionar = New Infragistics.Win.Misc.UltraButton()
        Me.cmdIniciar = New Infragistics.Win.Misc.UltraButton()
        Me.cmdAvanzar = New Infragistics.Win.Misc.UltraButton()
        Me.cmdCancelar = New Infragistics.Win.Misc.UltraButton()
        Me.cmdSalir = New Infragistics.Win.Misc.UltraButton()
        Me.panParametros = New Infragistics.Win.Misc.UltraGroupBox()
        Me.lblFieldName = New System.Windows.Forms.Label()
        Me.txtField = New System.Windows.Forms.TextBox()
        Me.GRLista = New Infragistics.Win.UltraWinGrid.UltraGrid()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.GridListSelec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.panParametros, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panParametros.SuspendLayout()
        CType(Me.GRLista, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()

        Me.cmdInvSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdInvSel.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdInvSel.Location = New System.Drawing.Point(54, 309)
        Me.cmdInvSel.Name = "cmdInvSel"
        Me.cmdInvSel.Size = New System.Drawing.Size(48, 20)
        Me.cmdInvSel.TabIndex = 4
        Me.cmdInvSel.Text = "&Inv. Sel."

        Me.cmdSelTodo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelTodo.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cmdSelTodo.Location = New System.Drawing.Point(0, 305)
        Me.cmdSelTodo.Name = "cmdSelTodo"
        Me.cmdSelTodo.Size = New System.Drawing.Size(56, 20)
        Me.cmdSelTodo.TabIndex = 3
        Me.cmdSelTodo.Text = "&S. Todo"

        Me.cmdConsultar.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmdConsultar.Location = New System.Drawing.Point(160, 0)
        Me.cmdConsultar.Name = "cmdConsultar"
        Me.cmdConsultar.Size = New System.Drawing.Size(75, 23)
        Me.cmdConsultar.TabIndex = 1
        Me.cmdConsultar.Text = "&Consultar"
        Me.cmdConsultar.Visible = False

        Me.UltraGroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance31.BackColorAlpha = Infragistics.Win.Alpha.Transparent
        Me.UltraGroupBox1.Appearance = Appearance31
        Me.UltraGroupBox1.Controls.Add(Me.GridListSelec)
        Me.UltraGroupBox1.Controls.Add(Me.btndeseleccionar)
        Me.UltraGroupBox1.Controls.Add(Me.BtnSeleccionar)
        Me.UltraGroupBox1.Controls.Add(Me.cmdIniciar)
        Me.UltraGroupBox1.Controls.Add(Me.cmdAvanzar)
        Me.UltraGroupBox1.Controls.Add(Me.cmdCancelar)
        Me.UltraGroupBox1.Controls.Add(Me.cmdSalir)
        Me.UltraGroupBox1.Controls.Add(Me.panParametros)
        Me.UltraGroupBox1.Controls.Add(Me.GRLista)
        Me.UltraGroupBox1.Controls.Add(Me.cmdInvSel)
        Me.UltraGroupBox1.Location = New System.Drawing.Point(-2, 0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(273, 337)
        Me.UltraGroupBox1.TabIndex = 5
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003

        Me.GridListSelec.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance32.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance32.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.GridListSelec.DisplayLayout.Appearance = Appearance32
        Me.GridListSelec.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.GridListSelec.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance33.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance33.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance33.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance33.BorderColor = System.Drawing.SystemColors.Window
        Me.GridListSelec.DisplayLayout.GroupByBox.Appearance = Appearance33
        Appearance34.ForeColor = System.Drawing.SystemColors.GrayText
        Me.GridListSelec.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance34
        Me.GridListSelec.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance35.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance35.BackColor2 = System.Drawing.SystemColors.Control
        Appearance35.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance35.ForeColor = System.Drawing.SystemColors.GrayText
        Me.GridListSelec.DisplayLayout.GroupByBox.PromptAppearance = Appearance35
        Me.GridListSelec.DisplayLayout.MaxColScrollRegions = 1
        Me.GridListSelec.DisplayLayout.MaxRowScrollRegions = 1
        Appearance36.BackColor = System.Drawing.SystemColors.Window
        Appearance36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GridListSelec.DisplayLayout.Override.ActiveCellAppearance = Appearance36
        Appearance37.BackColor = System.Drawing.SystemColors.Highlight
        Appearance37.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GridListSelec.DisplayLayout.Override.ActiveRowAppearance = Appearance37
        Me.GridListSelec.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.GridListSelec.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance38.BackColor = System.Drawing.SystemColors.Window
        Me.GridListSelec.DisplayLayout.Override.CardAreaAppearance = Appearance38
        Appearance39.BorderColor = System.Drawing.Color.Silver
        Appearance39.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.GridListSelec.DisplayLayout.Override.CellAppearance = Appearance39
        Me.GridListSelec.DisplayLayout.Override.CellPadding = 0
        Appearance40.BackColor = System.Drawing.SystemColors.Control
        Appearance40.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance40.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance40.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance40.BorderColor = System.Drawing.SystemColors.Window
        Me.GridListSelec.DisplayLayout.Override.GroupByRowAppearance = Appearance40
        Appearance41.TextHAlignAsString = "Left"
        Me.GridListSelec.DisplayLayout.Override.HeaderAppearance = Appearance41
        Me.GridListSelec.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance42.BackColor = System.Drawing.SystemColors.Window
        Appearance42.BorderColor = System.Drawing.Color.Silver
        Me.GridListSelec.DisplayLayout.Override.RowAppearance = Appearance42
        Appearance43.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GridListSelec.DisplayLayout.Override.TemplateAddRowAppearance = Appearance43
        Me.GridListSelec.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.GridListSelec.Location = New System.Drawing.Point(8, 197)
        Me.GridListSelec.Name = "GridListSelec"
        Me.GridListSelec.Size = New System.Drawing.Size(240, 110)
        Me.GridListSelec.TabIndex = 62

        Me.btndeseleccionar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance44.Image = CType(resources.GetObject("Appearance44.Image"), Object)
        Appearance44.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance44.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.btndeseleccionar.Appearance = Appearance44
        Me.btndeseleccionar.ButtonStyle = CType(14, Infragistics.Win.UIElementButtonStyle)
        Me.btndeseleccionar.ImageSize = New System.Drawing.Size(15, 17)
        Me.btndeseleccionar.ImageTransparentColor = System.Drawing.Color.White
        Me.btndeseleccionar.Location = New System.Drawing.Point(35, 171)
        Me.btndeseleccionar.Name = "btndeseleccionar"
        Me.btndeseleccionar.ShowOutline = False
        Me.btndeseleccionar.Size = New System.Drawing.Size(23, 23)
        Me.btndeseleccionar.TabIndex = 61

        Me.BtnSeleccionar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Appearance45.Image = CType(resources.GetObject("Appearance45.Image"), Object)
        Appearance45.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance45.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.BtnSeleccionar.Appearance = Appearance45
        Me.BtnSeleccionar.ButtonStyle = CType(14, Infragistics.Win.UIElementButtonStyle)
        Me.BtnSeleccionar.ImageSize = New System.Drawing.Size(15, 17)
        Me.BtnSeleccionar.ImageTransparentColor = System.Drawing.Color.White
        Me.BtnSeleccionar.Location = New System.Drawing.Point(11, 171)
        Me.BtnSeleccionar.Name = "BtnSeleccionar"
        Me.BtnSeleccionar.ShowOutline = False
        Me.BtnSeleccionar.Size = New System.Drawing.Size(23, 23)
        Me.BtnSeleccionar.TabIndex = 60

        Appearance46.Image = CType(resources.GetObject("Appearance46.Image"), Object)
        Appearance46.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance46.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdIniciar.Appearance = Appearance46
        Me.cmdIniciar.ButtonStyle = CType(14, Infragistics.Win.UIElementButtonStyle)
        Me.cmdIniciar.ImageSize = New System.Drawing.Size(15, 17)
        Me.cmdIniciar.ImageTransparentColor = System.Drawing.Color.White
        Me.cmdIniciar.Location = New System.Drawing.Point(34, 24)
        Me.cmdIniciar.Name = "cmdIniciar"
        Me.cmdIniciar.ShowOutline = False
        Me.cmdIniciar.Size = New System.Drawing.Size(23, 23)
        Me.cmdIniciar.TabIndex = 59

        Appearance47.Image = CType(resources.GetObject("Appearance47.Image"), Object)
        Appearance47.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance47.ImageVAlign = Infragistics.Win.VAlign.Middle
        Me.cmdAvanzar.Appearance = Appearance47
        Me.cmdAvanzar.ButtonStyle = CType(14, Infragistics.Win.UIElementButtonStyle)
        Me.cmdAvanzar.ImageSize = New System.Drawing.Size(15, 17)
        Me.cmdAvanzar.ImageTransparentColor = System.Drawing.Color.White
        Me.cmdAvanzar.Location = New System.Drawing.Point(10, 24)
        Me.cmdAvanzar.Name = "cmdAvanzar"
        Me.cmdAvanzar.ShowOutline = False
        Me.cmdAvanzar.Size = New System.Drawing.Size(23, 23)
        Me.cmdAvanzar.TabIndex = 2

        Me.cmdCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancelar.ButtonStyle = CType(14, Infragistics.Win.UIElementButtonStyle)
        Me.cmdCancelar.Location = New System.Drawing.Point(188, 310)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancelar.TabIndex = 4
        Me.cmdCancelar.Text = "&Cancelar"

        Me.cmdSalir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSalir.ButtonStyle = CType(14, Infragistics.Win.UIElementButtonStyle)
        Me.cmdSalir.Location = New System.Drawing.Point(107, 310)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(75, 23)
        Me.cmdSalir.TabIndex = 3
        Me.cmdSalir.Text = "&Aceptar"

        Appearance48.BackColorAlpha = Infragistics.Win.Alpha.Transparent
        Me.panParametros.Appearance = Appearance48
        Me.panParametros.Controls.Add(Me.lblFieldName)
        Me.panParametros.Controls.Add(Me.txtField)
        Me.panParametros.Location = New System.Drawing.Point(8, 5)
        Me.panParametros.Name = "panParametros"
        Me.panParametros.Size = New System.Drawing.Size(241, 48)
        Me.panParametros.TabIndex = 58
        Me.panParametros.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003

        Me.lblFieldName.BackColor = System.Drawing.Color.Transparent
        Me.lblFieldName.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.lblFieldName.Location = New System.Drawing.Point(4, 2)
        Me.lblFieldName.Name = "lblFieldName"
        Me.lblFieldName.Size = New System.Drawing.Size(95, 16)
        Me.lblFieldName.TabIndex = 19
        Me.lblFieldName.Text = "FieldName"

        Me.txtField.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.txtField.Location = New System.Drawing.Point(20, 21)
        Me.txtField.Name = "txtField"
        Me.txtField.Size = New System.Drawing.Size(100, 20)
        Me.txtField.TabIndex = 5

        Me.GRLista.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance49.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance49.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.GRLista.DisplayLayout.Appearance = Appearance49
        Me.GRLista.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.GRLista.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance50.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance50.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance50.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance50.BorderColor = System.Drawing.SystemColors.Window
        Me.GRLista.DisplayLayout.GroupByBox.Appearance = Appearance50
        Appearance51.ForeColor = System.Drawing.SystemColors.GrayText
        Me.GRLista.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance51
        Me.GRLista.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance52.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance52.BackColor2 = System.Drawing.SystemColors.Control
        Appearance52.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance52.ForeColor = System.Drawing.SystemColors.GrayText
        Me.GRLista.DisplayLayout.GroupByBox.PromptAppearance = Appearance52
        Me.GRLista.DisplayLayout.MaxColScrollRegions = 1
        Me.GRLista.DisplayLayout.MaxRowScrollRegions = 1
        Appearance53.BackColor = System.Drawing.SystemColors.Window
        Appearance53.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GRLista.DisplayLayout.Override.ActiveCellAppearance = Appearance53
        Appearance54.BackColor = System.Drawing.SystemColors.Highlight
        Appearance54.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GRLista.DisplayLayout.Override.ActiveRowAppearance = Appearance54
        Me.GRLista.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.GRLista.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance55.BackColor = System.Drawing.SystemColors.Window
        Me.GRLista.DisplayLayout.Override.CardAreaAppearance = Appearance55
        Appearance56.BorderColor = System.Drawing.Color.Silver
        Appearance56.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.GRLista.DisplayLayout.Override.CellAppearance = Appearance56
        Me.GRLista.DisplayLayout.Override.CellPadding = 0
        Appearance57.BackColor = System.Drawing.SystemColors.Control
        Appearance57.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance57.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance57.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance57.BorderColor = System.Drawing.SystemColors.Window
        Me.GRLista.DisplayLayout.Override.GroupByRowAppearance = Appearance57
        Appearance58.TextHAlignAsString = "Left"
        Me.GRLista.DisplayLayout.Override.HeaderAppearance = Appearance58
        Me.GRLista.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance59.BackColor = System.Drawing.SystemColors.Window
        Appearance59.BorderColor = System.Drawing.Color.Silver
        Me.GRLista.DisplayLayout.Override.RowAppearance = Appearance59
        Appearance60.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GRLista.DisplayLayout.Override.TemplateAddRowAppearance = Appearance60
        Me.GRLista.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.GRLista.Location = New System.Drawing.Point(13, 52)
        Me.GRLista.Name = "GRLista"
        Me.GRLista.Size = New System.Drawing.Size(235, 115)
        Me.GRLista.TabIndex = 1

        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(255, 335)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Controls.Add(Me.cmdConsultar)
        Me.Controls.Add(Me.cmdSelTodo)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(271, 373)
        Me.Name = "frmAssistanceSE"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "F8"
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        CType(Me.GridListSelec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.panParametros, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panParametros.ResumeLayout(False)
        Me.panParametros.PerformLayout()
        CType(Me.GRLista, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
