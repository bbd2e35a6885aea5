Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.F8ProdFin = New System.Windows.Forms.Button
        Me.txtProdFin = New System.Windows.Forms.TextBox
        Me.lblProdFin = New System.Windows.Forms.Label
        Me.F8ProdIni = New System.Windows.Forms.Button
        Me.txtProdIni = New System.Windows.Forms.TextBox
        Me.F8TipoProd = New System.Windows.Forms.Button
        Me.TxtTipoProd = New System.Windows.Forms.TextBox
        Me.lblProdIni = New System.Windows.Forms.Label
        Me.lblTipoProd = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TxtFechaFin = New System.Windows.Forms.DateTimePicker
        Me.TxtFechaIni = New System.Windows.Forms.DateTimePicker
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.ChkAgrCliente = New System.Windows.Forms.CheckBox
        Me.ChkTipoDocto = New System.Windows.Forms.CheckBox
        Me.CboClasiaux = New System.Windows.Forms.ComboBox
        Me.CboClasi = New System.Windows.Forms.ComboBox
        Me.LblClasi = New System.Windows.Forms.Label
        Me.F8NroDoctoFin = New System.Windows.Forms.Button
        Me.TxtNroDoctoFin = New System.Windows.Forms.TextBox
        Me.LblDoctoFin = New System.Windows.Forms.Label
        Me.F8NroDoctoIni = New System.Windows.Forms.Button
        Me.TxtNroDoctoIni = New System.Windows.Forms.TextBox
        Me.LblDoctoIni = New System.Windows.Forms.Label
        Me.F8Cliprov = New System.Windows.Forms.Button
        Me.txtCliProv = New System.Windows.Forms.TextBox
        Me.F8ClaseFol = New System.Windows.Forms.Button
        Me.TxtClaseFol = New System.Windows.Forms.TextBox
        Me.F8TipoDocto = New System.Windows.Forms.Button
        Me.TxtTipoDocto = New System.Windows.Forms.TextBox
        Me.F8ClaseDocto = New System.Windows.Forms.Button
        Me.TxtClaseDocto = New System.Windows.Forms.TextBox
        Me.LblCliProv = New System.Windows.Forms.Label
        Me.LblClaseFol = New System.Windows.Forms.Label
        Me.lblTipoDocto = New System.Windows.Forms.Label
        Me.lblClaseDocto = New System.Windows.Forms.Label
        Me.ChkUbicacion = New System.Windows.Forms.CheckBox
        Me.PnlPendientes = New System.Windows.Forms.Panel
        Me.RdCerrado = New System.Windows.Forms.RadioButton
        Me.RdAbierto = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.CboEstado = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.F8PeriodoF = New System.Windows.Forms.Button
        Me.TxtPeriodoF = New System.Windows.Forms.TextBox
        Me.F8Periodo = New System.Windows.Forms.Button
        Me.TxtPeriodo = New System.Windows.Forms.TextBox
        Me.lblPeriodoF = New System.Windows.Forms.Label
        Me.lblPeriodo = New System.Windows.Forms.Label
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.TxtFechaEntregaFin = New System.Windows.Forms.DateTimePicker
        Me.TxtFechaEntregaIni = New System.Windows.Forms.DateTimePicker
        Me.LblFechaEntregaIni = New System.Windows.Forms.Label
        Me.LblFechaEntregaFin = New System.Windows.Forms.Label
        Me.F8VendIni = New System.Windows.Forms.Button
        Me.F8CentroCini = New System.Windows.Forms.Button
        Me.TxtVendIni = New System.Windows.Forms.TextBox
        Me.LblVendedorini = New System.Windows.Forms.Label
        Me.LblCentroCini = New System.Windows.Forms.Label
        Me.TxtCentroCini = New System.Windows.Forms.TextBox
        Me.F8CompraIni = New System.Windows.Forms.Button
        Me.F8LocalIni = New System.Windows.Forms.Button
        Me.TxtCompraIni = New System.Windows.Forms.TextBox
        Me.LblCompraIni = New System.Windows.Forms.Label
        Me.LblLocalini = New System.Windows.Forms.Label
        Me.TxtLocalIni = New System.Windows.Forms.TextBox
        Me.TxtZonaIni = New System.Windows.Forms.TextBox
        Me.LblZonaini = New System.Windows.Forms.Label
        Me.F8ZonaIni = New System.Windows.Forms.Button
        Me.LblLocalFin = New System.Windows.Forms.Label
        Me.LblCompraFin = New System.Windows.Forms.Label
        Me.TxtCompraFin = New System.Windows.Forms.TextBox
        Me.F8LocalFin = New System.Windows.Forms.Button
        Me.F8CompraFin = New System.Windows.Forms.Button
        Me.LblZonaFin = New System.Windows.Forms.Label
        Me.TxtZonaFin = New System.Windows.Forms.TextBox
        Me.F8ZonaFin = New System.Windows.Forms.Button
        Me.F8CentroCFin = New System.Windows.Forms.Button
        Me.TxtCentroCFin = New System.Windows.Forms.TextBox
        Me.LblCentroCFin = New System.Windows.Forms.Label
        Me.LblVendedorFin = New System.Windows.Forms.Label
        Me.TxtVendFin = New System.Windows.Forms.TextBox
        Me.F8VendFin = New System.Windows.Forms.Button
        Me.TxtLocalFin = New System.Windows.Forms.TextBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.F8ProvIni = New System.Windows.Forms.Button
        Me.TxtProvIni = New System.Windows.Forms.TextBox
        Me.LblProvFin = New System.Windows.Forms.Label
        Me.F8CtacteIni = New System.Windows.Forms.Button
        Me.LblCtacteini = New System.Windows.Forms.Label
        Me.TxtCtacteIni = New System.Windows.Forms.TextBox
        Me.F8ProvFin = New System.Windows.Forms.Button
        Me.F8CtacteFin = New System.Windows.Forms.Button
        Me.TxtProvFin = New System.Windows.Forms.TextBox
        Me.LblProvIni = New System.Windows.Forms.Label
        Me.LblCtacteFin = New System.Windows.Forms.Label
        Me.TxtCtacteFin = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CmdComentario = New System.Windows.Forms.Button
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.DD_Format = New System.Windows.Forms.ComboBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.CmdPreView = New System.Windows.Forms.Button
        Me.CmdImprimir = New System.Windows.Forms.Button
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.SqlCommand1 = New System.Data.SqlClient.SqlCommand
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.PnlPendientes.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox5)
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox2)
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox4)
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox3)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(1, 20)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(477, 302)
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.F8ProdFin)
        Me.GroupBox5.Controls.Add(Me.txtProdFin)
        Me.GroupBox5.Controls.Add(Me.lblProdFin)
        Me.GroupBox5.Controls.Add(Me.F8ProdIni)
        Me.GroupBox5.Controls.Add(Me.txtProdIni)
        Me.GroupBox5.Controls.Add(Me.F8TipoProd)
        Me.GroupBox5.Controls.Add(Me.TxtTipoProd)
        Me.GroupBox5.Controls.Add(Me.lblProdIni)
        Me.GroupBox5.Controls.Add(Me.lblTipoProd)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 226)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(459, 62)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Productos"
        '
        'F8ProdFin
        '
        Me.F8ProdFin.Location = New System.Drawing.Point(432, 35)
        Me.F8ProdFin.Name = "F8ProdFin"
        Me.F8ProdFin.Size = New System.Drawing.Size(20, 20)
        Me.F8ProdFin.TabIndex = 17
        Me.F8ProdFin.Text = "?"
        '
        'txtProdFin
        '
        Me.txtProdFin.Location = New System.Drawing.Point(325, 35)
        Me.txtProdFin.Name = "txtProdFin"
        Me.txtProdFin.Size = New System.Drawing.Size(106, 20)
        Me.txtProdFin.TabIndex = 16
        '
        'lblProdFin
        '
        Me.lblProdFin.Location = New System.Drawing.Point(236, 39)
        Me.lblProdFin.Name = "lblProdFin"
        Me.lblProdFin.Size = New System.Drawing.Size(88, 17)
        Me.lblProdFin.TabIndex = 15
        Me.lblProdFin.Text = "Producto Final"
        '
        'F8ProdIni
        '
        Me.F8ProdIni.Location = New System.Drawing.Point(211, 35)
        Me.F8ProdIni.Name = "F8ProdIni"
        Me.F8ProdIni.Size = New System.Drawing.Size(20, 20)
        Me.F8ProdIni.TabIndex = 14
        Me.F8ProdIni.Text = "?"
        '
        'txtProdIni
        '
        Me.txtProdIni.Location = New System.Drawing.Point(104, 35)
        Me.txtProdIni.Name = "txtProdIni"
        Me.txtProdIni.Size = New System.Drawing.Size(106, 20)
        Me.txtProdIni.TabIndex = 13
        '
        'F8TipoProd
        '
        Me.F8TipoProd.Location = New System.Drawing.Point(272, 13)
        Me.F8TipoProd.Name = "F8TipoProd"
        Me.F8TipoProd.Size = New System.Drawing.Size(20, 20)
        Me.F8TipoProd.TabIndex = 12
        Me.F8TipoProd.Text = "?"
        '
        'TxtTipoProd
        '
        Me.TxtTipoProd.Location = New System.Drawing.Point(104, 13)
        Me.TxtTipoProd.Name = "TxtTipoProd"
        Me.TxtTipoProd.Size = New System.Drawing.Size(168, 20)
        Me.TxtTipoProd.TabIndex = 11
        '
        'lblProdIni
        '
        Me.lblProdIni.Location = New System.Drawing.Point(8, 39)
        Me.lblProdIni.Name = "lblProdIni"
        Me.lblProdIni.Size = New System.Drawing.Size(88, 16)
        Me.lblProdIni.TabIndex = 10
        Me.lblProdIni.Text = "Producto Inicial"
        '
        'lblTipoProd
        '
        Me.lblTipoProd.Location = New System.Drawing.Point(8, 18)
        Me.lblTipoProd.Name = "lblTipoProd"
        Me.lblTipoProd.Size = New System.Drawing.Size(96, 16)
        Me.lblTipoProd.TabIndex = 9
        Me.lblTipoProd.Text = "Tipo de Producto"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TxtFechaFin)
        Me.GroupBox2.Controls.Add(Me.TxtFechaIni)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(227, 60)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Fechas"
        '
        'TxtFechaFin
        '
        Me.TxtFechaFin.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.TxtFechaFin.Location = New System.Drawing.Point(106, 37)
        Me.TxtFechaFin.Name = "TxtFechaFin"
        Me.TxtFechaFin.Size = New System.Drawing.Size(96, 20)
        Me.TxtFechaFin.TabIndex = 3
        '
        'TxtFechaIni
        '
        Me.TxtFechaIni.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.TxtFechaIni.Location = New System.Drawing.Point(106, 15)
        Me.TxtFechaIni.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.TxtFechaIni.Name = "TxtFechaIni"
        Me.TxtFechaIni.Size = New System.Drawing.Size(96, 20)
        Me.TxtFechaIni.TabIndex = 2
        Me.TxtFechaIni.Value = New Date(2006, 9, 22, 0, 0, 0, 0)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(14, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Final"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(14, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Inicial"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ChkAgrCliente)
        Me.GroupBox4.Controls.Add(Me.ChkTipoDocto)
        Me.GroupBox4.Controls.Add(Me.CboClasiaux)
        Me.GroupBox4.Controls.Add(Me.CboClasi)
        Me.GroupBox4.Controls.Add(Me.LblClasi)
        Me.GroupBox4.Controls.Add(Me.F8NroDoctoFin)
        Me.GroupBox4.Controls.Add(Me.TxtNroDoctoFin)
        Me.GroupBox4.Controls.Add(Me.LblDoctoFin)
        Me.GroupBox4.Controls.Add(Me.F8NroDoctoIni)
        Me.GroupBox4.Controls.Add(Me.TxtNroDoctoIni)
        Me.GroupBox4.Controls.Add(Me.LblDoctoIni)
        Me.GroupBox4.Controls.Add(Me.F8Cliprov)
        Me.GroupBox4.Controls.Add(Me.txtCliProv)
        Me.GroupBox4.Controls.Add(Me.F8ClaseFol)
        Me.GroupBox4.Controls.Add(Me.TxtClaseFol)
        Me.GroupBox4.Controls.Add(Me.F8TipoDocto)
        Me.GroupBox4.Controls.Add(Me.TxtTipoDocto)
        Me.GroupBox4.Controls.Add(Me.F8ClaseDocto)
        Me.GroupBox4.Controls.Add(Me.TxtClaseDocto)
        Me.GroupBox4.Controls.Add(Me.LblCliProv)
        Me.GroupBox4.Controls.Add(Me.LblClaseFol)
        Me.GroupBox4.Controls.Add(Me.lblTipoDocto)
        Me.GroupBox4.Controls.Add(Me.lblClaseDocto)
        Me.GroupBox4.Controls.Add(Me.ChkUbicacion)
        Me.GroupBox4.Controls.Add(Me.PnlPendientes)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.CboEstado)
        Me.GroupBox4.Location = New System.Drawing.Point(7, 72)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(460, 155)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Documentos"
        '
        'ChkAgrCliente
        '
        Me.ChkAgrCliente.AutoSize = True
        Me.ChkAgrCliente.Enabled = False
        Me.ChkAgrCliente.Location = New System.Drawing.Point(12, 122)
        Me.ChkAgrCliente.Name = "ChkAgrCliente"
        Me.ChkAgrCliente.Size = New System.Drawing.Size(125, 20)
        Me.ChkAgrCliente.TabIndex = 27
        Me.ChkAgrCliente.Text = "Agrupar por Cliente"
        Me.ChkAgrCliente.UseVisualStyleBackColor = True
        Me.ChkAgrCliente.Visible = False
        '
        'ChkTipoDocto
        '
        Me.ChkTipoDocto.Location = New System.Drawing.Point(272, 122)
        Me.ChkTipoDocto.Name = "ChkTipoDocto"
        Me.ChkTipoDocto.Size = New System.Drawing.Size(176, 16)
        Me.ChkTipoDocto.TabIndex = 22
        Me.ChkTipoDocto.Text = "Colocar Tipo Documento"
        '
        'CboClasiaux
        '
        Me.CboClasiaux.Location = New System.Drawing.Point(336, 122)
        Me.CboClasiaux.Name = "CboClasiaux"
        Me.CboClasiaux.Size = New System.Drawing.Size(115, 24)
        Me.CboClasiaux.TabIndex = 21
        Me.CboClasiaux.Visible = False
        '
        'CboClasi
        '
        Me.CboClasi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboClasi.Location = New System.Drawing.Point(334, 86)
        Me.CboClasi.Name = "CboClasi"
        Me.CboClasi.Size = New System.Drawing.Size(116, 24)
        Me.CboClasi.TabIndex = 21
        '
        'LblClasi
        '
        Me.LblClasi.Location = New System.Drawing.Point(270, 92)
        Me.LblClasi.Name = "LblClasi"
        Me.LblClasi.Size = New System.Drawing.Size(64, 16)
        Me.LblClasi.TabIndex = 19
        Me.LblClasi.Text = "Agrupar por"
        '
        'F8NroDoctoFin
        '
        Me.F8NroDoctoFin.Location = New System.Drawing.Point(210, 92)
        Me.F8NroDoctoFin.Name = "F8NroDoctoFin"
        Me.F8NroDoctoFin.Size = New System.Drawing.Size(20, 20)
        Me.F8NroDoctoFin.TabIndex = 18
        Me.F8NroDoctoFin.Text = "?"
        '
        'TxtNroDoctoFin
        '
        Me.TxtNroDoctoFin.Location = New System.Drawing.Point(104, 92)
        Me.TxtNroDoctoFin.Name = "TxtNroDoctoFin"
        Me.TxtNroDoctoFin.Size = New System.Drawing.Size(106, 20)
        Me.TxtNroDoctoFin.TabIndex = 17
        '
        'LblDoctoFin
        '
        Me.LblDoctoFin.Location = New System.Drawing.Point(9, 94)
        Me.LblDoctoFin.Name = "LblDoctoFin"
        Me.LblDoctoFin.Size = New System.Drawing.Size(93, 16)
        Me.LblDoctoFin.TabIndex = 16
        Me.LblDoctoFin.Text = "Nro. Docto. Final"
        '
        'F8NroDoctoIni
        '
        Me.F8NroDoctoIni.Location = New System.Drawing.Point(210, 70)
        Me.F8NroDoctoIni.Name = "F8NroDoctoIni"
        Me.F8NroDoctoIni.Size = New System.Drawing.Size(20, 20)
        Me.F8NroDoctoIni.TabIndex = 15
        Me.F8NroDoctoIni.Text = "?"
        '
        'TxtNroDoctoIni
        '
        Me.TxtNroDoctoIni.Location = New System.Drawing.Point(104, 70)
        Me.TxtNroDoctoIni.Name = "TxtNroDoctoIni"
        Me.TxtNroDoctoIni.Size = New System.Drawing.Size(106, 20)
        Me.TxtNroDoctoIni.TabIndex = 14
        '
        'LblDoctoIni
        '
        Me.LblDoctoIni.Location = New System.Drawing.Point(9, 72)
        Me.LblDoctoIni.Name = "LblDoctoIni"
        Me.LblDoctoIni.Size = New System.Drawing.Size(103, 16)
        Me.LblDoctoIni.TabIndex = 13
        Me.LblDoctoIni.Text = "Nro. Docto. Inicial"
        '
        'F8Cliprov
        '
        Me.F8Cliprov.Location = New System.Drawing.Point(432, 38)
        Me.F8Cliprov.Name = "F8Cliprov"
        Me.F8Cliprov.Size = New System.Drawing.Size(20, 20)
        Me.F8Cliprov.TabIndex = 12
        Me.F8Cliprov.Text = "?"
        '
        'txtCliProv
        '
        Me.txtCliProv.Location = New System.Drawing.Point(334, 38)
        Me.txtCliProv.Name = "txtCliProv"
        Me.txtCliProv.Size = New System.Drawing.Size(96, 20)
        Me.txtCliProv.TabIndex = 11
        '
        'F8ClaseFol
        '
        Me.F8ClaseFol.Location = New System.Drawing.Point(432, 16)
        Me.F8ClaseFol.Name = "F8ClaseFol"
        Me.F8ClaseFol.Size = New System.Drawing.Size(20, 20)
        Me.F8ClaseFol.TabIndex = 10
        Me.F8ClaseFol.Text = "?"
        '
        'TxtClaseFol
        '
        Me.TxtClaseFol.Location = New System.Drawing.Point(334, 16)
        Me.TxtClaseFol.Name = "TxtClaseFol"
        Me.TxtClaseFol.Size = New System.Drawing.Size(96, 20)
        Me.TxtClaseFol.TabIndex = 9
        '
        'F8TipoDocto
        '
        Me.F8TipoDocto.Location = New System.Drawing.Point(243, 38)
        Me.F8TipoDocto.Name = "F8TipoDocto"
        Me.F8TipoDocto.Size = New System.Drawing.Size(20, 20)
        Me.F8TipoDocto.TabIndex = 8
        Me.F8TipoDocto.Text = "?"
        '
        'TxtTipoDocto
        '
        Me.TxtTipoDocto.Location = New System.Drawing.Point(104, 38)
        Me.TxtTipoDocto.Name = "TxtTipoDocto"
        Me.TxtTipoDocto.Size = New System.Drawing.Size(138, 20)
        Me.TxtTipoDocto.TabIndex = 7
        '
        'F8ClaseDocto
        '
        Me.F8ClaseDocto.Location = New System.Drawing.Point(243, 16)
        Me.F8ClaseDocto.Name = "F8ClaseDocto"
        Me.F8ClaseDocto.Size = New System.Drawing.Size(20, 20)
        Me.F8ClaseDocto.TabIndex = 6
        Me.F8ClaseDocto.Text = "?"
        '
        'TxtClaseDocto
        '
        Me.TxtClaseDocto.Location = New System.Drawing.Point(104, 16)
        Me.TxtClaseDocto.Name = "TxtClaseDocto"
        Me.TxtClaseDocto.Size = New System.Drawing.Size(138, 20)
        Me.TxtClaseDocto.TabIndex = 5
        '
        'LblCliProv
        '
        Me.LblCliProv.Location = New System.Drawing.Point(272, 40)
        Me.LblCliProv.Name = "LblCliProv"
        Me.LblCliProv.Size = New System.Drawing.Size(40, 16)
        Me.LblCliProv.TabIndex = 4
        Me.LblCliProv.Text = "Ctacte"
        '
        'LblClaseFol
        '
        Me.LblClaseFol.Location = New System.Drawing.Point(272, 18)
        Me.LblClaseFol.Name = "LblClaseFol"
        Me.LblClaseFol.Size = New System.Drawing.Size(57, 16)
        Me.LblClaseFol.TabIndex = 3
        Me.LblClaseFol.Text = "Clase Fol."
        '
        'lblTipoDocto
        '
        Me.lblTipoDocto.Location = New System.Drawing.Point(9, 42)
        Me.lblTipoDocto.Name = "lblTipoDocto"
        Me.lblTipoDocto.Size = New System.Drawing.Size(88, 16)
        Me.lblTipoDocto.TabIndex = 2
        Me.lblTipoDocto.Text = "Tipo Documento"
        '
        'lblClaseDocto
        '
        Me.lblClaseDocto.Location = New System.Drawing.Point(9, 21)
        Me.lblClaseDocto.Name = "lblClaseDocto"
        Me.lblClaseDocto.Size = New System.Drawing.Size(72, 16)
        Me.lblClaseDocto.TabIndex = 1
        Me.lblClaseDocto.Text = "Clase Docto"
        '
        'ChkUbicacion
        '
        Me.ChkUbicacion.Location = New System.Drawing.Point(272, 123)
        Me.ChkUbicacion.Name = "ChkUbicacion"
        Me.ChkUbicacion.Size = New System.Drawing.Size(144, 16)
        Me.ChkUbicacion.TabIndex = 26
        Me.ChkUbicacion.Text = "Con Ubicación Física"
        Me.ChkUbicacion.Visible = False
        '
        'PnlPendientes
        '
        Me.PnlPendientes.Controls.Add(Me.RdCerrado)
        Me.PnlPendientes.Controls.Add(Me.RdAbierto)
        Me.PnlPendientes.Location = New System.Drawing.Point(264, 119)
        Me.PnlPendientes.Name = "PnlPendientes"
        Me.PnlPendientes.Size = New System.Drawing.Size(160, 24)
        Me.PnlPendientes.TabIndex = 25
        Me.PnlPendientes.Visible = False
        '
        'RdCerrado
        '
        Me.RdCerrado.Checked = True
        Me.RdCerrado.Location = New System.Drawing.Point(8, 4)
        Me.RdCerrado.Name = "RdCerrado"
        Me.RdCerrado.Size = New System.Drawing.Size(64, 16)
        Me.RdCerrado.TabIndex = 26
        Me.RdCerrado.TabStop = True
        Me.RdCerrado.Text = "Cerrado"
        '
        'RdAbierto
        '
        Me.RdAbierto.Location = New System.Drawing.Point(80, 4)
        Me.RdAbierto.Name = "RdAbierto"
        Me.RdAbierto.Size = New System.Drawing.Size(64, 16)
        Me.RdAbierto.TabIndex = 25
        Me.RdAbierto.Text = "Abierto"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(272, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Estado"
        '
        'CboEstado
        '
        Me.CboEstado.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboEstado.Location = New System.Drawing.Point(334, 59)
        Me.CboEstado.Name = "CboEstado"
        Me.CboEstado.Size = New System.Drawing.Size(116, 24)
        Me.CboEstado.TabIndex = 20
        Me.CboEstado.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GroupBox3.Controls.Add(Me.F8PeriodoF)
        Me.GroupBox3.Controls.Add(Me.TxtPeriodoF)
        Me.GroupBox3.Controls.Add(Me.F8Periodo)
        Me.GroupBox3.Controls.Add(Me.TxtPeriodo)
        Me.GroupBox3.Controls.Add(Me.lblPeriodoF)
        Me.GroupBox3.Controls.Add(Me.lblPeriodo)
        Me.GroupBox3.Location = New System.Drawing.Point(239, 7)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(227, 60)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Períodos"
        '
        'F8PeriodoF
        '
        Me.F8PeriodoF.Location = New System.Drawing.Point(198, 34)
        Me.F8PeriodoF.Name = "F8PeriodoF"
        Me.F8PeriodoF.Size = New System.Drawing.Size(20, 20)
        Me.F8PeriodoF.TabIndex = 16
        Me.F8PeriodoF.Text = "?"
        '
        'TxtPeriodoF
        '
        Me.TxtPeriodoF.Location = New System.Drawing.Point(100, 34)
        Me.TxtPeriodoF.Name = "TxtPeriodoF"
        Me.TxtPeriodoF.Size = New System.Drawing.Size(96, 20)
        Me.TxtPeriodoF.TabIndex = 15
        '
        'F8Periodo
        '
        Me.F8Periodo.Location = New System.Drawing.Point(198, 12)
        Me.F8Periodo.Name = "F8Periodo"
        Me.F8Periodo.Size = New System.Drawing.Size(20, 20)
        Me.F8Periodo.TabIndex = 14
        Me.F8Periodo.Text = "?"
        '
        'TxtPeriodo
        '
        Me.TxtPeriodo.Location = New System.Drawing.Point(100, 12)
        Me.TxtPeriodo.Name = "TxtPeriodo"
        Me.TxtPeriodo.Size = New System.Drawing.Size(96, 20)
        Me.TxtPeriodo.TabIndex = 13
        '
        'lblPeriodoF
        '
        Me.lblPeriodoF.Location = New System.Drawing.Point(14, 37)
        Me.lblPeriodoF.Name = "lblPeriodoF"
        Me.lblPeriodoF.Size = New System.Drawing.Size(64, 16)
        Me.lblPeriodoF.TabIndex = 7
        Me.lblPeriodoF.Text = "Final"
        '
        'lblPeriodo
        '
        Me.lblPeriodo.Location = New System.Drawing.Point(14, 18)
        Me.lblPeriodo.Name = "lblPeriodo"
        Me.lblPeriodo.Size = New System.Drawing.Size(64, 16)
        Me.lblPeriodo.TabIndex = 6
        Me.lblPeriodo.Text = "Inicial"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox7)
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox6)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(477, 302)
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.TxtFechaEntregaFin)
        Me.GroupBox7.Controls.Add(Me.TxtFechaEntregaIni)
        Me.GroupBox7.Controls.Add(Me.LblFechaEntregaIni)
        Me.GroupBox7.Controls.Add(Me.LblFechaEntregaFin)
        Me.GroupBox7.Controls.Add(Me.F8VendIni)
        Me.GroupBox7.Controls.Add(Me.F8CentroCini)
        Me.GroupBox7.Controls.Add(Me.TxtVendIni)
        Me.GroupBox7.Controls.Add(Me.LblVendedorini)
        Me.GroupBox7.Controls.Add(Me.LblCentroCini)
        Me.GroupBox7.Controls.Add(Me.TxtCentroCini)
        Me.GroupBox7.Controls.Add(Me.F8CompraIni)
        Me.GroupBox7.Controls.Add(Me.F8LocalIni)
        Me.GroupBox7.Controls.Add(Me.TxtCompraIni)
        Me.GroupBox7.Controls.Add(Me.LblCompraIni)
        Me.GroupBox7.Controls.Add(Me.LblLocalini)
        Me.GroupBox7.Controls.Add(Me.TxtLocalIni)
        Me.GroupBox7.Controls.Add(Me.TxtZonaIni)
        Me.GroupBox7.Controls.Add(Me.LblZonaini)
        Me.GroupBox7.Controls.Add(Me.F8ZonaIni)
        Me.GroupBox7.Controls.Add(Me.LblLocalFin)
        Me.GroupBox7.Controls.Add(Me.LblCompraFin)
        Me.GroupBox7.Controls.Add(Me.TxtCompraFin)
        Me.GroupBox7.Controls.Add(Me.F8LocalFin)
        Me.GroupBox7.Controls.Add(Me.F8CompraFin)
        Me.GroupBox7.Controls.Add(Me.LblZonaFin)
        Me.GroupBox7.Controls.Add(Me.TxtZonaFin)
        Me.GroupBox7.Controls.Add(Me.F8ZonaFin)
        Me.GroupBox7.Controls.Add(Me.F8CentroCFin)
        Me.GroupBox7.Controls.Add(Me.TxtCentroCFin)
        Me.GroupBox7.Controls.Add(Me.LblCentroCFin)
        Me.GroupBox7.Controls.Add(Me.LblVendedorFin)
        Me.GroupBox7.Controls.Add(Me.TxtVendFin)
        Me.GroupBox7.Controls.Add(Me.F8VendFin)
        Me.GroupBox7.Controls.Add(Me.TxtLocalFin)
        Me.GroupBox7.Location = New System.Drawing.Point(7, 77)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(460, 168)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Configuración Avanzada"
        '
        'TxtFechaEntregaFin
        '
        Me.TxtFechaEntregaFin.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.TxtFechaEntregaFin.Location = New System.Drawing.Point(322, 136)
        Me.TxtFechaEntregaFin.Name = "TxtFechaEntregaFin"
        Me.TxtFechaEntregaFin.Size = New System.Drawing.Size(128, 20)
        Me.TxtFechaEntregaFin.TabIndex = 35
        '
        'TxtFechaEntregaIni
        '
        Me.TxtFechaEntregaIni.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.TxtFechaEntregaIni.Location = New System.Drawing.Point(99, 136)
        Me.TxtFechaEntregaIni.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.TxtFechaEntregaIni.Name = "TxtFechaEntregaIni"
        Me.TxtFechaEntregaIni.Size = New System.Drawing.Size(128, 20)
        Me.TxtFechaEntregaIni.TabIndex = 34
        Me.TxtFechaEntregaIni.Value = New Date(2006, 9, 22, 0, 0, 0, 0)
        '
        'LblFechaEntregaIni
        '
        Me.LblFechaEntregaIni.Location = New System.Drawing.Point(6, 140)
        Me.LblFechaEntregaIni.Name = "LblFechaEntregaIni"
        Me.LblFechaEntregaIni.Size = New System.Drawing.Size(112, 16)
        Me.LblFechaEntregaIni.TabIndex = 33
        Me.LblFechaEntregaIni.Text = "Fec.Entrega Ini."
        '
        'LblFechaEntregaFin
        '
        Me.LblFechaEntregaFin.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFechaEntregaFin.Location = New System.Drawing.Point(234, 140)
        Me.LblFechaEntregaFin.Name = "LblFechaEntregaFin"
        Me.LblFechaEntregaFin.Size = New System.Drawing.Size(112, 16)
        Me.LblFechaEntregaFin.TabIndex = 32
        Me.LblFechaEntregaFin.Text = "Fec.Entrega Fin."
        '
        'F8VendIni
        '
        Me.F8VendIni.Location = New System.Drawing.Point(211, 40)
        Me.F8VendIni.Name = "F8VendIni"
        Me.F8VendIni.Size = New System.Drawing.Size(20, 20)
        Me.F8VendIni.TabIndex = 13
        Me.F8VendIni.Text = "?"
        '
        'F8CentroCini
        '
        Me.F8CentroCini.Location = New System.Drawing.Point(211, 16)
        Me.F8CentroCini.Name = "F8CentroCini"
        Me.F8CentroCini.Size = New System.Drawing.Size(20, 20)
        Me.F8CentroCini.TabIndex = 9
        Me.F8CentroCini.Text = "?"
        '
        'TxtVendIni
        '
        Me.TxtVendIni.Location = New System.Drawing.Point(99, 40)
        Me.TxtVendIni.Name = "TxtVendIni"
        Me.TxtVendIni.Size = New System.Drawing.Size(112, 20)
        Me.TxtVendIni.TabIndex = 12
        '
        'LblVendedorini
        '
        Me.LblVendedorini.Location = New System.Drawing.Point(6, 44)
        Me.LblVendedorini.Name = "LblVendedorini"
        Me.LblVendedorini.Size = New System.Drawing.Size(96, 16)
        Me.LblVendedorini.TabIndex = 3
        Me.LblVendedorini.Text = "Vendedor Inicial"
        '
        'LblCentroCini
        '
        Me.LblCentroCini.Location = New System.Drawing.Point(6, 20)
        Me.LblCentroCini.Name = "LblCentroCini"
        Me.LblCentroCini.Size = New System.Drawing.Size(80, 16)
        Me.LblCentroCini.TabIndex = 1
        Me.LblCentroCini.Text = "C/Costo Inicial"
        '
        'TxtCentroCini
        '
        Me.TxtCentroCini.Location = New System.Drawing.Point(99, 16)
        Me.TxtCentroCini.Name = "TxtCentroCini"
        Me.TxtCentroCini.Size = New System.Drawing.Size(112, 20)
        Me.TxtCentroCini.TabIndex = 8
        '
        'F8CompraIni
        '
        Me.F8CompraIni.Location = New System.Drawing.Point(211, 64)
        Me.F8CompraIni.Name = "F8CompraIni"
        Me.F8CompraIni.Size = New System.Drawing.Size(20, 20)
        Me.F8CompraIni.TabIndex = 17
        Me.F8CompraIni.Text = "?"
        '
        'F8LocalIni
        '
        Me.F8LocalIni.Location = New System.Drawing.Point(211, 88)
        Me.F8LocalIni.Name = "F8LocalIni"
        Me.F8LocalIni.Size = New System.Drawing.Size(20, 20)
        Me.F8LocalIni.TabIndex = 25
        Me.F8LocalIni.Text = "?"
        '
        'TxtCompraIni
        '
        Me.TxtCompraIni.Location = New System.Drawing.Point(99, 64)
        Me.TxtCompraIni.Name = "TxtCompraIni"
        Me.TxtCompraIni.Size = New System.Drawing.Size(112, 20)
        Me.TxtCompraIni.TabIndex = 16
        '
        'LblCompraIni
        '
        Me.LblCompraIni.Location = New System.Drawing.Point(6, 68)
        Me.LblCompraIni.Name = "LblCompraIni"
        Me.LblCompraIni.Size = New System.Drawing.Size(96, 16)
        Me.LblCompraIni.TabIndex = 1
        Me.LblCompraIni.Text = "Comprador Inicial"
        '
        'LblLocalini
        '
        Me.LblLocalini.Location = New System.Drawing.Point(6, 92)
        Me.LblLocalini.Name = "LblLocalini"
        Me.LblLocalini.Size = New System.Drawing.Size(88, 16)
        Me.LblLocalini.TabIndex = 3
        Me.LblLocalini.Text = "Local Inicial"
        '
        'TxtLocalIni
        '
        Me.TxtLocalIni.Location = New System.Drawing.Point(99, 88)
        Me.TxtLocalIni.Name = "TxtLocalIni"
        Me.TxtLocalIni.Size = New System.Drawing.Size(112, 20)
        Me.TxtLocalIni.TabIndex = 24
        '
        'TxtZonaIni
        '
        Me.TxtZonaIni.Location = New System.Drawing.Point(99, 112)
        Me.TxtZonaIni.Name = "TxtZonaIni"
        Me.TxtZonaIni.Size = New System.Drawing.Size(112, 20)
        Me.TxtZonaIni.TabIndex = 28
        '
        'LblZonaini
        '
        Me.LblZonaini.Location = New System.Drawing.Point(6, 116)
        Me.LblZonaini.Name = "LblZonaini"
        Me.LblZonaini.Size = New System.Drawing.Size(104, 16)
        Me.LblZonaini.TabIndex = 3
        Me.LblZonaini.Text = "Zona Inicial"
        '
        'F8ZonaIni
        '
        Me.F8ZonaIni.Location = New System.Drawing.Point(211, 112)
        Me.F8ZonaIni.Name = "F8ZonaIni"
        Me.F8ZonaIni.Size = New System.Drawing.Size(20, 20)
        Me.F8ZonaIni.TabIndex = 29
        Me.F8ZonaIni.Text = "?"
        '
        'LblLocalFin
        '
        Me.LblLocalFin.Location = New System.Drawing.Point(234, 92)
        Me.LblLocalFin.Name = "LblLocalFin"
        Me.LblLocalFin.Size = New System.Drawing.Size(72, 16)
        Me.LblLocalFin.TabIndex = 3
        Me.LblLocalFin.Text = "Local Final"
        '
        'LblCompraFin
        '
        Me.LblCompraFin.Location = New System.Drawing.Point(234, 68)
        Me.LblCompraFin.Name = "LblCompraFin"
        Me.LblCompraFin.Size = New System.Drawing.Size(89, 16)
        Me.LblCompraFin.TabIndex = 1
        Me.LblCompraFin.Text = "Comprador Final"
        '
        'TxtCompraFin
        '
        Me.TxtCompraFin.Location = New System.Drawing.Point(322, 64)
        Me.TxtCompraFin.Name = "TxtCompraFin"
        Me.TxtCompraFin.Size = New System.Drawing.Size(112, 20)
        Me.TxtCompraFin.TabIndex = 18
        '
        'F8LocalFin
        '
        Me.F8LocalFin.Location = New System.Drawing.Point(434, 88)
        Me.F8LocalFin.Name = "F8LocalFin"
        Me.F8LocalFin.Size = New System.Drawing.Size(20, 20)
        Me.F8LocalFin.TabIndex = 27
        Me.F8LocalFin.Text = "?"
        '
        'F8CompraFin
        '
        Me.F8CompraFin.Location = New System.Drawing.Point(434, 64)
        Me.F8CompraFin.Name = "F8CompraFin"
        Me.F8CompraFin.Size = New System.Drawing.Size(20, 20)
        Me.F8CompraFin.TabIndex = 19
        Me.F8CompraFin.Text = "?"
        '
        'LblZonaFin
        '
        Me.LblZonaFin.Location = New System.Drawing.Point(234, 116)
        Me.LblZonaFin.Name = "LblZonaFin"
        Me.LblZonaFin.Size = New System.Drawing.Size(72, 16)
        Me.LblZonaFin.TabIndex = 3
        Me.LblZonaFin.Text = "Zona Final"
        '
        'TxtZonaFin
        '
        Me.TxtZonaFin.Location = New System.Drawing.Point(322, 112)
        Me.TxtZonaFin.Name = "TxtZonaFin"
        Me.TxtZonaFin.Size = New System.Drawing.Size(112, 20)
        Me.TxtZonaFin.TabIndex = 30
        '
        'F8ZonaFin
        '
        Me.F8ZonaFin.Location = New System.Drawing.Point(434, 112)
        Me.F8ZonaFin.Name = "F8ZonaFin"
        Me.F8ZonaFin.Size = New System.Drawing.Size(20, 20)
        Me.F8ZonaFin.TabIndex = 31
        Me.F8ZonaFin.Text = "?"
        '
        'F8CentroCFin
        '
        Me.F8CentroCFin.Location = New System.Drawing.Point(434, 16)
        Me.F8CentroCFin.Name = "F8CentroCFin"
        Me.F8CentroCFin.Size = New System.Drawing.Size(20, 20)
        Me.F8CentroCFin.TabIndex = 11
        Me.F8CentroCFin.Text = "?"
        '
        'TxtCentroCFin
        '
        Me.TxtCentroCFin.Location = New System.Drawing.Point(322, 16)
        Me.TxtCentroCFin.Name = "TxtCentroCFin"
        Me.TxtCentroCFin.Size = New System.Drawing.Size(112, 20)
        Me.TxtCentroCFin.TabIndex = 10
        '
        'LblCentroCFin
        '
        Me.LblCentroCFin.Location = New System.Drawing.Point(234, 20)
        Me.LblCentroCFin.Name = "LblCentroCFin"
        Me.LblCentroCFin.Size = New System.Drawing.Size(80, 16)
        Me.LblCentroCFin.TabIndex = 1
        Me.LblCentroCFin.Text = "C/Costo Final"
        '
        'LblVendedorFin
        '
        Me.LblVendedorFin.Location = New System.Drawing.Point(234, 44)
        Me.LblVendedorFin.Name = "LblVendedorFin"
        Me.LblVendedorFin.Size = New System.Drawing.Size(88, 16)
        Me.LblVendedorFin.TabIndex = 3
        Me.LblVendedorFin.Text = "Vendedor Final"
        '
        'TxtVendFin
        '
        Me.TxtVendFin.Location = New System.Drawing.Point(322, 40)
        Me.TxtVendFin.Name = "TxtVendFin"
        Me.TxtVendFin.Size = New System.Drawing.Size(112, 20)
        Me.TxtVendFin.TabIndex = 14
        '
        'F8VendFin
        '
        Me.F8VendFin.Location = New System.Drawing.Point(434, 40)
        Me.F8VendFin.Name = "F8VendFin"
        Me.F8VendFin.Size = New System.Drawing.Size(20, 20)
        Me.F8VendFin.TabIndex = 15
        Me.F8VendFin.Text = "?"
        '
        'TxtLocalFin
        '
        Me.TxtLocalFin.Location = New System.Drawing.Point(322, 88)
        Me.TxtLocalFin.Name = "TxtLocalFin"
        Me.TxtLocalFin.Size = New System.Drawing.Size(112, 20)
        Me.TxtLocalFin.TabIndex = 26
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.F8ProvIni)
        Me.GroupBox6.Controls.Add(Me.TxtProvIni)
        Me.GroupBox6.Controls.Add(Me.LblProvFin)
        Me.GroupBox6.Controls.Add(Me.F8CtacteIni)
        Me.GroupBox6.Controls.Add(Me.LblCtacteini)
        Me.GroupBox6.Controls.Add(Me.TxtCtacteIni)
        Me.GroupBox6.Controls.Add(Me.F8ProvFin)
        Me.GroupBox6.Controls.Add(Me.F8CtacteFin)
        Me.GroupBox6.Controls.Add(Me.TxtProvFin)
        Me.GroupBox6.Controls.Add(Me.LblProvIni)
        Me.GroupBox6.Controls.Add(Me.LblCtacteFin)
        Me.GroupBox6.Controls.Add(Me.TxtCtacteFin)
        Me.GroupBox6.Location = New System.Drawing.Point(7, 9)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(460, 64)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        '
        'F8ProvIni
        '
        Me.F8ProvIni.Location = New System.Drawing.Point(212, 34)
        Me.F8ProvIni.Name = "F8ProvIni"
        Me.F8ProvIni.Size = New System.Drawing.Size(20, 20)
        Me.F8ProvIni.TabIndex = 5
        Me.F8ProvIni.Text = "?"
        '
        'TxtProvIni
        '
        Me.TxtProvIni.Location = New System.Drawing.Point(100, 34)
        Me.TxtProvIni.Name = "TxtProvIni"
        Me.TxtProvIni.Size = New System.Drawing.Size(112, 20)
        Me.TxtProvIni.TabIndex = 4
        '
        'LblProvFin
        '
        Me.LblProvFin.Location = New System.Drawing.Point(235, 38)
        Me.LblProvFin.Name = "LblProvFin"
        Me.LblProvFin.Size = New System.Drawing.Size(88, 16)
        Me.LblProvFin.TabIndex = 3
        Me.LblProvFin.Text = "Proveedor Final"
        '
        'F8CtacteIni
        '
        Me.F8CtacteIni.Location = New System.Drawing.Point(212, 14)
        Me.F8CtacteIni.Name = "F8CtacteIni"
        Me.F8CtacteIni.Size = New System.Drawing.Size(20, 20)
        Me.F8CtacteIni.TabIndex = 1
        Me.F8CtacteIni.Text = "?"
        '
        'LblCtacteini
        '
        Me.LblCtacteini.Location = New System.Drawing.Point(8, 16)
        Me.LblCtacteini.Name = "LblCtacteini"
        Me.LblCtacteini.Size = New System.Drawing.Size(82, 18)
        Me.LblCtacteini.TabIndex = 1
        Me.LblCtacteini.Text = "Cliente Inicial"
        '
        'TxtCtacteIni
        '
        Me.TxtCtacteIni.Location = New System.Drawing.Point(100, 14)
        Me.TxtCtacteIni.Name = "TxtCtacteIni"
        Me.TxtCtacteIni.Size = New System.Drawing.Size(112, 20)
        Me.TxtCtacteIni.TabIndex = 0
        '
        'F8ProvFin
        '
        Me.F8ProvFin.Location = New System.Drawing.Point(435, 34)
        Me.F8ProvFin.Name = "F8ProvFin"
        Me.F8ProvFin.Size = New System.Drawing.Size(20, 20)
        Me.F8ProvFin.TabIndex = 7
        Me.F8ProvFin.Text = "?"
        '
        'F8CtacteFin
        '
        Me.F8CtacteFin.Location = New System.Drawing.Point(435, 14)
        Me.F8CtacteFin.Name = "F8CtacteFin"
        Me.F8CtacteFin.Size = New System.Drawing.Size(20, 20)
        Me.F8CtacteFin.TabIndex = 3
        Me.F8CtacteFin.Text = "?"
        '
        'TxtProvFin
        '
        Me.TxtProvFin.Location = New System.Drawing.Point(323, 34)
        Me.TxtProvFin.Name = "TxtProvFin"
        Me.TxtProvFin.Size = New System.Drawing.Size(112, 20)
        Me.TxtProvFin.TabIndex = 6
        '
        'LblProvIni
        '
        Me.LblProvIni.Location = New System.Drawing.Point(8, 38)
        Me.LblProvIni.Name = "LblProvIni"
        Me.LblProvIni.Size = New System.Drawing.Size(104, 16)
        Me.LblProvIni.TabIndex = 3
        Me.LblProvIni.Text = "Proveedor Inicial"
        '
        'LblCtacteFin
        '
        Me.LblCtacteFin.Location = New System.Drawing.Point(235, 16)
        Me.LblCtacteFin.Name = "LblCtacteFin"
        Me.LblCtacteFin.Size = New System.Drawing.Size(82, 18)
        Me.LblCtacteFin.TabIndex = 1
        Me.LblCtacteFin.Text = "Cliente Final"
        '
        'TxtCtacteFin
        '
        Me.TxtCtacteFin.Location = New System.Drawing.Point(323, 14)
        Me.TxtCtacteFin.Name = "TxtCtacteFin"
        Me.TxtCtacteFin.Size = New System.Drawing.Size(112, 20)
        Me.TxtCtacteFin.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CmdComentario)
        Me.GroupBox1.Controls.Add(Me.Check1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.DD_Format)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(479, 58)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'CmdComentario
        '
        Me.CmdComentario.Location = New System.Drawing.Point(396, 16)
        Me.CmdComentario.Name = "CmdComentario"
        Me.CmdComentario.Size = New System.Drawing.Size(77, 24)
        Me.CmdComentario.TabIndex = 3
        Me.CmdComentario.Text = "Comentario"
        Me.CmdComentario.UseVisualStyleBackColor = True
        '
        'Check1
        '
        Me.Check1.Location = New System.Drawing.Point(11, 40)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(245, 16)
        Me.Check1.TabIndex = 2
        Me.Check1.Text = "Incluir Filtros en reporte"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Formato"
        '
        'DD_Format
        '
        Me.DD_Format.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DD_Format.Location = New System.Drawing.Point(72, 16)
        Me.DD_Format.Name = "DD_Format"
        Me.DD_Format.Size = New System.Drawing.Size(318, 24)
        Me.DD_Format.TabIndex = 0
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem3})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4, Me.MenuItem5, Me.MenuItem6, Me.MenuItem7, Me.MenuItem8})
        Me.MenuItem1.Text = "A&dministración"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 0
        Me.MenuItem4.Text = "Vista Previa"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "Opciones Avanzadas Ctrl+A"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "Imprimir"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 3
        Me.MenuItem7.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 4
        Me.MenuItem8.Text = "Salir"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem9, Me.MenuItem10, Me.MenuItem11, Me.MenuItem12, Me.MenuItem13})
        Me.MenuItem2.Text = "&Sistema"
        '
        'MenuItem9
        '
        Me.MenuItem9.Checked = True
        Me.MenuItem9.Index = 0
        Me.MenuItem9.Text = "(Todos)"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 1
        Me.MenuItem10.Text = "Compras"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 2
        Me.MenuItem11.Text = "Ventas"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 3
        Me.MenuItem12.Text = "Inventario"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 4
        Me.MenuItem13.Text = "Produccion"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem14, Me.MenuItem15, Me.MenuItem16, Me.MenuItem17, Me.MenuItem18})
        Me.MenuItem3.Text = "&Ayuda"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 0
        Me.MenuItem14.Text = "Tópico"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 1
        Me.MenuItem15.Text = "Buscar ayuda sobre"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 2
        Me.MenuItem16.Text = "Uso de la ayuda"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 3
        Me.MenuItem17.Text = "-"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 4
        Me.MenuItem18.Text = "Acerca de ..."
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 400)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(596, 30)
        Me.StatusBar1.TabIndex = 0
        '
        'CmdPreView
        '
        Me.CmdPreView.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPreView.Image = CType(resources.GetObject("CmdPreView.Image"), System.Drawing.Image)
        Me.CmdPreView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdPreView.Location = New System.Drawing.Point(490, 9)
        Me.CmdPreView.Name = "CmdPreView"
        Me.CmdPreView.Size = New System.Drawing.Size(96, 40)
        Me.CmdPreView.TabIndex = 3
        Me.CmdPreView.Text = "Vista Previa"
        Me.CmdPreView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CmdImprimir
        '
        Me.CmdImprimir.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdImprimir.Image = CType(resources.GetObject("CmdImprimir.Image"), System.Drawing.Image)
        Me.CmdImprimir.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdImprimir.Location = New System.Drawing.Point(490, 57)
        Me.CmdImprimir.Name = "CmdImprimir"
        Me.CmdImprimir.Size = New System.Drawing.Size(96, 40)
        Me.CmdImprimir.TabIndex = 4
        Me.CmdImprimir.Text = "      Imprimir"
        Me.CmdImprimir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Location = New System.Drawing.Point(8, 68)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(479, 323)
        Me.UltraTabControl1.Style = CType(9, Infragistics.Win.UltraWinTabControl.UltraTabControlStyle)
        Me.UltraTabControl1.TabIndex = 5
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        UltraTab1.ActiveAppearance = Appearance2
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        UltraTab1.Appearance = Appearance3
        Appearance4.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance4.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        UltraTab1.ClientAreaAppearance = Appearance4
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.BackColorAlpha = CType(3, Infragistics.Win.Alpha)
        Appearance5.BackColorDisabled = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.BackColorDisabled2 = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.BorderAlpha = CType(3, Infragistics.Win.Alpha)
        UltraTab1.HotTrackAppearance = Appearance5
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        UltraTab1.SelectedAppearance = Appearance1
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Configuración Básica"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Configuración Avanzada"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(477, 302)
        '
        'FrmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(596, 430)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.Controls.Add(Me.CmdImprimir)
        Me.Controls.Add(Me.CmdPreView)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(612, 490)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(612, 490)
        Me.Name = "FrmMain"
        Me.Text = "Documento Detalle NET"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.PnlPendientes.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
