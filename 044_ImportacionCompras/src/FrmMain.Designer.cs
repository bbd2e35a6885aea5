namespace Importacion_Compras
{
    partial class FrmMain
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance43 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance44 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance45 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance47 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance49 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel1 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.Appearance appearance50 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel2 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.Appearance appearance51 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel3 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.Appearance appearance52 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel4 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.Appearance appearance53 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmMain));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.chkFacturarSinOC = new System.Windows.Forms.CheckBox();
            this.lblprogress = new System.Windows.Forms.Label();
            this.progressbar = new System.Windows.Forms.ProgressBar();
            this.btnProcesar = new System.Windows.Forms.Button();
            this.btnDocumentoCSV = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.txtCSV = new System.Windows.Forms.TextBox();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tbFacturaDirecta = new System.Windows.Forms.TabPage();
            this.uGridFactDirecta = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.tbOrdenFactura = new System.Windows.Forms.TabPage();
            this.uGridOrdenFactura = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.tbOrdenFactDif = new System.Windows.Forms.TabPage();
            this.uGridOrdenFactDif = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.tbFacturaSnRef = new System.Windows.Forms.TabPage();
            this.uGridFactSnProcesar = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.label2 = new System.Windows.Forms.Label();
            this.lblMoneda = new System.Windows.Forms.Label();
            this.uStatusBar = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
            this.label3 = new System.Windows.Forms.Label();
            this.lblDiferencia = new System.Windows.Forms.Label();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.ayudaToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tópicoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.acercaDeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.btnSeleccionarTodo = new System.Windows.Forms.Button();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.lblPeriodoLibro = new System.Windows.Forms.Label();
            this.cboPeriodoLibro = new System.Windows.Forms.ComboBox();
            this.btnGenerar = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.lblDiferenciaAjuste = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tbFacturaDirecta.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGridFactDirecta)).BeginInit();
            this.tbOrdenFactura.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGridOrdenFactura)).BeginInit();
            this.tbOrdenFactDif.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGridOrdenFactDif)).BeginInit();
            this.tbFacturaSnRef.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uGridFactSnProcesar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uStatusBar)).BeginInit();
            this.menuStrip1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.chkFacturarSinOC);
            this.groupBox1.Controls.Add(this.lblprogress);
            this.groupBox1.Controls.Add(this.progressbar);
            this.groupBox1.Controls.Add(this.btnProcesar);
            this.groupBox1.Controls.Add(this.btnDocumentoCSV);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.txtCSV);
            this.groupBox1.Location = new System.Drawing.Point(12, 26);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(592, 85);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            // 
            // chkFacturarSinOC
            // 
            this.chkFacturarSinOC.AutoSize = true;
            this.chkFacturarSinOC.Location = new System.Drawing.Point(451, 18);
            this.chkFacturarSinOC.Name = "chkFacturarSinOC";
            this.chkFacturarSinOC.Size = new System.Drawing.Size(138, 17);
            this.chkFacturarSinOC.TabIndex = 15;
            this.chkFacturarSinOC.Text = "Incluir Facturas sin O/C";
            this.chkFacturarSinOC.UseVisualStyleBackColor = true;
            this.chkFacturarSinOC.CheckedChanged += new System.EventHandler(this.chkFacturarSinOC_CheckedChanged);
            // 
            // lblprogress
            // 
            this.lblprogress.AutoSize = true;
            this.lblprogress.Location = new System.Drawing.Point(77, 64);
            this.lblprogress.Name = "lblprogress";
            this.lblprogress.Size = new System.Drawing.Size(0, 13);
            this.lblprogress.TabIndex = 14;
            this.lblprogress.UseWaitCursor = true;
            // 
            // progressbar
            // 
            this.progressbar.Location = new System.Drawing.Point(74, 46);
            this.progressbar.Name = "progressbar";
            this.progressbar.Size = new System.Drawing.Size(341, 15);
            this.progressbar.TabIndex = 13;
            this.progressbar.UseWaitCursor = true;
            // 
            // btnProcesar
            // 
            this.btnProcesar.Location = new System.Drawing.Point(451, 40);
            this.btnProcesar.Name = "btnProcesar";
            this.btnProcesar.Size = new System.Drawing.Size(132, 37);
            this.btnProcesar.TabIndex = 1;
            this.btnProcesar.Text = "Cargar Archivo";
            this.btnProcesar.UseVisualStyleBackColor = true;
            this.btnProcesar.Click += new System.EventHandler(this.btnProcesar_Click);
            // 
            // btnDocumentoCSV
            // 
            this.btnDocumentoCSV.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnDocumentoCSV.Location = new System.Drawing.Point(415, 16);
            this.btnDocumentoCSV.Name = "btnDocumentoCSV";
            this.btnDocumentoCSV.Size = new System.Drawing.Size(24, 24);
            this.btnDocumentoCSV.TabIndex = 1;
            this.btnDocumentoCSV.Text = "?";
            this.btnDocumentoCSV.UseVisualStyleBackColor = true;
            this.btnDocumentoCSV.Click += new System.EventHandler(this.btnDocumentoCSV_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(7, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(65, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Archivo CSV";
            // 
            // txtCSV
            // 
            this.txtCSV.Enabled = false;
            this.txtCSV.Location = new System.Drawing.Point(74, 17);
            this.txtCSV.Name = "txtCSV";
            this.txtCSV.Size = new System.Drawing.Size(341, 21);
            this.txtCSV.TabIndex = 0;
            // 
            // tabControl1
            // 
            this.tabControl1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.tabControl1.Controls.Add(this.tbFacturaDirecta);
            this.tabControl1.Controls.Add(this.tbOrdenFactura);
            this.tabControl1.Controls.Add(this.tbOrdenFactDif);
            this.tabControl1.Controls.Add(this.tbFacturaSnRef);
            this.tabControl1.Location = new System.Drawing.Point(12, 147);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(792, 327);
            this.tabControl1.TabIndex = 5;
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            // 
            // tbFacturaDirecta
            // 
            this.tbFacturaDirecta.Controls.Add(this.uGridFactDirecta);
            this.tbFacturaDirecta.Location = new System.Drawing.Point(4, 22);
            this.tbFacturaDirecta.Name = "tbFacturaDirecta";
            this.tbFacturaDirecta.Padding = new System.Windows.Forms.Padding(3);
            this.tbFacturaDirecta.Size = new System.Drawing.Size(784, 301);
            this.tbFacturaDirecta.TabIndex = 0;
            this.tbFacturaDirecta.Text = "Documentos Conciliados";
            this.tbFacturaDirecta.UseVisualStyleBackColor = true;
            this.tbFacturaDirecta.Click += new System.EventHandler(this.tbFacturaDirecta_Click);
            this.tbFacturaDirecta.PreviewKeyDown += new System.Windows.Forms.PreviewKeyDownEventHandler(this.tbFacturaDirecta_PreviewKeyDown);
            // 
            // uGridFactDirecta
            // 
            this.uGridFactDirecta.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            appearance1.BackColor = System.Drawing.Color.FromArgb(206, 206, 255);
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.uGridFactDirecta.DisplayLayout.Appearance = appearance1;
            this.uGridFactDirecta.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.uGridFactDirecta.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.uGridFactDirecta.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.uGridFactDirecta.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.uGridFactDirecta.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.uGridFactDirecta.DisplayLayout.GroupByBox.Hidden = true;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.uGridFactDirecta.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.uGridFactDirecta.DisplayLayout.MaxColScrollRegions = 1;
            this.uGridFactDirecta.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.uGridFactDirecta.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.uGridFactDirecta.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.uGridFactDirecta.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.uGridFactDirecta.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.uGridFactDirecta.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.False;
            this.uGridFactDirecta.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.uGridFactDirecta.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.uGridFactDirecta.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.uGridFactDirecta.DisplayLayout.Override.CellAppearance = appearance8;
            this.uGridFactDirecta.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.uGridFactDirecta.DisplayLayout.Override.CellPadding = 0;
            this.uGridFactDirecta.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.uGridFactDirecta.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.uGridFactDirecta.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.uGridFactDirecta.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.uGridFactDirecta.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.uGridFactDirecta.DisplayLayout.Override.RowAppearance = appearance11;
            this.uGridFactDirecta.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.None;
            this.uGridFactDirecta.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this.uGridFactDirecta.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.uGridFactDirecta.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.uGridFactDirecta.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.uGridFactDirecta.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.uGridFactDirecta.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.uGridFactDirecta.Location = new System.Drawing.Point(-4, 0);
            this.uGridFactDirecta.Name = "uGridFactDirecta";
            this.uGridFactDirecta.Size = new System.Drawing.Size(785, 301);
            this.uGridFactDirecta.TabIndex = 3;
            this.uGridFactDirecta.Text = "ultraGrid1";
            this.uGridFactDirecta.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.uGridFactDirecta_InitializeRow);
            this.uGridFactDirecta.DoubleClick += new System.EventHandler(this.uGridFactDirecta_DoubleClick);
            this.uGridFactDirecta.KeyDown += new System.Windows.Forms.KeyEventHandler(this.uGridFactDirecta_KeyDown);
            // 
            // tbOrdenFactura
            // 
            this.tbOrdenFactura.Controls.Add(this.uGridOrdenFactura);
            this.tbOrdenFactura.Location = new System.Drawing.Point(4, 22);
            this.tbOrdenFactura.Name = "tbOrdenFactura";
            this.tbOrdenFactura.Padding = new System.Windows.Forms.Padding(3);
            this.tbOrdenFactura.Size = new System.Drawing.Size(784, 301);
            this.tbOrdenFactura.TabIndex = 3;
            this.tbOrdenFactura.Text = "Líneas Orden-Factura";
            this.tbOrdenFactura.UseVisualStyleBackColor = true;
            // 
            // uGridOrdenFactura
            // 
            this.uGridOrdenFactura.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            appearance13.BackColor = System.Drawing.Color.FromArgb(206, 206, 255);
            appearance13.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.uGridOrdenFactura.DisplayLayout.Appearance = appearance13;
            this.uGridOrdenFactura.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.uGridOrdenFactura.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance14.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance14.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance14.BorderColor = System.Drawing.SystemColors.Window;
            this.uGridOrdenFactura.DisplayLayout.GroupByBox.Appearance = appearance14;
            appearance15.ForeColor = System.Drawing.SystemColors.GrayText;
            this.uGridOrdenFactura.DisplayLayout.GroupByBox.BandLabelAppearance = appearance15;
            this.uGridOrdenFactura.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.uGridOrdenFactura.DisplayLayout.GroupByBox.Hidden = true;
            appearance16.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance16.BackColor2 = System.Drawing.SystemColors.Control;
            appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance16.ForeColor = System.Drawing.SystemColors.GrayText;
            this.uGridOrdenFactura.DisplayLayout.GroupByBox.PromptAppearance = appearance16;
            this.uGridOrdenFactura.DisplayLayout.MaxColScrollRegions = 1;
            this.uGridOrdenFactura.DisplayLayout.MaxRowScrollRegions = 1;
            appearance17.BackColor = System.Drawing.SystemColors.Window;
            appearance17.ForeColor = System.Drawing.SystemColors.ControlText;
            this.uGridOrdenFactura.DisplayLayout.Override.ActiveCellAppearance = appearance17;
            appearance18.BackColor = System.Drawing.SystemColors.Highlight;
            appearance18.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.uGridOrdenFactura.DisplayLayout.Override.ActiveRowAppearance = appearance18;
            this.uGridOrdenFactura.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.uGridOrdenFactura.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.uGridOrdenFactura.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.False;
            this.uGridOrdenFactura.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.uGridOrdenFactura.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance19.BackColor = System.Drawing.SystemColors.Window;
            this.uGridOrdenFactura.DisplayLayout.Override.CardAreaAppearance = appearance19;
            appearance20.BorderColor = System.Drawing.Color.Silver;
            appearance20.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.uGridOrdenFactura.DisplayLayout.Override.CellAppearance = appearance20;
            this.uGridOrdenFactura.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.uGridOrdenFactura.DisplayLayout.Override.CellPadding = 0;
            this.uGridOrdenFactura.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            appearance21.BackColor = System.Drawing.SystemColors.Control;
            appearance21.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance21.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance21.BorderColor = System.Drawing.SystemColors.Window;
            this.uGridOrdenFactura.DisplayLayout.Override.GroupByRowAppearance = appearance21;
            appearance22.TextHAlignAsString = "Left";
            this.uGridOrdenFactura.DisplayLayout.Override.HeaderAppearance = appearance22;
            this.uGridOrdenFactura.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.uGridOrdenFactura.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance23.BackColor = System.Drawing.SystemColors.Window;
            appearance23.BorderColor = System.Drawing.Color.Silver;
            this.uGridOrdenFactura.DisplayLayout.Override.RowAppearance = appearance23;
            this.uGridOrdenFactura.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.uGridOrdenFactura.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.uGridOrdenFactura.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            appearance24.BackColor = System.Drawing.SystemColors.ControlLight;
            this.uGridOrdenFactura.DisplayLayout.Override.TemplateAddRowAppearance = appearance24;
            this.uGridOrdenFactura.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.uGridOrdenFactura.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.uGridOrdenFactura.Location = new System.Drawing.Point(-2, -2);
            this.uGridOrdenFactura.Name = "uGridOrdenFactura";
            this.uGridOrdenFactura.Size = new System.Drawing.Size(786, 301);
            this.uGridOrdenFactura.TabIndex = 5;
            this.uGridOrdenFactura.Text = "ultraGrid1";
            this.uGridOrdenFactura.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.uGridOrdenFactura_AfterCellUpdate);
            this.uGridOrdenFactura.BeforeCellUpdate += new Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventHandler(this.uGridOrdenFactura_BeforeCellUpdate);
            this.uGridOrdenFactura.DoubleClick += new System.EventHandler(this.uGridOrdenFactura_DoubleClick);
            this.uGridOrdenFactura.KeyDown += new System.Windows.Forms.KeyEventHandler(this.uGridOrdenFactura_KeyDown);
            this.uGridOrdenFactura.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.uGridOrdenFactura_KeyPress);
            // 
            // tbOrdenFactDif
            // 
            this.tbOrdenFactDif.Controls.Add(this.uGridOrdenFactDif);
            this.tbOrdenFactDif.Location = new System.Drawing.Point(4, 22);
            this.tbOrdenFactDif.Name = "tbOrdenFactDif";
            this.tbOrdenFactDif.Size = new System.Drawing.Size(784, 301);
            this.tbOrdenFactDif.TabIndex = 4;
            this.tbOrdenFactDif.Text = "Total Orden-Factura";
            this.tbOrdenFactDif.UseVisualStyleBackColor = true;
            // 
            // uGridOrdenFactDif
            // 
            this.uGridOrdenFactDif.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            appearance25.BackColor = System.Drawing.Color.FromArgb(206, 206, 255);
            appearance25.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.uGridOrdenFactDif.DisplayLayout.Appearance = appearance25;
            this.uGridOrdenFactDif.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.uGridOrdenFactDif.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance26.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance26.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance26.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance26.BorderColor = System.Drawing.SystemColors.Window;
            this.uGridOrdenFactDif.DisplayLayout.GroupByBox.Appearance = appearance26;
            appearance27.ForeColor = System.Drawing.SystemColors.GrayText;
            this.uGridOrdenFactDif.DisplayLayout.GroupByBox.BandLabelAppearance = appearance27;
            this.uGridOrdenFactDif.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.uGridOrdenFactDif.DisplayLayout.GroupByBox.Hidden = true;
            appearance28.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance28.BackColor2 = System.Drawing.SystemColors.Control;
            appearance28.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance28.ForeColor = System.Drawing.SystemColors.GrayText;
            this.uGridOrdenFactDif.DisplayLayout.GroupByBox.PromptAppearance = appearance28;
            this.uGridOrdenFactDif.DisplayLayout.MaxColScrollRegions = 1;
            this.uGridOrdenFactDif.DisplayLayout.MaxRowScrollRegions = 1;
            appearance29.BackColor = System.Drawing.SystemColors.Window;
            appearance29.ForeColor = System.Drawing.SystemColors.ControlText;
            this.uGridOrdenFactDif.DisplayLayout.Override.ActiveCellAppearance = appearance29;
            appearance30.BackColor = System.Drawing.SystemColors.Highlight;
            appearance30.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.uGridOrdenFactDif.DisplayLayout.Override.ActiveRowAppearance = appearance30;
            this.uGridOrdenFactDif.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.uGridOrdenFactDif.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.uGridOrdenFactDif.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.False;
            this.uGridOrdenFactDif.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.uGridOrdenFactDif.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance31.BackColor = System.Drawing.SystemColors.Window;
            this.uGridOrdenFactDif.DisplayLayout.Override.CardAreaAppearance = appearance31;
            appearance32.BorderColor = System.Drawing.Color.Silver;
            appearance32.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.uGridOrdenFactDif.DisplayLayout.Override.CellAppearance = appearance32;
            this.uGridOrdenFactDif.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.uGridOrdenFactDif.DisplayLayout.Override.CellPadding = 0;
            this.uGridOrdenFactDif.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            appearance33.BackColor = System.Drawing.SystemColors.Control;
            appearance33.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance33.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance33.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance33.BorderColor = System.Drawing.SystemColors.Window;
            this.uGridOrdenFactDif.DisplayLayout.Override.GroupByRowAppearance = appearance33;
            appearance34.TextHAlignAsString = "Left";
            this.uGridOrdenFactDif.DisplayLayout.Override.HeaderAppearance = appearance34;
            this.uGridOrdenFactDif.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.uGridOrdenFactDif.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance35.BackColor = System.Drawing.SystemColors.Window;
            appearance35.BorderColor = System.Drawing.Color.Silver;
            this.uGridOrdenFactDif.DisplayLayout.Override.RowAppearance = appearance35;
            this.uGridOrdenFactDif.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.uGridOrdenFactDif.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.uGridOrdenFactDif.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            appearance36.BackColor = System.Drawing.SystemColors.ControlLight;
            this.uGridOrdenFactDif.DisplayLayout.Override.TemplateAddRowAppearance = appearance36;
            this.uGridOrdenFactDif.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.uGridOrdenFactDif.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.uGridOrdenFactDif.Location = new System.Drawing.Point(-2, -2);
            this.uGridOrdenFactDif.Name = "uGridOrdenFactDif";
            this.uGridOrdenFactDif.Size = new System.Drawing.Size(786, 301);
            this.uGridOrdenFactDif.TabIndex = 5;
            this.uGridOrdenFactDif.Text = "ultraGrid1";
            this.uGridOrdenFactDif.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.uGridOrdenFactDif_AfterCellUpdate);
            this.uGridOrdenFactDif.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.uGridOrdenFactDif_InitializeRow);
            this.uGridOrdenFactDif.BeforeCellUpdate += new Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventHandler(this.uGridOrdenFactDif_BeforeCellUpdate);
            this.uGridOrdenFactDif.DoubleClick += new System.EventHandler(this.uGridOrdenFactDif_DoubleClick_1);
            this.uGridOrdenFactDif.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.uGridOrdenFactDif_KeyPress);
            // 
            // tbFacturaSnRef
            // 
            this.tbFacturaSnRef.Controls.Add(this.uGridFactSnProcesar);
            this.tbFacturaSnRef.Location = new System.Drawing.Point(4, 22);
            this.tbFacturaSnRef.Name = "tbFacturaSnRef";
            this.tbFacturaSnRef.Size = new System.Drawing.Size(784, 301);
            this.tbFacturaSnRef.TabIndex = 2;
            this.tbFacturaSnRef.Text = "Documentos sin Procesar";
            this.tbFacturaSnRef.UseVisualStyleBackColor = true;
            // 
            // uGridFactSnProcesar
            // 
            this.uGridFactSnProcesar.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            appearance37.BackColor = System.Drawing.Color.FromArgb(206, 206, 255);
            appearance37.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.uGridFactSnProcesar.DisplayLayout.Appearance = appearance37;
            this.uGridFactSnProcesar.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.uGridFactSnProcesar.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance38.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance38.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance38.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance38.BorderColor = System.Drawing.SystemColors.Window;
            this.uGridFactSnProcesar.DisplayLayout.GroupByBox.Appearance = appearance38;
            appearance39.ForeColor = System.Drawing.SystemColors.GrayText;
            this.uGridFactSnProcesar.DisplayLayout.GroupByBox.BandLabelAppearance = appearance39;
            this.uGridFactSnProcesar.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.uGridFactSnProcesar.DisplayLayout.GroupByBox.Hidden = true;
            appearance40.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance40.BackColor2 = System.Drawing.SystemColors.Control;
            appearance40.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance40.ForeColor = System.Drawing.SystemColors.GrayText;
            this.uGridFactSnProcesar.DisplayLayout.GroupByBox.PromptAppearance = appearance40;
            this.uGridFactSnProcesar.DisplayLayout.MaxColScrollRegions = 1;
            this.uGridFactSnProcesar.DisplayLayout.MaxRowScrollRegions = 1;
            appearance41.BackColor = System.Drawing.SystemColors.Window;
            appearance41.ForeColor = System.Drawing.SystemColors.ControlText;
            this.uGridFactSnProcesar.DisplayLayout.Override.ActiveCellAppearance = appearance41;
            appearance42.BackColor = System.Drawing.SystemColors.Highlight;
            appearance42.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.uGridFactSnProcesar.DisplayLayout.Override.ActiveRowAppearance = appearance42;
            this.uGridFactSnProcesar.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.uGridFactSnProcesar.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.uGridFactSnProcesar.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.False;
            this.uGridFactSnProcesar.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.uGridFactSnProcesar.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance43.BackColor = System.Drawing.SystemColors.Window;
            this.uGridFactSnProcesar.DisplayLayout.Override.CardAreaAppearance = appearance43;
            appearance44.BorderColor = System.Drawing.Color.Silver;
            appearance44.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.uGridFactSnProcesar.DisplayLayout.Override.CellAppearance = appearance44;
            this.uGridFactSnProcesar.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.uGridFactSnProcesar.DisplayLayout.Override.CellPadding = 0;
            this.uGridFactSnProcesar.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            appearance45.BackColor = System.Drawing.SystemColors.Control;
            appearance45.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance45.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance45.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance45.BorderColor = System.Drawing.SystemColors.Window;
            this.uGridFactSnProcesar.DisplayLayout.Override.GroupByRowAppearance = appearance45;
            appearance46.TextHAlignAsString = "Left";
            this.uGridFactSnProcesar.DisplayLayout.Override.HeaderAppearance = appearance46;
            this.uGridFactSnProcesar.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.uGridFactSnProcesar.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance47.BackColor = System.Drawing.SystemColors.Window;
            appearance47.BorderColor = System.Drawing.Color.Silver;
            this.uGridFactSnProcesar.DisplayLayout.Override.RowAppearance = appearance47;
            this.uGridFactSnProcesar.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.uGridFactSnProcesar.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.uGridFactSnProcesar.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            appearance48.BackColor = System.Drawing.SystemColors.ControlLight;
            this.uGridFactSnProcesar.DisplayLayout.Override.TemplateAddRowAppearance = appearance48;
            this.uGridFactSnProcesar.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.uGridFactSnProcesar.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.uGridFactSnProcesar.Location = new System.Drawing.Point(-3, -2);
            this.uGridFactSnProcesar.Name = "uGridFactSnProcesar";
            this.uGridFactSnProcesar.Size = new System.Drawing.Size(785, 301);
            this.uGridFactSnProcesar.TabIndex = 4;
            this.uGridFactSnProcesar.Text = "ultraGrid1";
            // 
            // label2
            // 
            this.label2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(625, 113);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(106, 13);
            this.label2.TabIndex = 6;
            this.label2.Text = "Moneda del Sistema:";
            // 
            // lblMoneda
            // 
            this.lblMoneda.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.lblMoneda.Location = new System.Drawing.Point(747, 113);
            this.lblMoneda.Name = "lblMoneda";
            this.lblMoneda.Size = new System.Drawing.Size(45, 13);
            this.lblMoneda.TabIndex = 7;
            this.lblMoneda.Text = "Moneda";
            this.lblMoneda.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // uStatusBar
            // 
            appearance49.BackColor = System.Drawing.Color.FromArgb(189, 213, 241);
            appearance49.BackColor2 = System.Drawing.Color.FromArgb(211, 227, 245);
            appearance49.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop37;
            this.uStatusBar.Appearance = appearance49;
            this.uStatusBar.Location = new System.Drawing.Point(0, 477);
            this.uStatusBar.Name = "uStatusBar";
            appearance50.TextHAlignAsString = "Left";
            ultraStatusPanel1.Appearance = appearance50;
            appearance51.TextHAlignAsString = "Left";
            ultraStatusPanel2.Appearance = appearance51;
            appearance52.TextHAlignAsString = "Left";
            ultraStatusPanel3.Appearance = appearance52;
            appearance53.TextHAlignAsString = "Left";
            ultraStatusPanel4.Appearance = appearance53;
            this.uStatusBar.Panels.AddRange(new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel[] {
            ultraStatusPanel1,
            ultraStatusPanel2,
            ultraStatusPanel3,
            ultraStatusPanel4});
            this.uStatusBar.Size = new System.Drawing.Size(816, 23);
            this.uStatusBar.TabIndex = 8;
            this.uStatusBar.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.uStatusBar.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2007;
            // 
            // label3
            // 
            this.label3.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(625, 131);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(117, 13);
            this.label3.TabIndex = 10;
            this.label3.Text = "Diferencia por Paridad:";
            // 
            // lblDiferencia
            // 
            this.lblDiferencia.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.lblDiferencia.Location = new System.Drawing.Point(738, 131);
            this.lblDiferencia.Name = "lblDiferencia";
            this.lblDiferencia.Size = new System.Drawing.Size(54, 13);
            this.lblDiferencia.TabIndex = 11;
            this.lblDiferencia.Text = "10.000";
            this.lblDiferencia.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ayudaToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(816, 24);
            this.menuStrip1.TabIndex = 12;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // ayudaToolStripMenuItem
            // 
            this.ayudaToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tópicoToolStripMenuItem,
            this.toolStripMenuItem1,
            this.acercaDeToolStripMenuItem});
            this.ayudaToolStripMenuItem.Name = "ayudaToolStripMenuItem";
            this.ayudaToolStripMenuItem.Size = new System.Drawing.Size(53, 20);
            this.ayudaToolStripMenuItem.Text = "Ayuda";
            // 
            // tópicoToolStripMenuItem
            // 
            this.tópicoToolStripMenuItem.Name = "tópicoToolStripMenuItem";
            this.tópicoToolStripMenuItem.Size = new System.Drawing.Size(138, 22);
            this.tópicoToolStripMenuItem.Text = "Tópico";
            this.tópicoToolStripMenuItem.Click += new System.EventHandler(this.tópicoToolStripMenuItem_Click);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(135, 6);
            this.toolStripMenuItem1.Visible = false;
            // 
            // acercaDeToolStripMenuItem
            // 
            this.acercaDeToolStripMenuItem.Name = "acercaDeToolStripMenuItem";
            this.acercaDeToolStripMenuItem.Size = new System.Drawing.Size(138, 22);
            this.acercaDeToolStripMenuItem.Text = "Acerca de ...";
            this.acercaDeToolStripMenuItem.Visible = false;
            this.acercaDeToolStripMenuItem.Click += new System.EventHandler(this.acercaDeToolStripMenuItem_Click);
            // 
            // btnSeleccionarTodo
            // 
            this.btnSeleccionarTodo.Enabled = false;
            this.btnSeleccionarTodo.Location = new System.Drawing.Point(12, 114);
            this.btnSeleccionarTodo.Name = "btnSeleccionarTodo";
            this.btnSeleccionarTodo.Size = new System.Drawing.Size(109, 27);
            this.btnSeleccionarTodo.TabIndex = 13;
            this.btnSeleccionarTodo.Text = "Seleccionar todo";
            this.btnSeleccionarTodo.UseVisualStyleBackColor = true;
            this.btnSeleccionarTodo.Click += new System.EventHandler(this.btnSeleccionarTodo_Click);
            // 
            // groupBox2
            // 
            this.groupBox2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.groupBox2.Controls.Add(this.lblPeriodoLibro);
            this.groupBox2.Controls.Add(this.cboPeriodoLibro);
            this.groupBox2.Controls.Add(this.btnGenerar);
            this.groupBox2.Location = new System.Drawing.Point(611, 26);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(187, 85);
            this.groupBox2.TabIndex = 17;
            this.groupBox2.TabStop = false;
            // 
            // lblPeriodoLibro
            // 
            this.lblPeriodoLibro.AutoSize = true;
            this.lblPeriodoLibro.Location = new System.Drawing.Point(6, 18);
            this.lblPeriodoLibro.Name = "lblPeriodoLibro";
            this.lblPeriodoLibro.Size = new System.Drawing.Size(69, 13);
            this.lblPeriodoLibro.TabIndex = 19;
            this.lblPeriodoLibro.Text = "Período Libro";
            // 
            // cboPeriodoLibro
            // 
            this.cboPeriodoLibro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboPeriodoLibro.FormattingEnabled = true;
            this.cboPeriodoLibro.Location = new System.Drawing.Point(88, 14);
            this.cboPeriodoLibro.Name = "cboPeriodoLibro";
            this.cboPeriodoLibro.Size = new System.Drawing.Size(88, 21);
            this.cboPeriodoLibro.TabIndex = 1;
            // 
            // btnGenerar
            // 
            this.btnGenerar.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.btnGenerar.Location = new System.Drawing.Point(48, 40);
            this.btnGenerar.Name = "btnGenerar";
            this.btnGenerar.Size = new System.Drawing.Size(130, 37);
            this.btnGenerar.TabIndex = 17;
            this.btnGenerar.Text = "Generar Documentos";
            this.btnGenerar.UseVisualStyleBackColor = true;
            this.btnGenerar.Click += new System.EventHandler(this.btnGenerar_Click_1);
            // 
            // label4
            // 
            this.label4.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(625, 149);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(112, 13);
            this.label4.TabIndex = 18;
            this.label4.Text = "Diferencia por Ajuste:";
            this.label4.Click += new System.EventHandler(this.label4_Click);
            // 
            // lblDiferenciaAjuste
            // 
            this.lblDiferenciaAjuste.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.lblDiferenciaAjuste.Location = new System.Drawing.Point(741, 149);
            this.lblDiferenciaAjuste.Name = "lblDiferenciaAjuste";
            this.lblDiferenciaAjuste.Size = new System.Drawing.Size(51, 13);
            this.lblDiferenciaAjuste.TabIndex = 19;
            this.lblDiferenciaAjuste.Text = "10.000";
            this.lblDiferenciaAjuste.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // FrmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(227, 239, 255);
            this.ClientSize = new System.Drawing.Size(816, 500);
            this.Controls.Add(this.lblDiferenciaAjuste);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.btnSeleccionarTodo);
            this.Controls.Add(this.lblDiferencia);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.uStatusBar);
            this.Controls.Add(this.lblMoneda);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.menuStrip1);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MainMenuStrip = this.menuStrip1;
            this.MinimumSize = new System.Drawing.Size(832, 514);
            this.Name = "FrmMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Importación de Compras - SII";
            this.Load += new System.EventHandler(this.FrmMain_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.tabControl1.ResumeLayout(false);
            this.tbFacturaDirecta.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.uGridFactDirecta)).EndInit();
            this.tbOrdenFactura.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.uGridOrdenFactura)).EndInit();
            this.tbOrdenFactDif.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.uGridOrdenFactDif)).EndInit();
            this.tbFacturaSnRef.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.uGridFactSnProcesar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uStatusBar)).EndInit();
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button btnDocumentoCSV;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtCSV;
        private System.Windows.Forms.Button btnProcesar;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tbFacturaDirecta;
        private Infragistics.Win.UltraWinGrid.UltraGrid uGridFactDirecta;
        private System.Windows.Forms.TabPage tbFacturaSnRef;
        private Infragistics.Win.UltraWinGrid.UltraGrid uGridFactSnProcesar;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label lblMoneda;
        private System.Windows.Forms.TabPage tbOrdenFactura;
        private Infragistics.Win.UltraWinGrid.UltraGrid uGridOrdenFactura;
        private Infragistics.Win.UltraWinGrid.UltraGrid uGridOrdenFactDif;
        private Infragistics.Win.UltraWinStatusBar.UltraStatusBar uStatusBar;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label lblDiferencia;
        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem ayudaToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem tópicoToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem acercaDeToolStripMenuItem;
        private System.Windows.Forms.Button btnSeleccionarTodo;
        private System.Windows.Forms.ProgressBar progressbar;
        private System.Windows.Forms.Label lblprogress;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Label lblPeriodoLibro;
        private System.Windows.Forms.ComboBox cboPeriodoLibro;
        private System.Windows.Forms.Button btnGenerar;
        private System.Windows.Forms.CheckBox chkFacturarSinOC;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label lblDiferenciaAjuste;
        private System.Windows.Forms.TabPage tbOrdenFactDif;
    }
}
