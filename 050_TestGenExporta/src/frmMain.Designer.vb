Partial Class frmMain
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

    Friend WithEvents dtFechaDesde As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtFechaHasta As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnLimpiarStatus As System.Windows.Forms.Button
    Friend WithEvents lblTipoDoctoArea As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnCargarXml As System.Windows.Forms.Button
    Friend WithEvents panBrowser As System.Windows.Forms.Panel
    Friend WithEvents lblComentarioResultado As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dtFechaInforme As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblRUC As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnArchivoRutaConfiguracion As System.Windows.Forms.Button
    Friend WithEvents txtRutaArchivosConfiguracion As System.Windows.Forms.TextBox
    Friend WithEvents btnCargarConfig As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnArchivoRutaConfiguracionRespaldo As System.Windows.Forms.Button
    Friend WithEvents txtRutaRespaldoArchivosConfiguracion As System.Windows.Forms.TextBox
    Friend WithEvents btnRespaldarArchivosConfiguracion As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnEditarEspecificacion As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AyudaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtRUC As System.Windows.Forms.TextBox

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCerrar As System.Windows.Forms.Button
    Friend WithEvents btnGenerar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Parametros As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtSP As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblRazonSocialEmpresa As System.Windows.Forms.Label
    Friend WithEvents txtArchivoXml As System.Windows.Forms.TextBox
    Friend WithEvents btnAplicar As System.Windows.Forms.Button
    Friend WithEvents btnExportarDatos As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chLstAreas As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtStatusExport As System.Windows.Forms.TextBox
    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse en el Diseñador de Windows Forms.  
    'No lo modifique en el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCerrar = New System.Windows.Forms.Button
        Me.btnGenerar = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Parametros = New System.Windows.Forms.TabPage
        Me.txtRUC = New System.Windows.Forms.TextBox
        Me.lblRUC = New System.Windows.Forms.Label
        Me.dtFechaInforme = New System.Windows.Forms.DateTimePicker
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblTipoDoctoArea = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnLimpiarStatus = New System.Windows.Forms.Button
        Me.dtFechaHasta = New System.Windows.Forms.DateTimePicker
        Me.dtFechaDesde = New System.Windows.Forms.DateTimePicker
        Me.chLstAreas = New System.Windows.Forms.CheckedListBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblRazonSocialEmpresa = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtStatusExport = New System.Windows.Forms.TextBox
        Me.btnExportarDatos = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.panBrowser = New System.Windows.Forms.Panel
        Me.lblComentarioResultado = New System.Windows.Forms.Label
        Me.btnCargarXml = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtArchivoXml = New System.Windows.Forms.TextBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.btnEditarEspecificacion = New System.Windows.Forms.Button
        Me.btnAplicar = New System.Windows.Forms.Button
        Me.txtSP = New System.Windows.Forms.TextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnArchivoRutaConfiguracionRespaldo = New System.Windows.Forms.Button
        Me.txtRutaRespaldoArchivosConfiguracion = New System.Windows.Forms.TextBox
        Me.btnRespaldarArchivosConfiguracion = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnArchivoRutaConfiguracion = New System.Windows.Forms.Button
        Me.txtRutaArchivosConfiguracion = New System.Windows.Forms.TextBox
        Me.btnCargarConfig = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.AyudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TabControl1.SuspendLayout()
        Me.Parametros.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.panBrowser.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCerrar
        '
        Me.btnCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrar.BackColor = System.Drawing.SystemColors.Control
        Me.btnCerrar.Location = New System.Drawing.Point(688, 520)
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(75, 23)
        Me.btnCerrar.TabIndex = 20
        Me.btnCerrar.Text = "&Cerrar"
        Me.btnCerrar.UseVisualStyleBackColor = True
        '
        'btnGenerar
        '
        Me.btnGenerar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGenerar.BackColor = System.Drawing.SystemColors.Control
        Me.btnGenerar.Location = New System.Drawing.Point(568, 16)
        Me.btnGenerar.Name = "btnGenerar"
        Me.btnGenerar.Size = New System.Drawing.Size(75, 23)
        Me.btnGenerar.TabIndex = 10
        Me.btnGenerar.Text = "&Generar"
        Me.btnGenerar.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(13, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Fecha Desde:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(341, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Fecha Hasta:"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.Parametros)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(8, 24)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(752, 480)
        Me.TabControl1.TabIndex = 12
        '
        'Parametros
        '
        Me.Parametros.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Parametros.Controls.Add(Me.txtRUC)
        Me.Parametros.Controls.Add(Me.lblRUC)
        Me.Parametros.Controls.Add(Me.dtFechaInforme)
        Me.Parametros.Controls.Add(Me.Label9)
        Me.Parametros.Controls.Add(Me.lblTipoDoctoArea)
        Me.Parametros.Controls.Add(Me.Label6)
        Me.Parametros.Controls.Add(Me.btnLimpiarStatus)
        Me.Parametros.Controls.Add(Me.dtFechaHasta)
        Me.Parametros.Controls.Add(Me.dtFechaDesde)
        Me.Parametros.Controls.Add(Me.chLstAreas)
        Me.Parametros.Controls.Add(Me.Label3)
        Me.Parametros.Controls.Add(Me.lblRazonSocialEmpresa)
        Me.Parametros.Controls.Add(Me.Label5)
        Me.Parametros.Controls.Add(Me.Label4)
        Me.Parametros.Controls.Add(Me.txtStatusExport)
        Me.Parametros.Controls.Add(Me.btnExportarDatos)
        Me.Parametros.Controls.Add(Me.Label2)
        Me.Parametros.Controls.Add(Me.Label1)
        Me.Parametros.Location = New System.Drawing.Point(4, 22)
        Me.Parametros.Name = "Parametros"
        Me.Parametros.Size = New System.Drawing.Size(744, 454)
        Me.Parametros.TabIndex = 0
        Me.Parametros.Text = "Exportar"
        '
        'txtRUC
        '
        Me.txtRUC.Location = New System.Drawing.Point(387, 8)
        Me.txtRUC.MaxLength = 11
        Me.txtRUC.Name = "txtRUC"
        Me.txtRUC.Size = New System.Drawing.Size(107, 20)
        Me.txtRUC.TabIndex = 1
        Me.txtRUC.Visible = False
        '
        'lblRUC
        '
        Me.lblRUC.Location = New System.Drawing.Point(338, 8)
        Me.lblRUC.Name = "lblRUC"
        Me.lblRUC.Size = New System.Drawing.Size(43, 23)
        Me.lblRUC.TabIndex = 27
        Me.lblRUC.Text = "RUC:"
        Me.lblRUC.Visible = False
        '
        'dtFechaInforme
        '
        Me.dtFechaInforme.Location = New System.Drawing.Point(119, 8)
        Me.dtFechaInforme.Name = "dtFechaInforme"
        Me.dtFechaInforme.Size = New System.Drawing.Size(200, 20)
        Me.dtFechaInforme.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(13, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 23)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Fecha de Informe:"
        '
        'lblTipoDoctoArea
        '
        Me.lblTipoDoctoArea.BackColor = System.Drawing.SystemColors.Info
        Me.lblTipoDoctoArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTipoDoctoArea.Location = New System.Drawing.Point(341, 142)
        Me.lblTipoDoctoArea.Name = "lblTipoDoctoArea"
        Me.lblTipoDoctoArea.Size = New System.Drawing.Size(368, 23)
        Me.lblTipoDoctoArea.TabIndex = 24
        Me.lblTipoDoctoArea.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(341, 119)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(117, 23)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Tipo Documento Area:"
        Me.Label6.Visible = False
        '
        'btnLimpiarStatus
        '
        Me.btnLimpiarStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLimpiarStatus.BackColor = System.Drawing.SystemColors.Control
        Me.btnLimpiarStatus.Location = New System.Drawing.Point(653, 187)
        Me.btnLimpiarStatus.Name = "btnLimpiarStatus"
        Me.btnLimpiarStatus.Size = New System.Drawing.Size(75, 23)
        Me.btnLimpiarStatus.TabIndex = 7
        Me.btnLimpiarStatus.Text = "Limpiar"
        Me.btnLimpiarStatus.UseVisualStyleBackColor = True
        '
        'dtFechaHasta
        '
        Me.dtFechaHasta.Location = New System.Drawing.Point(419, 76)
        Me.dtFechaHasta.Name = "dtFechaHasta"
        Me.dtFechaHasta.Size = New System.Drawing.Size(200, 20)
        Me.dtFechaHasta.TabIndex = 3
        '
        'dtFechaDesde
        '
        Me.dtFechaDesde.Location = New System.Drawing.Point(119, 76)
        Me.dtFechaDesde.Name = "dtFechaDesde"
        Me.dtFechaDesde.Size = New System.Drawing.Size(200, 20)
        Me.dtFechaDesde.TabIndex = 2
        '
        'chLstAreas
        '
        Me.chLstAreas.Location = New System.Drawing.Point(119, 119)
        Me.chLstAreas.Name = "chLstAreas"
        Me.chLstAreas.Size = New System.Drawing.Size(200, 94)
        Me.chLstAreas.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(15, 119)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 23)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Areas Disponibles:"
        '
        'lblRazonSocialEmpresa
        '
        Me.lblRazonSocialEmpresa.BackColor = System.Drawing.SystemColors.Info
        Me.lblRazonSocialEmpresa.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRazonSocialEmpresa.Location = New System.Drawing.Point(119, 44)
        Me.lblRazonSocialEmpresa.Name = "lblRazonSocialEmpresa"
        Me.lblRazonSocialEmpresa.Size = New System.Drawing.Size(368, 23)
        Me.lblRazonSocialEmpresa.TabIndex = 16
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(13, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 23)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Empresa:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 219)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 23)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Status:"
        '
        'txtStatusExport
        '
        Me.txtStatusExport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStatusExport.BackColor = System.Drawing.SystemColors.Info
        Me.txtStatusExport.Location = New System.Drawing.Point(16, 248)
        Me.txtStatusExport.Multiline = True
        Me.txtStatusExport.Name = "txtStatusExport"
        Me.txtStatusExport.Size = New System.Drawing.Size(712, 192)
        Me.txtStatusExport.TabIndex = 12
        '
        'btnExportarDatos
        '
        Me.btnExportarDatos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportarDatos.BackColor = System.Drawing.SystemColors.Control
        Me.btnExportarDatos.Location = New System.Drawing.Point(656, 8)
        Me.btnExportarDatos.Name = "btnExportarDatos"
        Me.btnExportarDatos.Size = New System.Drawing.Size(75, 23)
        Me.btnExportarDatos.TabIndex = 6
        Me.btnExportarDatos.Text = "Exportar"
        Me.btnExportarDatos.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.panBrowser)
        Me.TabPage2.Controls.Add(Me.btnCargarXml)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.txtArchivoXml)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(744, 454)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Ver Datos"
        '
        'panBrowser
        '
        Me.panBrowser.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panBrowser.Controls.Add(Me.lblComentarioResultado)
        Me.panBrowser.Location = New System.Drawing.Point(16, 64)
        Me.panBrowser.Name = "panBrowser"
        Me.panBrowser.Size = New System.Drawing.Size(714, 374)
        Me.panBrowser.TabIndex = 24
        '
        'lblComentarioResultado
        '
        Me.lblComentarioResultado.AutoSize = True
        Me.lblComentarioResultado.Location = New System.Drawing.Point(13, 28)
        Me.lblComentarioResultado.Name = "lblComentarioResultado"
        Me.lblComentarioResultado.Size = New System.Drawing.Size(492, 13)
        Me.lblComentarioResultado.TabIndex = 0
        Me.lblComentarioResultado.Text = "La visualización del archivo se realiza con el programa predeterminado (normalmen" & _
            "te 'Internet Explorer')"
        '
        'btnCargarXml
        '
        Me.btnCargarXml.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCargarXml.BackColor = System.Drawing.SystemColors.Control
        Me.btnCargarXml.Location = New System.Drawing.Point(470, 35)
        Me.btnCargarXml.Name = "btnCargarXml"
        Me.btnCargarXml.Size = New System.Drawing.Size(75, 23)
        Me.btnCargarXml.TabIndex = 9
        Me.btnCargarXml.Text = "&Ver"
        Me.btnCargarXml.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(13, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(113, 23)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Archivo generado(s):"
        '
        'txtArchivoXml
        '
        Me.txtArchivoXml.Enabled = False
        Me.txtArchivoXml.Location = New System.Drawing.Point(16, 35)
        Me.txtArchivoXml.Name = "txtArchivoXml"
        Me.txtArchivoXml.Size = New System.Drawing.Size(448, 20)
        Me.txtArchivoXml.TabIndex = 8
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.btnEditarEspecificacion)
        Me.TabPage1.Controls.Add(Me.btnAplicar)
        Me.TabPage1.Controls.Add(Me.txtSP)
        Me.TabPage1.Controls.Add(Me.btnGenerar)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(744, 454)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Store Procedure"
        '
        'btnEditarEspecificacion
        '
        Me.btnEditarEspecificacion.BackColor = System.Drawing.SystemColors.Control
        Me.btnEditarEspecificacion.Location = New System.Drawing.Point(16, 16)
        Me.btnEditarEspecificacion.Name = "btnEditarEspecificacion"
        Me.btnEditarEspecificacion.Size = New System.Drawing.Size(135, 23)
        Me.btnEditarEspecificacion.TabIndex = 13
        Me.btnEditarEspecificacion.Text = "&Editar Especificación"
        Me.btnEditarEspecificacion.UseVisualStyleBackColor = True
        '
        'btnAplicar
        '
        Me.btnAplicar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAplicar.BackColor = System.Drawing.SystemColors.Control
        Me.btnAplicar.Location = New System.Drawing.Point(664, 16)
        Me.btnAplicar.Name = "btnAplicar"
        Me.btnAplicar.Size = New System.Drawing.Size(75, 23)
        Me.btnAplicar.TabIndex = 11
        Me.btnAplicar.Text = "&Aplicar"
        Me.btnAplicar.UseVisualStyleBackColor = True
        '
        'txtSP
        '
        Me.txtSP.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSP.Location = New System.Drawing.Point(16, 48)
        Me.txtSP.Multiline = True
        Me.txtSP.Name = "txtSP"
        Me.txtSP.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSP.Size = New System.Drawing.Size(720, 384)
        Me.txtSP.TabIndex = 12
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.Label11)
        Me.TabPage3.Controls.Add(Me.btnArchivoRutaConfiguracionRespaldo)
        Me.TabPage3.Controls.Add(Me.txtRutaRespaldoArchivosConfiguracion)
        Me.TabPage3.Controls.Add(Me.btnRespaldarArchivosConfiguracion)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.btnArchivoRutaConfiguracion)
        Me.TabPage3.Controls.Add(Me.txtRutaArchivosConfiguracion)
        Me.TabPage3.Controls.Add(Me.btnCargarConfig)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(744, 454)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Configuración"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(22, 161)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(258, 23)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Ruta de archivos de Respaldo de Configuración:"
        '
        'btnArchivoRutaConfiguracionRespaldo
        '
        Me.btnArchivoRutaConfiguracionRespaldo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnArchivoRutaConfiguracionRespaldo.BackColor = System.Drawing.SystemColors.Control
        Me.btnArchivoRutaConfiguracionRespaldo.Location = New System.Drawing.Point(479, 200)
        Me.btnArchivoRutaConfiguracionRespaldo.Name = "btnArchivoRutaConfiguracionRespaldo"
        Me.btnArchivoRutaConfiguracionRespaldo.Size = New System.Drawing.Size(34, 23)
        Me.btnArchivoRutaConfiguracionRespaldo.TabIndex = 17
        Me.btnArchivoRutaConfiguracionRespaldo.Text = "?"
        Me.btnArchivoRutaConfiguracionRespaldo.UseVisualStyleBackColor = True
        '
        'txtRutaRespaldoArchivosConfiguracion
        '
        Me.txtRutaRespaldoArchivosConfiguracion.Location = New System.Drawing.Point(25, 200)
        Me.txtRutaRespaldoArchivosConfiguracion.Name = "txtRutaRespaldoArchivosConfiguracion"
        Me.txtRutaRespaldoArchivosConfiguracion.Size = New System.Drawing.Size(448, 20)
        Me.txtRutaRespaldoArchivosConfiguracion.TabIndex = 16
        Me.txtRutaRespaldoArchivosConfiguracion.Text = ".\RespaldoConfiguracion"
        '
        'btnRespaldarArchivosConfiguracion
        '
        Me.btnRespaldarArchivosConfiguracion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRespaldarArchivosConfiguracion.BackColor = System.Drawing.SystemColors.Control
        Me.btnRespaldarArchivosConfiguracion.Location = New System.Drawing.Point(479, 238)
        Me.btnRespaldarArchivosConfiguracion.Name = "btnRespaldarArchivosConfiguracion"
        Me.btnRespaldarArchivosConfiguracion.Size = New System.Drawing.Size(83, 23)
        Me.btnRespaldarArchivosConfiguracion.TabIndex = 18
        Me.btnRespaldarArchivosConfiguracion.Text = "R&espaldar"
        Me.btnRespaldarArchivosConfiguracion.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(22, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(185, 23)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "Ruta de archivos de configuración:"
        '
        'btnArchivoRutaConfiguracion
        '
        Me.btnArchivoRutaConfiguracion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnArchivoRutaConfiguracion.BackColor = System.Drawing.SystemColors.Control
        Me.btnArchivoRutaConfiguracion.Location = New System.Drawing.Point(479, 64)
        Me.btnArchivoRutaConfiguracion.Name = "btnArchivoRutaConfiguracion"
        Me.btnArchivoRutaConfiguracion.Size = New System.Drawing.Size(34, 23)
        Me.btnArchivoRutaConfiguracion.TabIndex = 14
        Me.btnArchivoRutaConfiguracion.Text = "?"
        Me.btnArchivoRutaConfiguracion.UseVisualStyleBackColor = True
        '
        'txtRutaArchivosConfiguracion
        '
        Me.txtRutaArchivosConfiguracion.Location = New System.Drawing.Point(25, 64)
        Me.txtRutaArchivosConfiguracion.Name = "txtRutaArchivosConfiguracion"
        Me.txtRutaArchivosConfiguracion.Size = New System.Drawing.Size(448, 20)
        Me.txtRutaArchivosConfiguracion.TabIndex = 13
        Me.txtRutaArchivosConfiguracion.Text = ".\Configuracion"
        '
        'btnCargarConfig
        '
        Me.btnCargarConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCargarConfig.BackColor = System.Drawing.SystemColors.Control
        Me.btnCargarConfig.Location = New System.Drawing.Point(479, 102)
        Me.btnCargarConfig.Name = "btnCargarConfig"
        Me.btnCargarConfig.Size = New System.Drawing.Size(83, 23)
        Me.btnCargarConfig.TabIndex = 15
        Me.btnCargarConfig.Text = "&Reconfigurar"
        Me.btnCargarConfig.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AyudaToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(768, 24)
        Me.MenuStrip1.TabIndex = 21
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AyudaToolStripMenuItem
        '
        Me.AyudaToolStripMenuItem.Name = "AyudaToolStripMenuItem"
        Me.AyudaToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.AyudaToolStripMenuItem.Text = "Ayuda"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(768, 550)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnCerrar)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "Exportador Anexo Transaccional - Raltaren ERP"
        Me.TabControl1.ResumeLayout(False)
        Me.Parametros.ResumeLayout(False)
        Me.Parametros.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.panBrowser.ResumeLayout(False)
        Me.panBrowser.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
