<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInyecta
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmInyecta))
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraStatusPanel4 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Me.cmdAbrir = New System.Windows.Forms.Button()
        Me.CmdInyectar = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.AdministraciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EliminarProcesoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AyudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TópicoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AceraDeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_log = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mnu_VerLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtArchivo = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ResultadoProceso = New System.Windows.Forms.RichTextBox()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.sta = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbSeparador = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rdbDocumentos = New System.Windows.Forms.RadioButton()
        Me.rdbInventario = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rdbAnalisis = New System.Windows.Forms.RadioButton()
        Me.rdbExportar = New System.Windows.Forms.RadioButton()
        Me.rdbImportar = New System.Windows.Forms.RadioButton()
        Me.grpDocto = New System.Windows.Forms.GroupBox()
        Me.btnbuscarnro = New System.Windows.Forms.Button()
        Me.txtNumeroDocto = New System.Windows.Forms.TextBox()
        Me.cboTipoDocto = New System.Windows.Forms.ComboBox()
        Me.cboSistema = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.grpDocto.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAbrir
        '
        Me.cmdAbrir.Image = CType(resources.GetObject("cmdAbrir.Image"), System.Drawing.Image)
        Me.cmdAbrir.Location = New System.Drawing.Point(649, 18)
        Me.cmdAbrir.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAbrir.Name = "cmdAbrir"
        Me.cmdAbrir.Size = New System.Drawing.Size(44, 26)
        Me.cmdAbrir.TabIndex = 35
        Me.cmdAbrir.UseVisualStyleBackColor = True
        '
        'CmdInyectar
        '
        Me.CmdInyectar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdInyectar.Image = My.Resources.Resources.Integrar
        Me.CmdInyectar.Location = New System.Drawing.Point(740, 33)
        Me.CmdInyectar.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdInyectar.Name = "CmdInyectar"
        Me.CmdInyectar.Size = New System.Drawing.Size(161, 80)
        Me.CmdInyectar.TabIndex = 36
        Me.CmdInyectar.Text = "Procesar"
        Me.CmdInyectar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdInyectar.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdministraciónToolStripMenuItem, Me.AyudaToolStripMenuItem, Me.mnu_log})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(941, 29)
        Me.MenuStrip1.TabIndex = 38
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AdministraciónToolStripMenuItem
        '
        Me.AdministraciónToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EliminarProcesoToolStripMenuItem, Me.ToolStripMenuItem1, Me.SalirToolStripMenuItem})
        Me.AdministraciónToolStripMenuItem.Name = "AdministraciónToolStripMenuItem"
        Me.AdministraciónToolStripMenuItem.Size = New System.Drawing.Size(127, 25)
        Me.AdministraciónToolStripMenuItem.Text = "Administración"
        '
        'EliminarProcesoToolStripMenuItem
        '
        Me.EliminarProcesoToolStripMenuItem.Name = "EliminarProcesoToolStripMenuItem"
        Me.EliminarProcesoToolStripMenuItem.Size = New System.Drawing.Size(140, 26)
        Me.EliminarProcesoToolStripMenuItem.Text = "Procesar"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(137, 6)
        '
        'SalirToolStripMenuItem
        '
        Me.SalirToolStripMenuItem.Name = "SalirToolStripMenuItem"
        Me.SalirToolStripMenuItem.Size = New System.Drawing.Size(140, 26)
        Me.SalirToolStripMenuItem.Text = "Salir"
        '
        'AyudaToolStripMenuItem
        '
        Me.AyudaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TópicoToolStripMenuItem, Me.AceraDeToolStripMenuItem})
        Me.AyudaToolStripMenuItem.Name = "AyudaToolStripMenuItem"
        Me.AyudaToolStripMenuItem.Size = New System.Drawing.Size(66, 25)
        Me.AyudaToolStripMenuItem.Text = "Ayuda"
        '
        'TópicoToolStripMenuItem
        '
        Me.TópicoToolStripMenuItem.Name = "TópicoToolStripMenuItem"
        Me.TópicoToolStripMenuItem.Size = New System.Drawing.Size(149, 26)
        Me.TópicoToolStripMenuItem.Text = "Tópico"
        '
        'AceraDeToolStripMenuItem
        '
        Me.AceraDeToolStripMenuItem.Name = "AceraDeToolStripMenuItem"
        Me.AceraDeToolStripMenuItem.Size = New System.Drawing.Size(149, 26)
        Me.AceraDeToolStripMenuItem.Text = "Acerca De"
        '
        'mnu_log
        '
        Me.mnu_log.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mnu_VerLog})
        Me.mnu_log.Name = "mnu_log"
        Me.mnu_log.Size = New System.Drawing.Size(48, 25)
        Me.mnu_log.Text = "Log"
        '
        'Mnu_VerLog
        '
        Me.Mnu_VerLog.Enabled = False
        Me.Mnu_VerLog.Name = "Mnu_VerLog"
        Me.Mnu_VerLog.Size = New System.Drawing.Size(256, 26)
        Me.Mnu_VerLog.Text = "Ver resultado del proceso"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtArchivo)
        Me.GroupBox1.Controls.Add(Me.cmdAbrir)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 139)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(701, 52)
        Me.GroupBox1.TabIndex = 40
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Archivo"
        '
        'txtArchivo
        '
        Me.txtArchivo.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtArchivo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtArchivo.Location = New System.Drawing.Point(15, 20)
        Me.txtArchivo.Margin = New System.Windows.Forms.Padding(4)
        Me.txtArchivo.Name = "txtArchivo"
        Me.txtArchivo.ReadOnly = True
        Me.txtArchivo.Size = New System.Drawing.Size(625, 22)
        Me.txtArchivo.TabIndex = 36
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ResultadoProceso)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 192)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(701, 241)
        Me.GroupBox2.TabIndex = 49
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Proceso"
        '
        'ResultadoProceso
        '
        Me.ResultadoProceso.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ResultadoProceso.Location = New System.Drawing.Point(12, 26)
        Me.ResultadoProceso.Margin = New System.Windows.Forms.Padding(4)
        Me.ResultadoProceso.Name = "ResultadoProceso"
        Me.ResultadoProceso.ReadOnly = True
        Me.ResultadoProceso.Size = New System.Drawing.Size(680, 198)
        Me.ResultadoProceso.TabIndex = 0
        Me.ResultadoProceso.Text = ""
        '
        'OpenFileDialog
        '
        '
        'sta
        '
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.sta.Appearance = Appearance3
        Me.sta.Location = New System.Drawing.Point(0, 429)
        Me.sta.Margin = New System.Windows.Forms.Padding(4)
        Me.sta.Name = "sta"
        Appearance2.TextHAlignAsString = "Center"
        UltraStatusPanel1.Appearance = Appearance2
        UltraStatusPanel1.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic
        UltraStatusPanel1.Width = 158
        UltraStatusPanel4.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        UltraStatusPanel4.Width = 200
        UltraStatusPanel2.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic
        UltraStatusPanel2.Width = 200
        Me.sta.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel4, UltraStatusPanel2})
        Me.sta.Size = New System.Drawing.Size(941, 28)
        Me.sta.TabIndex = 50
        Me.sta.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2007
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbSeparador)
        Me.GroupBox3.Location = New System.Drawing.Point(712, 139)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(207, 52)
        Me.GroupBox3.TabIndex = 51
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Separador"
        '
        'cmbSeparador
        '
        Me.cmbSeparador.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmbSeparador.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSeparador.FormattingEnabled = True
        Me.cmbSeparador.Items.AddRange(New Object() {"(Punto y Coma)", "(Coma)"})
        Me.cmbSeparador.Location = New System.Drawing.Point(15, 17)
        Me.cmbSeparador.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbSeparador.Name = "cmbSeparador"
        Me.cmbSeparador.Size = New System.Drawing.Size(160, 24)
        Me.cmbSeparador.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdbDocumentos)
        Me.GroupBox4.Controls.Add(Me.rdbInventario)
        Me.GroupBox4.Location = New System.Drawing.Point(712, 192)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox4.Size = New System.Drawing.Size(207, 75)
        Me.GroupBox4.TabIndex = 52
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Documento"
        '
        'rdbDocumentos
        '
        Me.rdbDocumentos.AutoSize = True
        Me.rdbDocumentos.Checked = True
        Me.rdbDocumentos.Location = New System.Drawing.Point(15, 23)
        Me.rdbDocumentos.Margin = New System.Windows.Forms.Padding(4)
        Me.rdbDocumentos.Name = "rdbDocumentos"
        Me.rdbDocumentos.Size = New System.Drawing.Size(140, 20)
        Me.rdbDocumentos.TabIndex = 1
        Me.rdbDocumentos.TabStop = True
        Me.rdbDocumentos.Text = "Otros Documentos"
        Me.rdbDocumentos.UseVisualStyleBackColor = True
        '
        'rdbInventario
        '
        Me.rdbInventario.AutoSize = True
        Me.rdbInventario.Location = New System.Drawing.Point(15, 46)
        Me.rdbInventario.Margin = New System.Windows.Forms.Padding(4)
        Me.rdbInventario.Name = "rdbInventario"
        Me.rdbInventario.Size = New System.Drawing.Size(124, 20)
        Me.rdbInventario.TabIndex = 0
        Me.rdbInventario.Text = "Inventario Inicial"
        Me.rdbInventario.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rdbAnalisis)
        Me.GroupBox5.Controls.Add(Me.rdbExportar)
        Me.GroupBox5.Controls.Add(Me.rdbImportar)
        Me.GroupBox5.Location = New System.Drawing.Point(4, 28)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(298, 111)
        Me.GroupBox5.TabIndex = 53
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Acción"
        '
        'rdbAnalisis
        '
        Me.rdbAnalisis.AutoSize = True
        Me.rdbAnalisis.Location = New System.Drawing.Point(6, 52)
        Me.rdbAnalisis.Margin = New System.Windows.Forms.Padding(4)
        Me.rdbAnalisis.Name = "rdbAnalisis"
        Me.rdbAnalisis.Size = New System.Drawing.Size(264, 20)
        Me.rdbAnalisis.TabIndex = 2
        Me.rdbAnalisis.Text = "Actualización - Análisis de Encabezado"
        Me.rdbAnalisis.UseVisualStyleBackColor = True
        Me.rdbAnalisis.Visible = False
        '
        'rdbExportar
        '
        Me.rdbExportar.AutoSize = True
        Me.rdbExportar.Location = New System.Drawing.Point(116, 24)
        Me.rdbExportar.Margin = New System.Windows.Forms.Padding(4)
        Me.rdbExportar.Name = "rdbExportar"
        Me.rdbExportar.Size = New System.Drawing.Size(76, 20)
        Me.rdbExportar.TabIndex = 1
        Me.rdbExportar.Text = "Plantilla"
        Me.rdbExportar.UseVisualStyleBackColor = True
        '
        'rdbImportar
        '
        Me.rdbImportar.AutoSize = True
        Me.rdbImportar.Checked = True
        Me.rdbImportar.Location = New System.Drawing.Point(8, 23)
        Me.rdbImportar.Margin = New System.Windows.Forms.Padding(4)
        Me.rdbImportar.Name = "rdbImportar"
        Me.rdbImportar.Size = New System.Drawing.Size(76, 20)
        Me.rdbImportar.TabIndex = 0
        Me.rdbImportar.TabStop = True
        Me.rdbImportar.Text = "Inyectar"
        Me.rdbImportar.UseVisualStyleBackColor = True
        '
        'grpDocto
        '
        Me.grpDocto.Controls.Add(Me.btnbuscarnro)
        Me.grpDocto.Controls.Add(Me.txtNumeroDocto)
        Me.grpDocto.Controls.Add(Me.cboTipoDocto)
        Me.grpDocto.Controls.Add(Me.cboSistema)
        Me.grpDocto.Controls.Add(Me.Label3)
        Me.grpDocto.Controls.Add(Me.Label2)
        Me.grpDocto.Controls.Add(Me.Label1)
        Me.grpDocto.Location = New System.Drawing.Point(310, 28)
        Me.grpDocto.Margin = New System.Windows.Forms.Padding(4)
        Me.grpDocto.Name = "grpDocto"
        Me.grpDocto.Padding = New System.Windows.Forms.Padding(4)
        Me.grpDocto.Size = New System.Drawing.Size(395, 111)
        Me.grpDocto.TabIndex = 54
        Me.grpDocto.TabStop = False
        Me.grpDocto.Text = "Documento"
        '
        'btnbuscarnro
        '
        Me.btnbuscarnro.Image = CType(resources.GetObject("btnbuscarnro.Image"), System.Drawing.Image)
        Me.btnbuscarnro.Location = New System.Drawing.Point(357, 72)
        Me.btnbuscarnro.Margin = New System.Windows.Forms.Padding(4)
        Me.btnbuscarnro.Name = "btnbuscarnro"
        Me.btnbuscarnro.Size = New System.Drawing.Size(35, 26)
        Me.btnbuscarnro.TabIndex = 58
        Me.btnbuscarnro.Text = "..."
        Me.btnbuscarnro.UseVisualStyleBackColor = True
        '
        'txtNumeroDocto
        '
        Me.txtNumeroDocto.Enabled = False
        Me.txtNumeroDocto.Location = New System.Drawing.Point(127, 76)
        Me.txtNumeroDocto.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNumeroDocto.Name = "txtNumeroDocto"
        Me.txtNumeroDocto.Size = New System.Drawing.Size(223, 22)
        Me.txtNumeroDocto.TabIndex = 57
        '
        'cboTipoDocto
        '
        Me.cboTipoDocto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipoDocto.FormattingEnabled = True
        Me.cboTipoDocto.Location = New System.Drawing.Point(127, 47)
        Me.cboTipoDocto.Margin = New System.Windows.Forms.Padding(4)
        Me.cboTipoDocto.Name = "cboTipoDocto"
        Me.cboTipoDocto.Size = New System.Drawing.Size(265, 24)
        Me.cboTipoDocto.TabIndex = 56
        '
        'cboSistema
        '
        Me.cboSistema.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSistema.FormattingEnabled = True
        Me.cboSistema.Location = New System.Drawing.Point(127, 17)
        Me.cboSistema.Margin = New System.Windows.Forms.Padding(4)
        Me.cboSistema.Name = "cboSistema"
        Me.cboSistema.Size = New System.Drawing.Size(265, 24)
        Me.cboSistema.TabIndex = 55
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 79)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Número"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 52)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Tipo Documento"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 22)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Sistema"
        '
        'FrmInyecta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(941, 457)
        Me.Controls.Add(Me.grpDocto)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.sta)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CmdInyectar)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(959, 505)
        Me.MinimumSize = New System.Drawing.Size(959, 505)
        Me.Name = "FrmInyecta"
        Me.Text = "Inyección de Documentos Comerciales"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.grpDocto.ResumeLayout(False)
        Me.grpDocto.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdAbrir As System.Windows.Forms.Button
    Friend WithEvents CmdInyectar As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AdministraciónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EliminarProcesoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AyudaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TópicoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_log As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mnu_VerLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtArchivo As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ResultadoProceso As System.Windows.Forms.RichTextBox
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sta As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSeparador As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbDocumentos As System.Windows.Forms.RadioButton
    Friend WithEvents rdbInventario As System.Windows.Forms.RadioButton
    Friend WithEvents AceraDeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbExportar As System.Windows.Forms.RadioButton
    Friend WithEvents rdbImportar As System.Windows.Forms.RadioButton
    Friend WithEvents grpDocto As System.Windows.Forms.GroupBox
    Friend WithEvents txtNumeroDocto As System.Windows.Forms.TextBox
    Friend WithEvents cboTipoDocto As System.Windows.Forms.ComboBox
    Friend WithEvents cboSistema As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnbuscarnro As System.Windows.Forms.Button
    Friend WithEvents rdbAnalisis As System.Windows.Forms.RadioButton

End Class
