<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents chksolovigentes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents DD_Format As System.Windows.Forms.ComboBox
    Friend WithEvents CmdPreView As System.Windows.Forms.Button
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents F8PeriodoF As System.Windows.Forms.Button
    Friend WithEvents txtPeriodoF As System.Windows.Forms.TextBox
    Friend WithEvents F8Periodo As System.Windows.Forms.Button
    Friend WithEvents txtPeriodo As System.Windows.Forms.TextBox
    Friend WithEvents F8ProdFin As System.Windows.Forms.Button
    Friend WithEvents txtProdFin As System.Windows.Forms.TextBox
    Friend WithEvents F8ProdIni As System.Windows.Forms.Button
    Friend WithEvents txtProdIni As System.Windows.Forms.TextBox
    Friend WithEvents F8TipoProd As System.Windows.Forms.Button
    Friend WithEvents txtTipoProd As System.Windows.Forms.TextBox
    Friend WithEvents F8BodFin As System.Windows.Forms.Button
    Friend WithEvents txtBodFin As System.Windows.Forms.TextBox
    Friend WithEvents F8BodIni As System.Windows.Forms.Button
    Friend WithEvents txtBodIni As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents GroupFechas As System.Windows.Forms.GroupBox
    Friend WithEvents GroupPeriodo As System.Windows.Forms.GroupBox
    Friend WithEvents CmdImprimir As System.Windows.Forms.Button
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents TxtFechaIni As System.Windows.Forms.DateTimePicker
    Friend WithEvents TxtFechaFin As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RdPeriodo As System.Windows.Forms.RadioButton
    Friend WithEvents RdFecha As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RdDescripcion As System.Windows.Forms.RadioButton
    Friend WithEvents RdProducto As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkSinMovto As System.Windows.Forms.CheckBox
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkStock As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DD_Format = New System.Windows.Forms.ComboBox()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.CmdPreView = New System.Windows.Forms.Button()
        Me.GroupFechas = New System.Windows.Forms.GroupBox()
        Me.TxtFechaFin = New System.Windows.Forms.DateTimePicker()
        Me.TxtFechaIni = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupPeriodo = New System.Windows.Forms.GroupBox()
        Me.F8Periodo = New System.Windows.Forms.Button()
        Me.F8PeriodoF = New System.Windows.Forms.Button()
        Me.txtPeriodoF = New System.Windows.Forms.TextBox()
        Me.txtPeriodo = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.F8ProdFin = New System.Windows.Forms.Button()
        Me.txtProdFin = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.F8ProdIni = New System.Windows.Forms.Button()
        Me.txtProdIni = New System.Windows.Forms.TextBox()
        Me.F8TipoProd = New System.Windows.Forms.Button()
        Me.txtTipoProd = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.F8BodFin = New System.Windows.Forms.Button()
        Me.txtBodFin = New System.Windows.Forms.TextBox()
        Me.F8BodIni = New System.Windows.Forms.Button()
        Me.txtBodIni = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CmdImprimir = New System.Windows.Forms.Button()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RdPeriodo = New System.Windows.Forms.RadioButton()
        Me.RdFecha = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RdDescripcion = New System.Windows.Forms.RadioButton()
        Me.RdProducto = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chksolovigentes = New System.Windows.Forms.CheckBox()
        Me.ChkSinMovto = New System.Windows.Forms.CheckBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.ChkStock = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupFechas.SuspendLayout()
        Me.GroupPeriodo.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.DD_Format)
        Me.GroupBox1.Location = New System.Drawing.Point(3, -1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(436, 49)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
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
        Me.DD_Format.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DD_Format.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DD_Format.Location = New System.Drawing.Point(104, 16)
        Me.DD_Format.Name = "DD_Format"
        Me.DD_Format.Size = New System.Drawing.Size(311, 24)
        Me.DD_Format.TabIndex = 0
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem3})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4, Me.MenuItem5, Me.MenuItem2, Me.MenuItem7, Me.MenuItem8})
        Me.MenuItem1.Text = "A&dministración"
        '
        'MenuItem4
        '
        Me.MenuItem4.Checked = True
        Me.MenuItem4.Index = 0
        Me.MenuItem4.Text = "Vista Previa"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "Imprimir"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "Opciones Avanzadas Ctrl+A"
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
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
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
        Me.StatusBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusBar1.Location = New System.Drawing.Point(1, 341)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(554, 24)
        Me.StatusBar1.TabIndex = 0
        '
        'CmdPreView
        '
        Me.CmdPreView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdPreView.BackColor = System.Drawing.Color.LightGray
        Me.CmdPreView.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPreView.Image = CType(resources.GetObject("CmdPreView.Image"), System.Drawing.Image)
        Me.CmdPreView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdPreView.Location = New System.Drawing.Point(442, 7)
        Me.CmdPreView.Name = "CmdPreView"
        Me.CmdPreView.Size = New System.Drawing.Size(96, 40)
        Me.CmdPreView.TabIndex = 3
        Me.CmdPreView.Text = "Vista Previa"
        Me.CmdPreView.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdPreView.UseVisualStyleBackColor = False
        '
        'GroupFechas
        '
        Me.GroupFechas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupFechas.Controls.Add(Me.TxtFechaFin)
        Me.GroupFechas.Controls.Add(Me.TxtFechaIni)
        Me.GroupFechas.Controls.Add(Me.Label4)
        Me.GroupFechas.Controls.Add(Me.Label5)
        Me.GroupFechas.Location = New System.Drawing.Point(184, 56)
        Me.GroupFechas.Name = "GroupFechas"
        Me.GroupFechas.Size = New System.Drawing.Size(255, 80)
        Me.GroupFechas.TabIndex = 4
        Me.GroupFechas.TabStop = False
        Me.GroupFechas.Text = "Fechas"
        '
        'TxtFechaFin
        '
        Me.TxtFechaFin.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.TxtFechaFin.Location = New System.Drawing.Point(111, 45)
        Me.TxtFechaFin.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.TxtFechaFin.Name = "TxtFechaFin"
        Me.TxtFechaFin.Size = New System.Drawing.Size(105, 20)
        Me.TxtFechaFin.TabIndex = 3
        '
        'TxtFechaIni
        '
        Me.TxtFechaIni.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.TxtFechaIni.Location = New System.Drawing.Point(112, 17)
        Me.TxtFechaIni.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.TxtFechaIni.Name = "TxtFechaIni"
        Me.TxtFechaIni.Size = New System.Drawing.Size(104, 20)
        Me.TxtFechaIni.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(14, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Final"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(14, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Inicial"
        '
        'GroupPeriodo
        '
        Me.GroupPeriodo.Controls.Add(Me.F8Periodo)
        Me.GroupPeriodo.Controls.Add(Me.F8PeriodoF)
        Me.GroupPeriodo.Controls.Add(Me.txtPeriodoF)
        Me.GroupPeriodo.Controls.Add(Me.txtPeriodo)
        Me.GroupPeriodo.Controls.Add(Me.Label6)
        Me.GroupPeriodo.Controls.Add(Me.Label7)
        Me.GroupPeriodo.Location = New System.Drawing.Point(184, 56)
        Me.GroupPeriodo.Name = "GroupPeriodo"
        Me.GroupPeriodo.Size = New System.Drawing.Size(256, 60)
        Me.GroupPeriodo.TabIndex = 5
        Me.GroupPeriodo.TabStop = False
        Me.GroupPeriodo.Text = "Periodos"
        '
        'F8Periodo
        '
        Me.F8Periodo.Location = New System.Drawing.Point(198, 12)
        Me.F8Periodo.Name = "F8Periodo"
        Me.F8Periodo.Size = New System.Drawing.Size(18, 18)
        Me.F8Periodo.TabIndex = 14
        Me.F8Periodo.Text = "?"
        '
        'F8PeriodoF
        '
        Me.F8PeriodoF.Location = New System.Drawing.Point(198, 34)
        Me.F8PeriodoF.Name = "F8PeriodoF"
        Me.F8PeriodoF.Size = New System.Drawing.Size(18, 18)
        Me.F8PeriodoF.TabIndex = 16
        Me.F8PeriodoF.Text = "?"
        '
        'txtPeriodoF
        '
        Me.txtPeriodoF.Location = New System.Drawing.Point(100, 34)
        Me.txtPeriodoF.Name = "txtPeriodoF"
        Me.txtPeriodoF.Size = New System.Drawing.Size(96, 20)
        Me.txtPeriodoF.TabIndex = 15
        '
        'txtPeriodo
        '
        Me.txtPeriodo.Location = New System.Drawing.Point(100, 12)
        Me.txtPeriodo.Name = "txtPeriodo"
        Me.txtPeriodo.Size = New System.Drawing.Size(96, 20)
        Me.txtPeriodo.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(14, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Periodo Final"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(14, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 16)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Periodo Inicial"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.F8ProdFin)
        Me.GroupBox10.Controls.Add(Me.txtProdFin)
        Me.GroupBox10.Controls.Add(Me.Label8)
        Me.GroupBox10.Controls.Add(Me.F8ProdIni)
        Me.GroupBox10.Controls.Add(Me.txtProdIni)
        Me.GroupBox10.Controls.Add(Me.F8TipoProd)
        Me.GroupBox10.Controls.Add(Me.txtTipoProd)
        Me.GroupBox10.Controls.Add(Me.Label9)
        Me.GroupBox10.Controls.Add(Me.Label10)
        Me.GroupBox10.Location = New System.Drawing.Point(184, 141)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(256, 107)
        Me.GroupBox10.TabIndex = 6
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Productos"
        '
        'F8ProdFin
        '
        Me.F8ProdFin.Location = New System.Drawing.Point(219, 81)
        Me.F8ProdFin.Name = "F8ProdFin"
        Me.F8ProdFin.Size = New System.Drawing.Size(18, 18)
        Me.F8ProdFin.TabIndex = 17
        Me.F8ProdFin.Text = "?"
        '
        'txtProdFin
        '
        Me.txtProdFin.Location = New System.Drawing.Point(86, 79)
        Me.txtProdFin.Name = "txtProdFin"
        Me.txtProdFin.Size = New System.Drawing.Size(130, 20)
        Me.txtProdFin.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 81)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 17)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Final"
        '
        'F8ProdIni
        '
        Me.F8ProdIni.Location = New System.Drawing.Point(219, 50)
        Me.F8ProdIni.Name = "F8ProdIni"
        Me.F8ProdIni.Size = New System.Drawing.Size(18, 18)
        Me.F8ProdIni.TabIndex = 14
        Me.F8ProdIni.Text = "?"
        '
        'txtProdIni
        '
        Me.txtProdIni.Location = New System.Drawing.Point(85, 50)
        Me.txtProdIni.Name = "txtProdIni"
        Me.txtProdIni.Size = New System.Drawing.Size(131, 20)
        Me.txtProdIni.TabIndex = 13
        '
        'F8TipoProd
        '
        Me.F8TipoProd.Location = New System.Drawing.Point(219, 17)
        Me.F8TipoProd.Name = "F8TipoProd"
        Me.F8TipoProd.Size = New System.Drawing.Size(18, 18)
        Me.F8TipoProd.TabIndex = 12
        Me.F8TipoProd.Text = "?"
        '
        'txtTipoProd
        '
        Me.txtTipoProd.Location = New System.Drawing.Point(85, 17)
        Me.txtTipoProd.Name = "txtTipoProd"
        Me.txtTipoProd.Size = New System.Drawing.Size(131, 20)
        Me.txtTipoProd.TabIndex = 11
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(7, 54)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Inicial"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 16)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Tipo/Producto"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.F8BodFin)
        Me.GroupBox11.Controls.Add(Me.txtBodFin)
        Me.GroupBox11.Controls.Add(Me.F8BodIni)
        Me.GroupBox11.Controls.Add(Me.txtBodIni)
        Me.GroupBox11.Controls.Add(Me.Label11)
        Me.GroupBox11.Controls.Add(Me.Label12)
        Me.GroupBox11.Location = New System.Drawing.Point(184, 255)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(256, 88)
        Me.GroupBox11.TabIndex = 7
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Bodegas"
        '
        'F8BodFin
        '
        Me.F8BodFin.Location = New System.Drawing.Point(216, 58)
        Me.F8BodFin.Name = "F8BodFin"
        Me.F8BodFin.Size = New System.Drawing.Size(18, 18)
        Me.F8BodFin.TabIndex = 21
        Me.F8BodFin.Text = "?"
        '
        'txtBodFin
        '
        Me.txtBodFin.Location = New System.Drawing.Point(88, 58)
        Me.txtBodFin.Name = "txtBodFin"
        Me.txtBodFin.Size = New System.Drawing.Size(124, 20)
        Me.txtBodFin.TabIndex = 20
        '
        'F8BodIni
        '
        Me.F8BodIni.Location = New System.Drawing.Point(216, 28)
        Me.F8BodIni.Name = "F8BodIni"
        Me.F8BodIni.Size = New System.Drawing.Size(18, 18)
        Me.F8BodIni.TabIndex = 19
        Me.F8BodIni.Text = "?"
        '
        'txtBodIni
        '
        Me.txtBodIni.Location = New System.Drawing.Point(88, 28)
        Me.txtBodIni.Name = "txtBodIni"
        Me.txtBodIni.Size = New System.Drawing.Size(125, 20)
        Me.txtBodIni.TabIndex = 18
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 58)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 17)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Final"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(7, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 16)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Inicial"
        '
        'CmdImprimir
        '
        Me.CmdImprimir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdImprimir.BackColor = System.Drawing.Color.LightGray
        Me.CmdImprimir.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdImprimir.Image = CType(resources.GetObject("CmdImprimir.Image"), System.Drawing.Image)
        Me.CmdImprimir.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdImprimir.Location = New System.Drawing.Point(442, 55)
        Me.CmdImprimir.Name = "CmdImprimir"
        Me.CmdImprimir.Size = New System.Drawing.Size(96, 40)
        Me.CmdImprimir.TabIndex = 3
        Me.CmdImprimir.Text = "Imprimir"
        Me.CmdImprimir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdImprimir.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton3)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 254)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(168, 88)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Opciones Productos"
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(9, 62)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(149, 18)
        Me.RadioButton3.TabIndex = 12
        Me.RadioButton3.Text = "Productos Sin Stock"
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(8, 16)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(144, 16)
        Me.RadioButton1.TabIndex = 10
        Me.RadioButton1.Text = "Productos con Stock"
        '
        'RadioButton2
        '
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(8, 37)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(152, 16)
        Me.RadioButton2.TabIndex = 11
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Todos los Productos"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RdPeriodo)
        Me.Panel1.Controls.Add(Me.RdFecha)
        Me.Panel1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(4, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(96, 46)
        Me.Panel1.TabIndex = 17
        '
        'RdPeriodo
        '
        Me.RdPeriodo.Location = New System.Drawing.Point(5, 25)
        Me.RdPeriodo.Name = "RdPeriodo"
        Me.RdPeriodo.Size = New System.Drawing.Size(88, 17)
        Me.RdPeriodo.TabIndex = 18
        Me.RdPeriodo.Text = "Periodo"
        '
        'RdFecha
        '
        Me.RdFecha.Checked = True
        Me.RdFecha.Location = New System.Drawing.Point(5, 4)
        Me.RdFecha.Name = "RdFecha"
        Me.RdFecha.Size = New System.Drawing.Size(88, 16)
        Me.RdFecha.TabIndex = 17
        Me.RdFecha.TabStop = True
        Me.RdFecha.Text = "Fecha"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Fecha/Periodo"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RdDescripcion)
        Me.GroupBox4.Controls.Add(Me.RdProducto)
        Me.GroupBox4.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(5, 80)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(144, 56)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Orden"
        '
        'RdDescripcion
        '
        Me.RdDescripcion.Location = New System.Drawing.Point(14, 34)
        Me.RdDescripcion.Name = "RdDescripcion"
        Me.RdDescripcion.Size = New System.Drawing.Size(88, 18)
        Me.RdDescripcion.TabIndex = 15
        Me.RdDescripcion.Text = "Descripción"
        '
        'RdProducto
        '
        Me.RdProducto.Checked = True
        Me.RdProducto.Location = New System.Drawing.Point(14, 16)
        Me.RdProducto.Name = "RdProducto"
        Me.RdProducto.Size = New System.Drawing.Size(88, 16)
        Me.RdProducto.TabIndex = 14
        Me.RdProducto.TabStop = True
        Me.RdProducto.Text = "Producto"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chksolovigentes)
        Me.GroupBox2.Controls.Add(Me.ChkSinMovto)
        Me.GroupBox2.Controls.Add(Me.Check1)
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(8, 53)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(168, 195)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Opciones"
        '
        'chksolovigentes
        '
        Me.chksolovigentes.Location = New System.Drawing.Point(6, 172)
        Me.chksolovigentes.Name = "chksolovigentes"
        Me.chksolovigentes.Size = New System.Drawing.Size(148, 18)
        Me.chksolovigentes.TabIndex = 21
        Me.chksolovigentes.Text = "Solo Productos vigentes"
        '
        'ChkSinMovto
        '
        Me.ChkSinMovto.Location = New System.Drawing.Point(6, 156)
        Me.ChkSinMovto.Name = "ChkSinMovto"
        Me.ChkSinMovto.Size = New System.Drawing.Size(153, 16)
        Me.ChkSinMovto.TabIndex = 20
        Me.ChkSinMovto.Text = "Productos Sin Inventario"
        '
        'Check1
        '
        Me.Check1.Location = New System.Drawing.Point(6, 139)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(148, 16)
        Me.Check1.TabIndex = 19
        Me.Check1.Text = "Incluir Filtros en reporte"
        '
        'ChkStock
        '
        Me.ChkStock.Location = New System.Drawing.Point(360, 344)
        Me.ChkStock.Name = "ChkStock"
        Me.ChkStock.Size = New System.Drawing.Size(144, 16)
        Me.ChkStock.TabIndex = 11
        Me.ChkStock.Text = "Productos con Stock"
        Me.ChkStock.Visible = False
        '
        'FrmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(543, 384)
        Me.Controls.Add(Me.ChkStock)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.CmdPreView)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupFechas)
        Me.Controls.Add(Me.GroupPeriodo)
        Me.Controls.Add(Me.CmdImprimir)
        Me.Controls.Add(Me.GroupBox3)
        Me.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(559, 444)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(558, 443)
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Stock Producto NET"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupFechas.ResumeLayout(False)
        Me.GroupPeriodo.ResumeLayout(False)
        Me.GroupPeriodo.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
