<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.NuevoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.GenerarArchivoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.AyudaToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtPath = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmdUPath = New Infragistics.Win.Misc.UltraButton
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.AdministraciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LimiparToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.GenerarArchivoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.FormulasToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.SalirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AyudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TópicoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BuscarAyudaSobreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UsoDeLaAyudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.AcercaDeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdUHelpProdFin = New Infragistics.Win.Misc.UltraButton
        Me.cmdUHelpProdIni = New Infragistics.Win.Misc.UltraButton
        Me.TxtCantUIT = New System.Windows.Forms.TextBox
        Me.lblUit = New System.Windows.Forms.Label
        Me.TxtUit = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkProdStock = New System.Windows.Forms.CheckBox
        Me.chkLibroResumido = New System.Windows.Forms.CheckBox
        Me.chkAgrFamilia = New System.Windows.Forms.CheckBox
        Me.chkProdMovto = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtProductoFin = New System.Windows.Forms.TextBox
        Me.txtProductoIni = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkBodegaCons = New System.Windows.Forms.CheckBox
        Me.cboBodegaFin = New System.Windows.Forms.ComboBox
        Me.cboBodegaIni = New System.Windows.Forms.ComboBox
        Me.dtpFechaFin = New System.Windows.Forms.DateTimePicker
        Me.dtpFechaIni = New System.Windows.Forms.DateTimePicker
        Me.cboFormato = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.gbFormato = New System.Windows.Forms.GroupBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.cmdUGenerar = New Infragistics.Win.Misc.UltraButton
        Me.StatusStrip = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuevoToolStripButton, Me.GenerarArchivoToolStripButton, Me.toolStripSeparator, Me.AyudaToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(415, 25)
        Me.ToolStrip1.TabIndex = 14
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'NuevoToolStripButton
        '
        Me.NuevoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NuevoToolStripButton.Image = CType(resources.GetObject("NuevoToolStripButton.Image"), System.Drawing.Image)
        Me.NuevoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NuevoToolStripButton.Name = "NuevoToolStripButton"
        Me.NuevoToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.NuevoToolStripButton.Text = "&Limpiar"
        '
        'GenerarArchivoToolStripButton
        '
        Me.GenerarArchivoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GenerarArchivoToolStripButton.Image = CType(resources.GetObject("GenerarArchivoToolStripButton.Image"), System.Drawing.Image)
        Me.GenerarArchivoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GenerarArchivoToolStripButton.Name = "GenerarArchivoToolStripButton"
        Me.GenerarArchivoToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.GenerarArchivoToolStripButton.Text = "&Generar archivo"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'AyudaToolStripButton
        '
        Me.AyudaToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AyudaToolStripButton.Image = CType(resources.GetObject("AyudaToolStripButton.Image"), System.Drawing.Image)
        Me.AyudaToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AyudaToolStripButton.Name = "AyudaToolStripButton"
        Me.AyudaToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.AyudaToolStripButton.Text = "Ay&uda"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtPath)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.cmdUPath)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 52)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(414, 40)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.TabStop = False
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(110, 13)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.ReadOnly = True
        Me.txtPath.Size = New System.Drawing.Size(274, 20)
        Me.txtPath.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(9, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(86, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Ruta del Archivo"
        '
        'cmdUPath
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        Me.cmdUPath.Appearance = Appearance1
        Me.cmdUPath.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonQuickAccessToolbarButtonAreaButton
        Me.cmdUPath.Location = New System.Drawing.Point(388, 13)
        Me.cmdUPath.Name = "cmdUPath"
        Me.cmdUPath.Size = New System.Drawing.Size(20, 20)
        Me.cmdUPath.TabIndex = 18
        Me.cmdUPath.Text = "?"
        Me.cmdUPath.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(9, 151)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 13)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "Bodega Final"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(9, 124)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(74, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Bodega Inicial"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 13)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Fecha Inicial"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(9, 100)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(62, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Fecha Final"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 221)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(111, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Bodega Consignación"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdministraciónToolStripMenuItem, Me.AyudaToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(415, 24)
        Me.MenuStrip1.TabIndex = 8
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AdministraciónToolStripMenuItem
        '
        Me.AdministraciónToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LimiparToolStripMenuItem, Me.ToolStripMenuItem2, Me.GenerarArchivoToolStripMenuItem, Me.ToolStripMenuItem3, Me.FormulasToolStripMenuItem4, Me.ToolStripSeparator1, Me.SalirToolStripMenuItem})
        Me.AdministraciónToolStripMenuItem.Name = "AdministraciónToolStripMenuItem"
        Me.AdministraciónToolStripMenuItem.Size = New System.Drawing.Size(100, 20)
        Me.AdministraciónToolStripMenuItem.Text = "Administración"
        '
        'LimiparToolStripMenuItem
        '
        Me.LimiparToolStripMenuItem.Name = "LimiparToolStripMenuItem"
        Me.LimiparToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.LimiparToolStripMenuItem.Text = "Limpiar"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(196, 6)
        '
        'GenerarArchivoToolStripMenuItem
        '
        Me.GenerarArchivoToolStripMenuItem.Name = "GenerarArchivoToolStripMenuItem"
        Me.GenerarArchivoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.GenerarArchivoToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.GenerarArchivoToolStripMenuItem.Text = "Generar archivo"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(196, 6)
        '
        'FormulasToolStripMenuItem4
        '
        Me.FormulasToolStripMenuItem4.Name = "FormulasToolStripMenuItem4"
        Me.FormulasToolStripMenuItem4.Size = New System.Drawing.Size(199, 22)
        Me.FormulasToolStripMenuItem4.Text = "Formulas en Comercial"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(196, 6)
        '
        'SalirToolStripMenuItem
        '
        Me.SalirToolStripMenuItem.Name = "SalirToolStripMenuItem"
        Me.SalirToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SalirToolStripMenuItem.Text = "Salir"
        '
        'AyudaToolStripMenuItem
        '
        Me.AyudaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TópicoToolStripMenuItem, Me.BuscarAyudaSobreToolStripMenuItem, Me.UsoDeLaAyudaToolStripMenuItem, Me.ToolStripMenuItem1, Me.AcercaDeToolStripMenuItem})
        Me.AyudaToolStripMenuItem.Name = "AyudaToolStripMenuItem"
        Me.AyudaToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.AyudaToolStripMenuItem.Text = "Ayuda"
        '
        'TópicoToolStripMenuItem
        '
        Me.TópicoToolStripMenuItem.Name = "TópicoToolStripMenuItem"
        Me.TópicoToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.TópicoToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.TópicoToolStripMenuItem.Text = "Tópico"
        '
        'BuscarAyudaSobreToolStripMenuItem
        '
        Me.BuscarAyudaSobreToolStripMenuItem.Name = "BuscarAyudaSobreToolStripMenuItem"
        Me.BuscarAyudaSobreToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.BuscarAyudaSobreToolStripMenuItem.Text = "Buscar ayuda sobre"
        '
        'UsoDeLaAyudaToolStripMenuItem
        '
        Me.UsoDeLaAyudaToolStripMenuItem.Name = "UsoDeLaAyudaToolStripMenuItem"
        Me.UsoDeLaAyudaToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.UsoDeLaAyudaToolStripMenuItem.Text = "Uso de la ayuda"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(173, 6)
        '
        'AcercaDeToolStripMenuItem
        '
        Me.AcercaDeToolStripMenuItem.Name = "AcercaDeToolStripMenuItem"
        Me.AcercaDeToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.AcercaDeToolStripMenuItem.Text = "Acerca de ..."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdUHelpProdFin)
        Me.GroupBox1.Controls.Add(Me.cmdUHelpProdIni)
        Me.GroupBox1.Controls.Add(Me.TxtCantUIT)
        Me.GroupBox1.Controls.Add(Me.lblUit)
        Me.GroupBox1.Controls.Add(Me.TxtUit)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.chkProdStock)
        Me.GroupBox1.Controls.Add(Me.chkLibroResumido)
        Me.GroupBox1.Controls.Add(Me.chkAgrFamilia)
        Me.GroupBox1.Controls.Add(Me.chkProdMovto)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtProductoFin)
        Me.GroupBox1.Controls.Add(Me.txtProductoIni)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.chkBodegaCons)
        Me.GroupBox1.Controls.Add(Me.cboBodegaFin)
        Me.GroupBox1.Controls.Add(Me.cboBodegaIni)
        Me.GroupBox1.Controls.Add(Me.dtpFechaFin)
        Me.GroupBox1.Controls.Add(Me.dtpFechaIni)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 136)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(318, 246)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selección"
        '
        'cmdUHelpProdFin
        '
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        Me.cmdUHelpProdFin.Appearance = Appearance2
        Me.cmdUHelpProdFin.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonQuickAccessToolbarButtonAreaButton
        Me.cmdUHelpProdFin.Location = New System.Drawing.Point(289, 45)
        Me.cmdUHelpProdFin.Name = "cmdUHelpProdFin"
        Me.cmdUHelpProdFin.Size = New System.Drawing.Size(20, 20)
        Me.cmdUHelpProdFin.TabIndex = 19
        Me.cmdUHelpProdFin.Text = "?"
        Me.cmdUHelpProdFin.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'cmdUHelpProdIni
        '
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        Me.cmdUHelpProdIni.Appearance = Appearance3
        Me.cmdUHelpProdIni.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonQuickAccessToolbarButtonAreaButton
        Me.cmdUHelpProdIni.Location = New System.Drawing.Point(289, 19)
        Me.cmdUHelpProdIni.Name = "cmdUHelpProdIni"
        Me.cmdUHelpProdIni.Size = New System.Drawing.Size(20, 20)
        Me.cmdUHelpProdIni.TabIndex = 20
        Me.cmdUHelpProdIni.Text = "?"
        Me.cmdUHelpProdIni.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'TxtCantUIT
        '
        Me.TxtCantUIT.Location = New System.Drawing.Point(177, 193)
        Me.TxtCantUIT.MaxLength = 30
        Me.TxtCantUIT.Name = "TxtCantUIT"
        Me.TxtCantUIT.Size = New System.Drawing.Size(46, 20)
        Me.TxtCantUIT.TabIndex = 40
        Me.TxtCantUIT.Visible = False
        '
        'lblUit
        '
        Me.lblUit.AutoSize = True
        Me.lblUit.Location = New System.Drawing.Point(177, 178)
        Me.lblUit.Name = "lblUit"
        Me.lblUit.Size = New System.Drawing.Size(111, 13)
        Me.lblUit.TabIndex = 39
        Me.lblUit.Text = "Cantidad y Monto UIT"
        Me.lblUit.Visible = False
        '
        'TxtUit
        '
        Me.TxtUit.Location = New System.Drawing.Point(177, 214)
        Me.TxtUit.MaxLength = 30
        Me.TxtUit.Name = "TxtUit"
        Me.TxtUit.Size = New System.Drawing.Size(124, 20)
        Me.TxtUit.TabIndex = 41
        Me.TxtUit.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 199)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(107, 13)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "Productos con Stock"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Enabled = False
        Me.Label5.Location = New System.Drawing.Point(9, 273)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "Libro Resumido"
        Me.Label5.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Enabled = False
        Me.Label4.Location = New System.Drawing.Point(9, 251)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 13)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "Agrupar Familia/Subfamilia"
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 177)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(127, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Productos c/movimientos"
        '
        'chkProdStock
        '
        Me.chkProdStock.AutoSize = True
        Me.chkProdStock.Location = New System.Drawing.Point(156, 199)
        Me.chkProdStock.Name = "chkProdStock"
        Me.chkProdStock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkProdStock.Size = New System.Drawing.Size(15, 14)
        Me.chkProdStock.TabIndex = 11
        Me.chkProdStock.UseVisualStyleBackColor = True
        '
        'chkLibroResumido
        '
        Me.chkLibroResumido.AutoSize = True
        Me.chkLibroResumido.Enabled = False
        Me.chkLibroResumido.Location = New System.Drawing.Point(156, 273)
        Me.chkLibroResumido.Name = "chkLibroResumido"
        Me.chkLibroResumido.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLibroResumido.Size = New System.Drawing.Size(15, 14)
        Me.chkLibroResumido.TabIndex = 32
        Me.chkLibroResumido.UseVisualStyleBackColor = True
        Me.chkLibroResumido.Visible = False
        '
        'chkAgrFamilia
        '
        Me.chkAgrFamilia.AutoSize = True
        Me.chkAgrFamilia.Enabled = False
        Me.chkAgrFamilia.Location = New System.Drawing.Point(156, 251)
        Me.chkAgrFamilia.Name = "chkAgrFamilia"
        Me.chkAgrFamilia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAgrFamilia.Size = New System.Drawing.Size(15, 14)
        Me.chkAgrFamilia.TabIndex = 31
        Me.chkAgrFamilia.UseVisualStyleBackColor = True
        Me.chkAgrFamilia.Visible = False
        '
        'chkProdMovto
        '
        Me.chkProdMovto.AutoSize = True
        Me.chkProdMovto.Location = New System.Drawing.Point(156, 177)
        Me.chkProdMovto.Name = "chkProdMovto"
        Me.chkProdMovto.Size = New System.Drawing.Size(15, 14)
        Me.chkProdMovto.TabIndex = 10
        Me.chkProdMovto.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(75, 13)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Producto Final"
        '
        'txtProductoFin
        '
        Me.txtProductoFin.Location = New System.Drawing.Point(110, 45)
        Me.txtProductoFin.Name = "txtProductoFin"
        Me.txtProductoFin.Size = New System.Drawing.Size(175, 20)
        Me.txtProductoFin.TabIndex = 4
        '
        'txtProductoIni
        '
        Me.txtProductoIni.Location = New System.Drawing.Point(110, 19)
        Me.txtProductoIni.Name = "txtProductoIni"
        Me.HelpProvider1.SetShowHelp(Me.txtProductoIni, True)
        Me.txtProductoIni.Size = New System.Drawing.Size(175, 20)
        Me.txtProductoIni.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Producto Inicial"
        '
        'chkBodegaCons
        '
        Me.chkBodegaCons.AutoSize = True
        Me.chkBodegaCons.Location = New System.Drawing.Point(156, 221)
        Me.chkBodegaCons.Name = "chkBodegaCons"
        Me.chkBodegaCons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkBodegaCons.Size = New System.Drawing.Size(15, 14)
        Me.chkBodegaCons.TabIndex = 12
        Me.chkBodegaCons.UseVisualStyleBackColor = True
        '
        'cboBodegaFin
        '
        Me.cboBodegaFin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBodegaFin.FormattingEnabled = True
        Me.cboBodegaFin.Location = New System.Drawing.Point(110, 148)
        Me.cboBodegaFin.Name = "cboBodegaFin"
        Me.cboBodegaFin.Size = New System.Drawing.Size(175, 21)
        Me.cboBodegaFin.TabIndex = 9
        '
        'cboBodegaIni
        '
        Me.cboBodegaIni.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBodegaIni.FormattingEnabled = True
        Me.cboBodegaIni.Location = New System.Drawing.Point(110, 121)
        Me.cboBodegaIni.Name = "cboBodegaIni"
        Me.cboBodegaIni.Size = New System.Drawing.Size(175, 21)
        Me.cboBodegaIni.TabIndex = 8
        '
        'dtpFechaFin
        '
        Me.dtpFechaFin.Checked = False
        Me.dtpFechaFin.CustomFormat = "dd-MM-yyyy"
        Me.dtpFechaFin.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFechaFin.Location = New System.Drawing.Point(110, 96)
        Me.dtpFechaFin.Name = "dtpFechaFin"
        Me.dtpFechaFin.Size = New System.Drawing.Size(113, 20)
        Me.dtpFechaFin.TabIndex = 7
        '
        'dtpFechaIni
        '
        Me.dtpFechaIni.Checked = False
        Me.dtpFechaIni.CustomFormat = "dd-MM-yyyy"
        Me.dtpFechaIni.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFechaIni.Location = New System.Drawing.Point(110, 70)
        Me.dtpFechaIni.Name = "dtpFechaIni"
        Me.dtpFechaIni.Size = New System.Drawing.Size(113, 20)
        Me.dtpFechaIni.TabIndex = 6
        '
        'cboFormato
        '
        Me.cboFormato.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFormato.FormattingEnabled = True
        Me.cboFormato.Location = New System.Drawing.Point(110, 13)
        Me.cboFormato.Name = "cboFormato"
        Me.cboFormato.Size = New System.Drawing.Size(199, 21)
        Me.cboFormato.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Formato"
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.cboFormato)
        Me.gbFormato.Controls.Add(Me.Label1)
        Me.gbFormato.Location = New System.Drawing.Point(3, 92)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(318, 43)
        Me.gbFormato.TabIndex = 10
        Me.gbFormato.TabStop = False
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.CheckFileExists = False
        Me.SaveFileDialog.Filter = "Archivos de texto (*.txt)|*.txt"
        '
        'cmdUGenerar
        '
        Appearance4.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        Appearance4.Image = CType(resources.GetObject("Appearance4.Image"), Object)
        Appearance4.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance4.TextVAlignAsString = "Bottom"
        Me.cmdUGenerar.Appearance = Appearance4
        Me.cmdUGenerar.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonQuickAccessToolbarButtonAreaButton
        Me.cmdUGenerar.ImageSize = New System.Drawing.Size(28, 28)
        Me.cmdUGenerar.Location = New System.Drawing.Point(326, 98)
        Me.cmdUGenerar.Name = "cmdUGenerar"
        Me.cmdUGenerar.Size = New System.Drawing.Size(85, 72)
        Me.cmdUGenerar.TabIndex = 17
        Me.cmdUGenerar.Text = "Guardar"
        Me.cmdUGenerar.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'StatusStrip
        '
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        Me.StatusStrip.Appearance = Appearance5
        Me.StatusStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip.Location = New System.Drawing.Point(0, 391)
        Me.StatusStrip.Name = "StatusStrip"
        UltraStatusPanel1.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        UltraStatusPanel2.MarqueeInfo.MarqueeDirection = Infragistics.Win.UltraWinStatusBar.Direction.Left
        UltraStatusPanel2.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic
        Me.StatusStrip.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel2})
        Me.StatusStrip.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StatusStrip.Size = New System.Drawing.Size(415, 23)
        Me.StatusStrip.TabIndex = 18
        Me.StatusStrip.Text = "UltraStatusBar1"
        Me.StatusStrip.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2007
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(415, 414)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.cmdUGenerar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbFormato)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(431, 453)
        Me.MinimumSize = New System.Drawing.Size(431, 453)
        Me.Name = "frmMain"
        Me.Text = "Generación de Archivos de Reportes"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbFormato.ResumeLayout(False)
        Me.gbFormato.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents NuevoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GenerarArchivoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AyudaToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AdministraciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LimiparToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GenerarArchivoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AyudaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TópicoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuscarAyudaSobreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UsoDeLaAyudaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AcercaDeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkBodegaCons As System.Windows.Forms.CheckBox
    Friend WithEvents cboBodegaFin As System.Windows.Forms.ComboBox
    Friend WithEvents cboBodegaIni As System.Windows.Forms.ComboBox
    Friend WithEvents dtpFechaFin As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFechaIni As System.Windows.Forms.DateTimePicker
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents cboFormato As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbFormato As System.Windows.Forms.GroupBox
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkProdStock As System.Windows.Forms.CheckBox
    Friend WithEvents chkLibroResumido As System.Windows.Forms.CheckBox
    Friend WithEvents chkAgrFamilia As System.Windows.Forms.CheckBox
    Friend WithEvents chkProdMovto As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtProductoFin As System.Windows.Forms.TextBox
    Friend WithEvents txtProductoIni As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FormulasToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TxtUit As System.Windows.Forms.TextBox
    Friend WithEvents lblUit As System.Windows.Forms.Label
    Friend WithEvents TxtCantUIT As System.Windows.Forms.TextBox
    Friend WithEvents cmdUGenerar As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdUPath As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdUHelpProdFin As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdUHelpProdIni As Infragistics.Win.Misc.UltraButton
    Friend WithEvents StatusStrip As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
End Class
