Partial Class frmWIntegracion
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel3 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWIntegracion))
        Me.GrbDoctoActual = New System.Windows.Forms.GroupBox
        Me.GrFecha = New System.Windows.Forms.GroupBox
        Me.DtFecha = New System.Windows.Forms.DateTimePicker
        Me.RdFecha = New System.Windows.Forms.RadioButton
        Me.RdDocumento = New System.Windows.Forms.RadioButton
        Me.RdProceso = New System.Windows.Forms.RadioButton
        Me.ChkFechaDS = New System.Windows.Forms.CheckBox
        Me.ChkFechaSel = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.CmbDoctoDestino = New System.Windows.Forms.ComboBox
        Me.CmbDoctoOrigen = New System.Windows.Forms.ComboBox
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip
        Me.AdministraciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LimpiarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LeerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.GenerarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.CancelarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tsSistema = New System.Windows.Forms.ToolStripMenuItem
        Me.tsSistemaTodos = New System.Windows.Forms.ToolStripMenuItem
        Me.tsSistemaCompras = New System.Windows.Forms.ToolStripMenuItem
        Me.tsSistemaInventario = New System.Windows.Forms.ToolStripMenuItem
        Me.tsSistemaProduccion = New System.Windows.Forms.ToolStripMenuItem
        Me.tsSistemaVentas = New System.Windows.Forms.ToolStripMenuItem
        Me.tsSistemaOtro = New System.Windows.Forms.ToolStripMenuItem
        Me.AgrupacionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MantenerAtribCtaCteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AgruparDocumentosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SinAgruparToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AyudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TópicoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcercaDeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.grdNumeros = New System.Windows.Forms.GroupBox
        Me.UltraButton1 = New Infragistics.Win.Misc.UltraButton
        Me.UbtnNumeroDesde = New Infragistics.Win.Misc.UltraButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtNroHasta = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNroDesde = New System.Windows.Forms.TextBox
        Me.grdCtaCte = New System.Windows.Forms.GroupBox
        Me.UBtnCtaCte = New Infragistics.Win.Misc.UltraButton
        Me.gridCtaCte = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.TxtCtaCte = New System.Windows.Forms.TextBox
        Me.grdFDocto = New System.Windows.Forms.GroupBox
        Me.dtpFDoctoHasta = New System.Windows.Forms.DateTimePicker
        Me.dtpFDoctoDesde = New System.Windows.Forms.DateTimePicker
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.grDoctos = New Infragistics.Win.Misc.UltraGroupBox
        Me.GrdDoctosWZ = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.UltraExpandableGroupBox3 = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel3 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.chkProvLP = New System.Windows.Forms.CheckBox
        Me.btnLeer = New Infragistics.Win.Misc.UltraButton
        Me.BtnCancelar = New Infragistics.Win.Misc.UltraButton
        Me.btnGenerar = New Infragistics.Win.Misc.UltraButton
        Me.sbBarra = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        Me.grpFiltrosRec = New System.Windows.Forms.GroupBox
        Me.txtFecDesRec = New System.Windows.Forms.TextBox
        Me.txtFecHasRec = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtNroDesRec = New System.Windows.Forms.TextBox
        Me.txtNroHasRec = New System.Windows.Forms.TextBox
        Me.txtCtaCteRec = New System.Windows.Forms.TextBox
        Me.TxtDocOrigRec = New System.Windows.Forms.TextBox
        Me.txtdocDesRec = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GrbDoctoActual.SuspendLayout()
        Me.GrFecha.SuspendLayout()
        Me.MenuStrip2.SuspendLayout()
        Me.grdNumeros.SuspendLayout()
        Me.grdCtaCte.SuspendLayout()
        CType(Me.gridCtaCte, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grdFDocto.SuspendLayout()
        CType(Me.grDoctos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grDoctos.SuspendLayout()
        CType(Me.GrdDoctosWZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraExpandableGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExpandableGroupBox3.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel3.SuspendLayout()
        Me.grpFiltrosRec.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrbDoctoActual
        '
        Me.GrbDoctoActual.Controls.Add(Me.GrFecha)
        Me.GrbDoctoActual.Controls.Add(Me.ChkFechaDS)
        Me.GrbDoctoActual.Controls.Add(Me.ChkFechaSel)
        Me.GrbDoctoActual.Controls.Add(Me.Label6)
        Me.GrbDoctoActual.Controls.Add(Me.Label5)
        Me.GrbDoctoActual.Controls.Add(Me.CmbDoctoDestino)
        Me.GrbDoctoActual.Controls.Add(Me.CmbDoctoOrigen)
        Me.GrbDoctoActual.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.GrbDoctoActual.Location = New System.Drawing.Point(3, -2)
        Me.GrbDoctoActual.Name = "GrbDoctoActual"
        Me.GrbDoctoActual.Size = New System.Drawing.Size(203, 170)
        Me.GrbDoctoActual.TabIndex = 1
        Me.GrbDoctoActual.TabStop = False
        Me.GrbDoctoActual.Text = "Tipo Documento"
        '
        'GrFecha
        '
        Me.GrFecha.Controls.Add(Me.DtFecha)
        Me.GrFecha.Controls.Add(Me.RdFecha)
        Me.GrFecha.Controls.Add(Me.RdDocumento)
        Me.GrFecha.Controls.Add(Me.RdProceso)
        Me.GrFecha.Location = New System.Drawing.Point(6, 95)
        Me.GrFecha.Name = "GrFecha"
        Me.GrFecha.Size = New System.Drawing.Size(199, 68)
        Me.GrFecha.TabIndex = 13
        Me.GrFecha.TabStop = False
        Me.GrFecha.Text = "Fecha a asignar"
        '
        'DtFecha
        '
        Me.DtFecha.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DtFecha.Location = New System.Drawing.Point(66, 41)
        Me.DtFecha.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.DtFecha.Name = "DtFecha"
        Me.DtFecha.Size = New System.Drawing.Size(93, 24)
        Me.DtFecha.TabIndex = 6
        '
        'RdFecha
        '
        Me.RdFecha.AutoSize = True
        Me.RdFecha.Location = New System.Drawing.Point(6, 42)
        Me.RdFecha.Name = "RdFecha"
        Me.RdFecha.Size = New System.Drawing.Size(65, 21)
        Me.RdFecha.TabIndex = 2
        Me.RdFecha.Text = "Fecha"
        Me.RdFecha.UseVisualStyleBackColor = True
        '
        'RdDocumento
        '
        Me.RdDocumento.AutoSize = True
        Me.RdDocumento.Location = New System.Drawing.Point(85, 18)
        Me.RdDocumento.Name = "RdDocumento"
        Me.RdDocumento.Size = New System.Drawing.Size(102, 21)
        Me.RdDocumento.TabIndex = 1
        Me.RdDocumento.Text = "Documento"
        Me.RdDocumento.UseVisualStyleBackColor = True
        '
        'RdProceso
        '
        Me.RdProceso.AutoSize = True
        Me.RdProceso.Checked = True
        Me.RdProceso.Location = New System.Drawing.Point(6, 18)
        Me.RdProceso.Name = "RdProceso"
        Me.RdProceso.Size = New System.Drawing.Size(78, 21)
        Me.RdProceso.TabIndex = 0
        Me.RdProceso.TabStop = True
        Me.RdProceso.Text = "Proceso"
        Me.RdProceso.UseVisualStyleBackColor = True
        '
        'ChkFechaDS
        '
        Me.ChkFechaDS.AutoSize = True
        Me.ChkFechaDS.Location = New System.Drawing.Point(12, 95)
        Me.ChkFechaDS.Name = "ChkFechaDS"
        Me.ChkFechaDS.Size = New System.Drawing.Size(143, 21)
        Me.ChkFechaDS.TabIndex = 12
        Me.ChkFechaDS.Text = "Fecha Documento"
        Me.ChkFechaDS.UseVisualStyleBackColor = True
        '
        'ChkFechaSel
        '
        Me.ChkFechaSel.AutoSize = True
        Me.ChkFechaSel.Location = New System.Drawing.Point(12, 114)
        Me.ChkFechaSel.Name = "ChkFechaSel"
        Me.ChkFechaSel.Size = New System.Drawing.Size(70, 21)
        Me.ChkFechaSel.TabIndex = 13
        Me.ChkFechaSel.Text = "Fecha "
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 55)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 17)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Destino"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 17)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Origen"
        '
        'CmbDoctoDestino
        '
        Me.CmbDoctoDestino.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDoctoDestino.FormattingEnabled = True
        Me.CmbDoctoDestino.Location = New System.Drawing.Point(12, 68)
        Me.CmbDoctoDestino.Name = "CmbDoctoDestino"
        Me.CmbDoctoDestino.Size = New System.Drawing.Size(185, 25)
        Me.CmbDoctoDestino.TabIndex = 11
        '
        'CmbDoctoOrigen
        '
        Me.CmbDoctoOrigen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDoctoOrigen.FormattingEnabled = True
        Me.CmbDoctoOrigen.Location = New System.Drawing.Point(12, 30)
        Me.CmbDoctoOrigen.Name = "CmbDoctoOrigen"
        Me.CmbDoctoOrigen.Size = New System.Drawing.Size(185, 25)
        Me.CmbDoctoOrigen.TabIndex = 1
        '
        'MenuStrip2
        '
        Me.MenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdministraciónToolStripMenuItem, Me.tsSistema, Me.AgrupacionToolStripMenuItem, Me.AyudaToolStripMenuItem})
        Me.MenuStrip2.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip2.Name = "MenuStrip2"
        Me.MenuStrip2.Size = New System.Drawing.Size(927, 29)
        Me.MenuStrip2.TabIndex = 6
        Me.MenuStrip2.Text = "MenuStrip2"
        '
        'AdministraciónToolStripMenuItem
        '
        Me.AdministraciónToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LimpiarToolStripMenuItem, Me.LeerToolStripMenuItem, Me.ToolStripMenuItem1, Me.GenerarToolStripMenuItem, Me.ToolStripMenuItem2, Me.CancelarToolStripMenuItem})
        Me.AdministraciónToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.AdministraciónToolStripMenuItem.Name = "AdministraciónToolStripMenuItem"
        Me.AdministraciónToolStripMenuItem.Size = New System.Drawing.Size(108, 25)
        Me.AdministraciónToolStripMenuItem.Text = "Administración"
        '
        'LimpiarToolStripMenuItem
        '
        Me.LimpiarToolStripMenuItem.Name = "LimpiarToolStripMenuItem"
        Me.LimpiarToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.LimpiarToolStripMenuItem.Text = "Limpiar"
        '
        'LeerToolStripMenuItem
        '
        Me.LeerToolStripMenuItem.Name = "LeerToolStripMenuItem"
        Me.LeerToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.LeerToolStripMenuItem.Text = "Leer"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(125, 6)
        '
        'GenerarToolStripMenuItem
        '
        Me.GenerarToolStripMenuItem.Name = "GenerarToolStripMenuItem"
        Me.GenerarToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.GenerarToolStripMenuItem.Text = "Generar"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(125, 6)
        '
        'CancelarToolStripMenuItem
        '
        Me.CancelarToolStripMenuItem.Name = "CancelarToolStripMenuItem"
        Me.CancelarToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.CancelarToolStripMenuItem.Text = "Cancelar"
        '
        'tsSistema
        '
        Me.tsSistema.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsSistemaTodos, Me.tsSistemaCompras, Me.tsSistemaInventario, Me.tsSistemaProduccion, Me.tsSistemaVentas, Me.tsSistemaOtro})
        Me.tsSistema.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.tsSistema.Name = "tsSistema"
        Me.tsSistema.Size = New System.Drawing.Size(67, 25)
        Me.tsSistema.Text = "Sistema"
        '
        'tsSistemaTodos
        '
        Me.tsSistemaTodos.Name = "tsSistemaTodos"
        Me.tsSistemaTodos.Size = New System.Drawing.Size(145, 22)
        Me.tsSistemaTodos.Text = "(Todos)"
        '
        'tsSistemaCompras
        '
        Me.tsSistemaCompras.Name = "tsSistemaCompras"
        Me.tsSistemaCompras.Size = New System.Drawing.Size(145, 22)
        Me.tsSistemaCompras.Text = "Compras"
        '
        'tsSistemaInventario
        '
        Me.tsSistemaInventario.Name = "tsSistemaInventario"
        Me.tsSistemaInventario.Size = New System.Drawing.Size(145, 22)
        Me.tsSistemaInventario.Text = "Inventario"
        '
        'tsSistemaProduccion
        '
        Me.tsSistemaProduccion.Name = "tsSistemaProduccion"
        Me.tsSistemaProduccion.Size = New System.Drawing.Size(145, 22)
        Me.tsSistemaProduccion.Text = "Produccion"
        Me.tsSistemaProduccion.Visible = False
        '
        'tsSistemaVentas
        '
        Me.tsSistemaVentas.Name = "tsSistemaVentas"
        Me.tsSistemaVentas.Size = New System.Drawing.Size(145, 22)
        Me.tsSistemaVentas.Text = "Ventas"
        '
        'tsSistemaOtro
        '
        Me.tsSistemaOtro.Name = "tsSistemaOtro"
        Me.tsSistemaOtro.Size = New System.Drawing.Size(145, 22)
        Me.tsSistemaOtro.Text = "Otro"
        '
        'AgrupacionToolStripMenuItem
        '
        Me.AgrupacionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MantenerAtribCtaCteToolStripMenuItem, Me.AgruparDocumentosToolStripMenuItem, Me.SinAgruparToolStripMenuItem})
        Me.AgrupacionToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.AgrupacionToolStripMenuItem.Name = "AgrupacionToolStripMenuItem"
        Me.AgrupacionToolStripMenuItem.Size = New System.Drawing.Size(89, 25)
        Me.AgrupacionToolStripMenuItem.Text = "Agrupación"
        '
        'MantenerAtribCtaCteToolStripMenuItem
        '
        Me.MantenerAtribCtaCteToolStripMenuItem.Name = "MantenerAtribCtaCteToolStripMenuItem"
        Me.MantenerAtribCtaCteToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.MantenerAtribCtaCteToolStripMenuItem.Text = "Mantener Atrib CtaCte"
        '
        'AgruparDocumentosToolStripMenuItem
        '
        Me.AgruparDocumentosToolStripMenuItem.Name = "AgruparDocumentosToolStripMenuItem"
        Me.AgruparDocumentosToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.AgruparDocumentosToolStripMenuItem.Text = "Agrupar Documentos"
        '
        'SinAgruparToolStripMenuItem
        '
        Me.SinAgruparToolStripMenuItem.Name = "SinAgruparToolStripMenuItem"
        Me.SinAgruparToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.SinAgruparToolStripMenuItem.Text = "Sin Agrupar"
        '
        'AyudaToolStripMenuItem
        '
        Me.AyudaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TópicoToolStripMenuItem, Me.AcercaDeToolStripMenuItem})
        Me.AyudaToolStripMenuItem.Name = "AyudaToolStripMenuItem"
        Me.AyudaToolStripMenuItem.Size = New System.Drawing.Size(66, 25)
        Me.AyudaToolStripMenuItem.Text = "Ayuda"
        '
        'TópicoToolStripMenuItem
        '
        Me.TópicoToolStripMenuItem.Name = "TópicoToolStripMenuItem"
        Me.TópicoToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.TópicoToolStripMenuItem.Text = "Tópico"
        '
        'AcercaDeToolStripMenuItem
        '
        Me.AcercaDeToolStripMenuItem.Name = "AcercaDeToolStripMenuItem"
        Me.AcercaDeToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.AcercaDeToolStripMenuItem.Text = "Acerca de ..."
        '
        'grdNumeros
        '
        Me.grdNumeros.Controls.Add(Me.UltraButton1)
        Me.grdNumeros.Controls.Add(Me.UbtnNumeroDesde)
        Me.grdNumeros.Controls.Add(Me.Label2)
        Me.grdNumeros.Controls.Add(Me.txtNroHasta)
        Me.grdNumeros.Controls.Add(Me.Label1)
        Me.grdNumeros.Controls.Add(Me.txtNroDesde)
        Me.grdNumeros.Font = New System.Drawing.Font("Trebuchet MS", 8.0!)
        Me.grdNumeros.Location = New System.Drawing.Point(429, 50)
        Me.grdNumeros.Name = "grdNumeros"
        Me.grdNumeros.Size = New System.Drawing.Size(230, 96)
        Me.grdNumeros.TabIndex = 4
        Me.grdNumeros.TabStop = False
        Me.grdNumeros.Text = "Números"
        '
        'UltraButton1
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraButton1.Appearance = Appearance1
        Me.UltraButton1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.UltraButton1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.UltraButton1.Location = New System.Drawing.Point(179, 62)
        Me.UltraButton1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.UltraButton1.Name = "UltraButton1"
        Me.UltraButton1.Size = New System.Drawing.Size(22, 20)
        Me.UltraButton1.TabIndex = 19
        Me.UltraButton1.Text = "?"
        Me.UltraButton1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UbtnNumeroDesde
        '
        Appearance41.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance41.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance41.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UbtnNumeroDesde.Appearance = Appearance41
        Me.UbtnNumeroDesde.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.UbtnNumeroDesde.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.UbtnNumeroDesde.Location = New System.Drawing.Point(179, 26)
        Me.UbtnNumeroDesde.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.UbtnNumeroDesde.Name = "UbtnNumeroDesde"
        Me.UbtnNumeroDesde.Size = New System.Drawing.Size(22, 20)
        Me.UbtnNumeroDesde.TabIndex = 20
        Me.UbtnNumeroDesde.Text = "?"
        Me.UbtnNumeroDesde.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label2.Location = New System.Drawing.Point(16, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 17)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Hasta"
        '
        'txtNroHasta
        '
        Me.txtNroHasta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNroHasta.Location = New System.Drawing.Point(16, 61)
        Me.txtNroHasta.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtNroHasta.Name = "txtNroHasta"
        Me.txtNroHasta.Size = New System.Drawing.Size(158, 25)
        Me.txtNroHasta.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Label1.Location = New System.Drawing.Point(14, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 17)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Desde"
        '
        'txtNroDesde
        '
        Me.txtNroDesde.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNroDesde.Location = New System.Drawing.Point(15, 26)
        Me.txtNroDesde.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtNroDesde.Name = "txtNroDesde"
        Me.txtNroDesde.Size = New System.Drawing.Size(158, 25)
        Me.txtNroDesde.TabIndex = 7
        '
        'grdCtaCte
        '
        Me.grdCtaCte.Controls.Add(Me.UBtnCtaCte)
        Me.grdCtaCte.Controls.Add(Me.gridCtaCte)
        Me.grdCtaCte.Controls.Add(Me.TxtCtaCte)
        Me.grdCtaCte.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.grdCtaCte.Location = New System.Drawing.Point(207, -2)
        Me.grdCtaCte.Name = "grdCtaCte"
        Me.grdCtaCte.Size = New System.Drawing.Size(219, 170)
        Me.grdCtaCte.TabIndex = 2
        Me.grdCtaCte.TabStop = False
        Me.grdCtaCte.Text = "CtaCte"
        '
        'UBtnCtaCte
        '
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UBtnCtaCte.Appearance = Appearance2
        Me.UBtnCtaCte.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.UBtnCtaCte.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.UBtnCtaCte.Location = New System.Drawing.Point(188, 12)
        Me.UBtnCtaCte.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.UBtnCtaCte.Name = "UBtnCtaCte"
        Me.UBtnCtaCte.Size = New System.Drawing.Size(22, 20)
        Me.UBtnCtaCte.TabIndex = 21
        Me.UBtnCtaCte.Text = "?"
        Me.UBtnCtaCte.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'gridCtaCte
        '
        Me.gridCtaCte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Appearance16.BackColor = System.Drawing.SystemColors.Window
        Appearance16.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.gridCtaCte.DisplayLayout.Appearance = Appearance16
        Me.gridCtaCte.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.gridCtaCte.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance5.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance5.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance5.BorderColor = System.Drawing.SystemColors.Window
        Me.gridCtaCte.DisplayLayout.GroupByBox.Appearance = Appearance5
        Appearance6.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridCtaCte.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance6
        Me.gridCtaCte.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance7.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance7.BackColor2 = System.Drawing.SystemColors.Control
        Appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance7.ForeColor = System.Drawing.SystemColors.GrayText
        Me.gridCtaCte.DisplayLayout.GroupByBox.PromptAppearance = Appearance7
        Me.gridCtaCte.DisplayLayout.MaxColScrollRegions = 1
        Me.gridCtaCte.DisplayLayout.MaxRowScrollRegions = 1
        Appearance8.BackColor = System.Drawing.SystemColors.Window
        Appearance8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridCtaCte.DisplayLayout.Override.ActiveCellAppearance = Appearance8
        Appearance9.BackColor = System.Drawing.SystemColors.Highlight
        Appearance9.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.gridCtaCte.DisplayLayout.Override.ActiveRowAppearance = Appearance9
        Me.gridCtaCte.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.gridCtaCte.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance25.BackColor = System.Drawing.SystemColors.Window
        Me.gridCtaCte.DisplayLayout.Override.CardAreaAppearance = Appearance25
        Appearance10.BorderColor = System.Drawing.Color.Silver
        Appearance10.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.gridCtaCte.DisplayLayout.Override.CellAppearance = Appearance10
        Me.gridCtaCte.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.gridCtaCte.DisplayLayout.Override.CellPadding = 0
        Appearance31.BackColor = System.Drawing.SystemColors.Control
        Appearance31.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance31.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance31.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance31.BorderColor = System.Drawing.SystemColors.Window
        Me.gridCtaCte.DisplayLayout.Override.GroupByRowAppearance = Appearance31
        Appearance32.TextHAlignAsString = "Left"
        Me.gridCtaCte.DisplayLayout.Override.HeaderAppearance = Appearance32
        Me.gridCtaCte.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.gridCtaCte.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance33.BackColor = System.Drawing.SystemColors.Window
        Appearance33.BorderColor = System.Drawing.Color.Silver
        Me.gridCtaCte.DisplayLayout.Override.RowAppearance = Appearance33
        Me.gridCtaCte.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.gridCtaCte.DisplayLayout.Override.TemplateAddRowAppearance = Appearance4
        Me.gridCtaCte.DisplayLayout.Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.None
        Me.gridCtaCte.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.gridCtaCte.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridCtaCte.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.gridCtaCte.Location = New System.Drawing.Point(7, 33)
        Me.gridCtaCte.Name = "gridCtaCte"
        Me.gridCtaCte.Size = New System.Drawing.Size(205, 130)
        Me.gridCtaCte.TabIndex = 4
        Me.gridCtaCte.Text = "Documentos"
        '
        'TxtCtaCte
        '
        Me.TxtCtaCte.Location = New System.Drawing.Point(7, 13)
        Me.TxtCtaCte.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TxtCtaCte.Name = "TxtCtaCte"
        Me.TxtCtaCte.Size = New System.Drawing.Size(179, 24)
        Me.TxtCtaCte.TabIndex = 2
        '
        'grdFDocto
        '
        Me.grdFDocto.Controls.Add(Me.dtpFDoctoHasta)
        Me.grdFDocto.Controls.Add(Me.dtpFDoctoDesde)
        Me.grdFDocto.Controls.Add(Me.Label3)
        Me.grdFDocto.Controls.Add(Me.Label4)
        Me.grdFDocto.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.grdFDocto.Location = New System.Drawing.Point(429, -2)
        Me.grdFDocto.Name = "grdFDocto"
        Me.grdFDocto.Size = New System.Drawing.Size(230, 53)
        Me.grdFDocto.TabIndex = 3
        Me.grdFDocto.TabStop = False
        Me.grdFDocto.Text = "Fechas Documento"
        '
        'dtpFDoctoHasta
        '
        Me.dtpFDoctoHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFDoctoHasta.Location = New System.Drawing.Point(129, 27)
        Me.dtpFDoctoHasta.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.dtpFDoctoHasta.Name = "dtpFDoctoHasta"
        Me.dtpFDoctoHasta.Size = New System.Drawing.Size(93, 24)
        Me.dtpFDoctoHasta.TabIndex = 6
        '
        'dtpFDoctoDesde
        '
        Me.dtpFDoctoDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFDoctoDesde.Location = New System.Drawing.Point(13, 27)
        Me.dtpFDoctoDesde.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.dtpFDoctoDesde.Name = "dtpFDoctoDesde"
        Me.dtpFDoctoDesde.Size = New System.Drawing.Size(93, 24)
        Me.dtpFDoctoDesde.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(126, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Hasta"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 17)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Desde"
        '
        'grDoctos
        '
        Me.grDoctos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grDoctos.Controls.Add(Me.GrdDoctosWZ)
        Me.grDoctos.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Appearance3.FontData.BoldAsString = "True"
        Appearance3.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grDoctos.HeaderAppearance = Appearance3
        Me.grDoctos.Location = New System.Drawing.Point(4, 217)
        Me.grDoctos.Name = "grDoctos"
        Me.grDoctos.Size = New System.Drawing.Size(915, 307)
        Me.grDoctos.TabIndex = 5
        Me.grDoctos.Text = "Documentos"
        Me.grDoctos.UseAppStyling = False
        Me.grDoctos.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'GrdDoctosWZ
        '
        Me.GrdDoctosWZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.GrdDoctosWZ.DisplayLayout.Appearance = Appearance11
        Me.GrdDoctosWZ.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.GrdDoctosWZ.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance12.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance12.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance12.BorderColor = System.Drawing.SystemColors.Window
        Me.GrdDoctosWZ.DisplayLayout.GroupByBox.Appearance = Appearance12
        Appearance13.ForeColor = System.Drawing.SystemColors.GrayText
        Me.GrdDoctosWZ.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance13
        Me.GrdDoctosWZ.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance14.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance14.BackColor2 = System.Drawing.SystemColors.Control
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance14.ForeColor = System.Drawing.SystemColors.GrayText
        Me.GrdDoctosWZ.DisplayLayout.GroupByBox.PromptAppearance = Appearance14
        Me.GrdDoctosWZ.DisplayLayout.MaxColScrollRegions = 1
        Me.GrdDoctosWZ.DisplayLayout.MaxRowScrollRegions = 1
        Appearance15.BackColor = System.Drawing.SystemColors.Window
        Appearance15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GrdDoctosWZ.DisplayLayout.Override.ActiveCellAppearance = Appearance15
        Appearance17.BackColor = System.Drawing.SystemColors.Highlight
        Appearance17.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GrdDoctosWZ.DisplayLayout.Override.ActiveRowAppearance = Appearance17
        Me.GrdDoctosWZ.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.GrdDoctosWZ.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance18.BackColor = System.Drawing.SystemColors.Window
        Me.GrdDoctosWZ.DisplayLayout.Override.CardAreaAppearance = Appearance18
        Appearance19.BorderColor = System.Drawing.Color.Silver
        Appearance19.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.GrdDoctosWZ.DisplayLayout.Override.CellAppearance = Appearance19
        Me.GrdDoctosWZ.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.GrdDoctosWZ.DisplayLayout.Override.CellPadding = 0
        Appearance20.BackColor = System.Drawing.SystemColors.Control
        Appearance20.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance20.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance20.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance20.BorderColor = System.Drawing.SystemColors.Window
        Me.GrdDoctosWZ.DisplayLayout.Override.GroupByRowAppearance = Appearance20
        Appearance21.TextHAlignAsString = "Left"
        Me.GrdDoctosWZ.DisplayLayout.Override.HeaderAppearance = Appearance21
        Me.GrdDoctosWZ.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.GrdDoctosWZ.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance22.BackColor = System.Drawing.SystemColors.Window
        Appearance22.BorderColor = System.Drawing.Color.Silver
        Me.GrdDoctosWZ.DisplayLayout.Override.RowAppearance = Appearance22
        Me.GrdDoctosWZ.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance23.BackColor = System.Drawing.SystemColors.ControlLight
        Me.GrdDoctosWZ.DisplayLayout.Override.TemplateAddRowAppearance = Appearance23
        Me.GrdDoctosWZ.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.GrdDoctosWZ.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.GrdDoctosWZ.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.GrdDoctosWZ.Location = New System.Drawing.Point(6, 20)
        Me.GrdDoctosWZ.Name = "GrdDoctosWZ"
        Me.GrdDoctosWZ.Size = New System.Drawing.Size(892, 281)
        Me.GrdDoctosWZ.TabIndex = 12
        Me.GrdDoctosWZ.Text = "Documentos"
        '
        'UltraExpandableGroupBox3
        '
        Me.UltraExpandableGroupBox3.Controls.Add(Me.UltraExpandableGroupBoxPanel3)
        Me.UltraExpandableGroupBox3.ExpandedSize = New System.Drawing.Size(780, 191)
        Me.UltraExpandableGroupBox3.ExpansionIndicator = Infragistics.Win.Misc.GroupBoxExpansionIndicator.None
        Me.UltraExpandableGroupBox3.Location = New System.Drawing.Point(7, 21)
        Me.UltraExpandableGroupBox3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.UltraExpandableGroupBox3.Name = "UltraExpandableGroupBox3"
        Me.UltraExpandableGroupBox3.Size = New System.Drawing.Size(780, 191)
        Me.UltraExpandableGroupBox3.TabIndex = 16
        '
        'UltraExpandableGroupBoxPanel3
        '
        Me.UltraExpandableGroupBoxPanel3.Controls.Add(Me.chkProvLP)
        Me.UltraExpandableGroupBoxPanel3.Controls.Add(Me.btnLeer)
        Me.UltraExpandableGroupBoxPanel3.Controls.Add(Me.GrbDoctoActual)
        Me.UltraExpandableGroupBoxPanel3.Controls.Add(Me.grdNumeros)
        Me.UltraExpandableGroupBoxPanel3.Controls.Add(Me.grdCtaCte)
        Me.UltraExpandableGroupBoxPanel3.Controls.Add(Me.grdFDocto)
        Me.UltraExpandableGroupBoxPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraExpandableGroupBoxPanel3.Location = New System.Drawing.Point(3, 17)
        Me.UltraExpandableGroupBoxPanel3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.UltraExpandableGroupBoxPanel3.Name = "UltraExpandableGroupBoxPanel3"
        Me.UltraExpandableGroupBoxPanel3.Size = New System.Drawing.Size(774, 171)
        Me.UltraExpandableGroupBoxPanel3.TabIndex = 0
        '
        'chkProvLP
        '
        Me.chkProvLP.AutoSize = True
        Me.chkProvLP.Enabled = False
        Me.chkProvLP.Location = New System.Drawing.Point(446, 147)
        Me.chkProvLP.Name = "chkProvLP"
        Me.chkProvLP.Size = New System.Drawing.Size(352, 21)
        Me.chkProvLP.TabIndex = 19
        Me.chkProvLP.Text = "Asignar Proveedor con mejor precio (lista de precios)"
        Me.chkProvLP.UseVisualStyleBackColor = True
        '
        'btnLeer
        '
        Appearance30.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance30.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance30.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnLeer.Appearance = Appearance30
        Me.btnLeer.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.btnLeer.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.btnLeer.Location = New System.Drawing.Point(662, 2)
        Me.btnLeer.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnLeer.Name = "btnLeer"
        Me.btnLeer.Size = New System.Drawing.Size(94, 21)
        Me.btnLeer.TabIndex = 18
        Me.btnLeer.Text = "Leer"
        Me.btnLeer.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'BtnCancelar
        '
        Me.BtnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance39.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance39.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance39.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.BtnCancelar.Appearance = Appearance39
        Me.BtnCancelar.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.BtnCancelar.Location = New System.Drawing.Point(827, 540)
        Me.BtnCancelar.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(94, 21)
        Me.BtnCancelar.TabIndex = 14
        Me.BtnCancelar.Text = "Cancelar"
        Me.BtnCancelar.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnGenerar
        '
        Me.btnGenerar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance40.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(241, Byte), Integer))
        Appearance40.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(245, Byte), Integer))
        Appearance40.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.btnGenerar.Appearance = Appearance40
        Me.btnGenerar.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton
        Me.btnGenerar.Location = New System.Drawing.Point(727, 540)
        Me.btnGenerar.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnGenerar.Name = "btnGenerar"
        Me.btnGenerar.Size = New System.Drawing.Size(94, 21)
        Me.btnGenerar.TabIndex = 13
        Me.btnGenerar.Text = "Generar"
        Me.btnGenerar.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'sbBarra
        '
        Me.sbBarra.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance24.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.sbBarra.Appearance = Appearance24
        Me.sbBarra.Dock = System.Windows.Forms.DockStyle.None
        Me.sbBarra.Location = New System.Drawing.Point(0, 566)
        Me.sbBarra.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.sbBarra.Name = "sbBarra"
        UltraStatusPanel1.MinWidth = 200
        UltraStatusPanel1.Text = "Sistema:"
        UltraStatusPanel1.Width = 200
        UltraStatusPanel2.MinWidth = 200
        UltraStatusPanel2.Text = "Usuario: "
        UltraStatusPanel2.Width = 200
        UltraStatusPanel3.MinWidth = 500
        UltraStatusPanel3.Text = "Empresa: "
        UltraStatusPanel3.Width = 500
        Me.sbBarra.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel2, UltraStatusPanel3})
        Me.sbBarra.Size = New System.Drawing.Size(927, 19)
        Me.sbBarra.TabIndex = 21
        Me.sbBarra.Text = "UltraStatusBar1"
        Me.sbBarra.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2003
        '
        'grpFiltrosRec
        '
        Me.grpFiltrosRec.Controls.Add(Me.txtFecDesRec)
        Me.grpFiltrosRec.Controls.Add(Me.txtFecHasRec)
        Me.grpFiltrosRec.Controls.Add(Me.Label12)
        Me.grpFiltrosRec.Controls.Add(Me.Label13)
        Me.grpFiltrosRec.Controls.Add(Me.txtNroDesRec)
        Me.grpFiltrosRec.Controls.Add(Me.txtNroHasRec)
        Me.grpFiltrosRec.Controls.Add(Me.txtCtaCteRec)
        Me.grpFiltrosRec.Controls.Add(Me.TxtDocOrigRec)
        Me.grpFiltrosRec.Controls.Add(Me.txtdocDesRec)
        Me.grpFiltrosRec.Controls.Add(Me.Label11)
        Me.grpFiltrosRec.Controls.Add(Me.Label10)
        Me.grpFiltrosRec.Controls.Add(Me.Label9)
        Me.grpFiltrosRec.Controls.Add(Me.Label8)
        Me.grpFiltrosRec.Controls.Add(Me.Label7)
        Me.grpFiltrosRec.Location = New System.Drawing.Point(11, 37)
        Me.grpFiltrosRec.Name = "grpFiltrosRec"
        Me.grpFiltrosRec.Size = New System.Drawing.Size(775, 53)
        Me.grpFiltrosRec.TabIndex = 22
        Me.grpFiltrosRec.TabStop = False
        '
        'txtFecDesRec
        '
        Me.txtFecDesRec.Location = New System.Drawing.Point(283, 30)
        Me.txtFecDesRec.Name = "txtFecDesRec"
        Me.txtFecDesRec.ReadOnly = True
        Me.txtFecDesRec.Size = New System.Drawing.Size(69, 24)
        Me.txtFecDesRec.TabIndex = 18
        '
        'txtFecHasRec
        '
        Me.txtFecHasRec.Location = New System.Drawing.Point(424, 30)
        Me.txtFecHasRec.Name = "txtFecHasRec"
        Me.txtFecHasRec.ReadOnly = True
        Me.txtFecHasRec.Size = New System.Drawing.Size(69, 24)
        Me.txtFecHasRec.TabIndex = 19
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(356, 34)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 17)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Fecha Hasta:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(213, 34)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(91, 17)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "Fecha Desde:"
        '
        'txtNroDesRec
        '
        Me.txtNroDesRec.Location = New System.Drawing.Point(562, 30)
        Me.txtNroDesRec.Name = "txtNroDesRec"
        Me.txtNroDesRec.ReadOnly = True
        Me.txtNroDesRec.Size = New System.Drawing.Size(75, 24)
        Me.txtNroDesRec.TabIndex = 20
        '
        'txtNroHasRec
        '
        Me.txtNroHasRec.Location = New System.Drawing.Point(692, 30)
        Me.txtNroHasRec.Name = "txtNroHasRec"
        Me.txtNroHasRec.ReadOnly = True
        Me.txtNroHasRec.Size = New System.Drawing.Size(75, 24)
        Me.txtNroHasRec.TabIndex = 21
        '
        'txtCtaCteRec
        '
        Me.txtCtaCteRec.Location = New System.Drawing.Point(283, 10)
        Me.txtCtaCteRec.Name = "txtCtaCteRec"
        Me.txtCtaCteRec.ReadOnly = True
        Me.txtCtaCteRec.Size = New System.Drawing.Size(484, 24)
        Me.txtCtaCteRec.TabIndex = 17
        '
        'TxtDocOrigRec
        '
        Me.TxtDocOrigRec.Location = New System.Drawing.Point(81, 10)
        Me.TxtDocOrigRec.Name = "TxtDocOrigRec"
        Me.TxtDocOrigRec.ReadOnly = True
        Me.TxtDocOrigRec.Size = New System.Drawing.Size(125, 24)
        Me.TxtDocOrigRec.TabIndex = 15
        '
        'txtdocDesRec
        '
        Me.txtdocDesRec.Location = New System.Drawing.Point(81, 30)
        Me.txtdocDesRec.Name = "txtdocDesRec"
        Me.txtdocDesRec.ReadOnly = True
        Me.txtdocDesRec.Size = New System.Drawing.Size(125, 24)
        Me.txtdocDesRec.TabIndex = 16
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(636, 34)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(73, 17)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Nro Hasta:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(505, 34)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 17)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Nro Desde:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(213, 14)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(67, 17)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "IdCtaCte:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 34)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(101, 17)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Docto Destino:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 14)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(95, 17)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Docto Origen:"
        '
        'frmWIntegracion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(927, 585)
        Me.Controls.Add(Me.sbBarra)
        Me.Controls.Add(Me.btnGenerar)
        Me.Controls.Add(Me.BtnCancelar)
        Me.Controls.Add(Me.UltraExpandableGroupBox3)
        Me.Controls.Add(Me.grDoctos)
        Me.Controls.Add(Me.MenuStrip2)
        Me.Controls.Add(Me.grpFiltrosRec)
        Me.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip2
        Me.MinimumSize = New System.Drawing.Size(808, 542)
        Me.Name = "frmWIntegracion"
        Me.Text = "Generador de Documentos Siguientes"
        Me.GrbDoctoActual.ResumeLayout(False)
        Me.GrbDoctoActual.PerformLayout()
        Me.GrFecha.ResumeLayout(False)
        Me.GrFecha.PerformLayout()
        Me.MenuStrip2.ResumeLayout(False)
        Me.MenuStrip2.PerformLayout()
        Me.grdNumeros.ResumeLayout(False)
        Me.grdNumeros.PerformLayout()
        Me.grdCtaCte.ResumeLayout(False)
        Me.grdCtaCte.PerformLayout()
        CType(Me.gridCtaCte, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grdFDocto.ResumeLayout(False)
        Me.grdFDocto.PerformLayout()
        CType(Me.grDoctos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grDoctos.ResumeLayout(False)
        CType(Me.GrdDoctosWZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraExpandableGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExpandableGroupBox3.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel3.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel3.PerformLayout()
        Me.grpFiltrosRec.ResumeLayout(False)
        Me.grpFiltrosRec.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
