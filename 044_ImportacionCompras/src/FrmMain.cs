/*
 * Loads the session, currency and book periods when the form opens, then imports a
 * semicolon-separated CSV of purchase documents and shows the results in four tab grids. Leer
 * reads the file into a 27-column DataTable and hands it to DocumentoBC.ProcesaDocumentoCSV, which
 * returns several DataSets; four of them are bound to the grids, and ModificaTablas then formats
 * the columns of that bound data. The user ticks rows and presses Generar Documentos, which runs
 * GenerarDocumentos on the active tab only and then calls Leer again to reload. sConn, sEmpresa
 * and sUsuario are set in FrmMain_Load, and every later database call depends on them. sRuta is
 * also set there and locates the external integrator executable, the help file and the Comunes
 * launcher. The AfterCellUpdate handlers share the RevisaFilaAnterior flag so that their own
 * corrective writes do not re-enter the checks.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Configuration;
using Infragistics.Win.UltraWinGrid;
using ComunesBC;
using welreLix;
using Infragistics.Win;
using Microsoft.Win32;
using System.Diagnostics;
using Importacion_Compras.Properties;
using ComercialBC;


#region Codigo Chequeado
namespace Importacion_Compras
{
    public partial class FrmMain : Form
    {
        /// <summary>
        /// Holds the file dialog. A new instance replaces it on every click of the "?" button, so
        /// nothing carries over from one selection to the next.
        /// </summary>
        OpenFileDialog oFileDialog;
        //Conexion Raltaren
        string sConn;
        /// <summary>
        /// Company code taken from the security parameters. It is passed to every Gen_TabCodBC and
        /// DocumentoBC built in this form and is written into the parameter string that
        /// LevantarIngDocto sends to the document launcher.
        /// </summary>
        string sEmpresa;
        /// <summary>
        /// User code from the same source. It is passed to DocumentoBC both when loading the CSV
        /// and when generating documents.
        /// </summary>
        string sUsuario;
        /// <summary>
        /// Currency code returned by BuscaMoneda. It is shown in lblMoneda, and ModificaTablas
        /// reads it back from that label's text to build column headers such as "Monto (X)".
        /// </summary>
        string sMoneda;
        /// <summary>
        /// Number of decimals for the system currency. FrmMain_Load uses it to build the display
        /// format of the two difference labels.
        /// </summary>
        int iDecimales;
        /// <summary>
        /// Tolerances filled by BuscaMoneda at load and shown, formatted, in lblDiferencia and
        /// lblDiferenciaAjuste. They are not reloaded after startup.
        /// </summary>
        public double dDiferenciaIngresoParidad;
        public double dDiferenciaIngresoAjuste;
        #region Inicio

        /// <summary>
        /// Re-entrancy guard for the AfterCellUpdate handlers. While a handler writes OriginalValue
        /// back into a cell, that write raises AfterCellUpdate again, and the flag makes the nested
        /// call skip all checks. It starts false.
        /// </summary>
        bool RevisaFilaAnterior;
        /// <summary>
        /// Base folder chosen in FrmMain_Load. GenerarDocumentos, LevantarIngDocto and the help
        /// menu all build their paths from it.
        /// </summary>
        string sRuta;
        #endregion
        
        //Parametros Raltaren
        ElvavelParamSeguridadERP ParamSeguridadERP;
        /// <summary>
        /// Worker whose progress events drive progressbar and lblprogress. Leer passes it by
        /// reference into ProcesaDocumentoCSV together with the other inputs.
        /// </summary>
        BackgroundWorker bg;
        /// <summary>
        /// Book periods returned by GetPeriodosComercial. Their order is the order shown in
        /// cboPeriodoLibro, and the first entry becomes the default selection.
        /// </summary>
        List<string> listPeriodos;
        /// <summary>
        /// Builds the designer controls first and then wires the worker's three events.
        /// WorkerReportsProgress must be true, or any ReportProgress call on this worker throws
        /// InvalidOperationException.
        /// </summary>
        public FrmMain()
        {
            

            InitializeComponent();
            bg = new BackgroundWorker();
            bg.DoWork += Bg_DoWork;
            bg.ProgressChanged += Bg_ProgressChanged;
            bg.RunWorkerCompleted += Bg_RunWorkerCompleted;
            bg.WorkerReportsProgress =true;
        }

        /// <summary>
        /// Runs when the worker finishes. It restores the default cursor and tells the user the
        /// import is complete.
        /// </summary>
        private void Bg_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
                Cursor.Current = Cursors.Default;
                MessageBox.Show("Importación completa", "Importación de Compras", MessageBoxButtons.OK,
                                MessageBoxIcon.Information);
        }

        /// <summary>
        /// Each report advances the bar by exactly one step and shows the report's UserState text.
        /// Leer sets Maximum to three times the CSV line count, so a 101-line file gives a bar of
        /// 303 steps.
        /// </summary>
        private void Bg_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // The guard stops Value from ever exceeding Maximum, since ProgressBar throws
            // ArgumentOutOfRangeException for a value above Maximum. Extra reports therefore only
            // change the label text.
            if (progressbar.Value<progressbar.Maximum)
                progressbar.Value += 1; 
            lblprogress.Text = (String)e.UserState;
            lblprogress.Refresh();
                // A "Finalizado" report fills the bar completely, however many steps had been
                // reported before it.
                if (lblprogress.Text == "Finalizado")
                    progressbar.Value = progressbar.Maximum; 
            // Refresh and DoEvents repaint the label and bar at once, because these reports can
            // arrive while the UI thread is busy with the import.
            Application.DoEvents();

        }

        private void Bg_DoWork(object sender, DoWorkEventArgs e)
        {
        }

        /// <summary>
        /// Startup sequence: the security check comes first, because it supplies the connection
        /// string and company used by every lookup after it. Then come the currency and tolerances,
        /// the book periods, empty grid structures, sRuta and the status bar. If the security check
        /// fails, the form closes before any of that runs.
        /// </summary>
        private void FrmMain_Load(object sender, EventArgs e)
        {
            DataSet dataSet;

            // Any exception below is shown in a single message box, and the form stays open with
            // whatever was set up before the failure.
            try
            {

                //Asignamos los parametros de seguridad que usa Raltaren
                ParamSeguridadERP = new ElvavelParamSeguridadERP();
                // These three identifiers are set on the same object that is then passed to its
                // own CargarSeguridad call.
                ParamSeguridadERP.ApComponente = "INYECTACOMPRAVENTA";
                ParamSeguridadERP.ApVersion = "7.12";
                ParamSeguridadERP.ApSistema = "COMERCIAL";





                //Cargamos los parametros de seguridad
                if (!ParamSeguridadERP.CargarSeguridad(ParamSeguridadERP))
                {
                    //Cerramos la aplicación
                    Close();
                    // Close, Exit and return together ensure that nothing below runs without a
                    // connection string or company.
                    Application.Exit();
                    return;
                }
                //Asigno la conexion a la base de datos
                sConn = ParamSeguridadERP.BdConexionNet.ConnectionString;
                
                //Asigno en las variables globales los datos de Empresa y Usuario
                sEmpresa = ParamSeguridadERP.ApEmpresa;
                sUsuario = ParamSeguridadERP.ApUsuario;
                // One Gen_TabCodBC instance serves both the currency lookup and the period lookup.
                ComunesBC.Gen_TabCodBC oGenTabCodBC = new Gen_TabCodBC(sConn, sEmpresa);
                string sMens;

                //Buscamos la Moneda en la que se trabaja
                if (!oGenTabCodBC.BuscaMoneda(out sMoneda, out iDecimales,out dDiferenciaIngresoAjuste, out dDiferenciaIngresoParidad, out sMens))
                {
                    MessageBox.Show(sMens, "Importación de Compras", MessageBoxButtons.OK,
                                    MessageBoxIcon.Error);
                    Application.Exit();
                }

                // The first argument is fixed to true. The list returned here becomes the only
                // content of the period combo.
                if (!oGenTabCodBC.GetPeriodosComercial(true, out listPeriodos, out sMens))
                {
                    MessageBox.Show(sMens, "Importación de Compras", MessageBoxButtons.OK,
                                    MessageBoxIcon.Error);
                    Application.Exit();
                }

                // The combo is a DropDownList, so the user can choose only from these periods.
                // GenerarDocumentos later reads the chosen period from its Text.
                foreach (string sPeriodo in listPeriodos)
                    cboPeriodoLibro.Items.Add(sPeriodo);
                // Selecting index 0 needs at least one period. With an empty list this throws
                // ArgumentOutOfRangeException, which the catch below reports as a load error.
                cboPeriodoLibro.SelectedIndex = 0;
                
                lblMoneda.Text = sMoneda;
                // Builds a string of zeros for the decimal part of the format. For example,
                // iDecimales = 2 gives "00", so the format becomes "{0:#,0.00}" and 1234.5 is
                // shown as 1,234.50, with separators from the current culture.
                string sFormatoNumerico = new string('0', iDecimales);
                // With zero decimals the zero string is empty, so this branch uses "#,0" directly
                // and no decimal point appears in the pattern. For example, 1500 is shown as
                // 1,500.
                if (iDecimales == 0)
                {
                    // Whole-number display of both tolerances when the currency has no decimals.
                    lblDiferencia.Text = string.Format("{0:#,0}", dDiferenciaIngresoParidad);
                    lblDiferenciaAjuste.Text = string.Format("{0:#,0}", dDiferenciaIngresoAjuste);
                }
                
                else
                {
                    // Display with exactly iDecimales fraction digits. The value is rounded to
                    // that many places for display only.
                    lblDiferencia.Text = string.Format("{0:#,0." + sFormatoNumerico + "}", dDiferenciaIngresoParidad);
                    lblDiferenciaAjuste.Text = string.Format("{0:#,0." + sFormatoNumerico + "}", dDiferenciaIngresoAjuste);
                }

                //Recupero el DataSet para generar la tabla en la cual se insertaran los registros
                uGridFactDirecta.DataSource = GeneraTablas("CORRECTO");
                // Each grid gets an empty DataSet shaped by GeneraTablas, so the grids have
                // columns before any file is loaded. The "" shape adds the Detalle child table and
                // its relation, which the two order grids need for their second band.
                uGridOrdenFactura.DataSource = GeneraTablas("");
                uGridOrdenFactDif.DataSource = GeneraTablas("");
                uGridFactSnProcesar.DataSource = GeneraTablas("SNDETALLE");
                 // sRuta defaults to the executable's folder. The RutaComercial setting is used
                 // only when that folder is not under RaltarenERP\Comercial and the setting is
                 // non-empty.
                 sRuta = Path.GetDirectoryName(Application.ExecutablePath);
                if (!sRuta.Contains(@"RaltarenERP\Comercial"))
                {
                    if (Settings.Default.RutaComercial != "")
                    {
                        sRuta = Settings.Default.RutaComercial;
                    }
                }
                
                // Panel 0 shows status text, panel 1 the document count written by
                // DevuelveCantidadFilas, panel 2 the user and panel 3 the company name.
                uStatusBar.Panels[0].Text = "Listo";
                uStatusBar.Panels[2].Text = ParamSeguridadERP.ApUsuario;
                uStatusBar.Panels[3].Text = ParamSeguridadERP.ApNombreEmpresa;
                // The width is split into thirds and sixths. With the designer width of 816,
                // panels 0 and 3 get 272 each and panels 1 and 2 get 136 each.
                uStatusBar.Panels[0].Width = uStatusBar.Width / 3;
                uStatusBar.Panels[1].Width = (uStatusBar.Width / 3) / 2;
                uStatusBar.Panels[2].Width = (uStatusBar.Width / 3) / 2;
                uStatusBar.Panels[3].Width = uStatusBar.Width / 3;
                // These row-colouring handlers are attached at the end of loading, after the
                // initial empty DataSets are bound. They act on rows that Leer binds later.
                uGridOrdenFactura.InitializeRow += new InitializeRowEventHandler(uGridOrdenFactura_InitializeRow);
                uGridOrdenFactDif.InitializeRow += new InitializeRowEventHandler(uGridOrdenFactDif_InitializeRow);
            }
            catch (Exception ex) //Si hay un error
            {
                // Reports any load failure with the exception text. The form stays open, but
                // fields such as sConn may still be unset.
                MessageBox.Show("Ha ocurrido un error al momento de cargar la aplicación: " + Environment.NewLine + Environment.NewLine + ex.Message, "Importación de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
            }
        }

        #endregion

        #region Cargar Excel y Generar Tablas
        /// <summary>
        /// Permite abrir el cuadro de diálogo para seleccionar el CSV.
        /// </summary>
        private void btnDocumentoCSV_Click(object sender, EventArgs e)
        {
            // Failures while opening the dialog are reported and leave txtCSV unchanged.
            try
            {
                oFileDialog = new OpenFileDialog();
                // Only files with the .csv extension are listed in the dialog.
                oFileDialog.Filter = "Excel CSV|*.csv";
                
                // Reconozco que ha seleccionado una carpeta en el cuadro de diálogos y cargo en el textbox el C:\Documents and Setting\USUARIO
                if (oFileDialog.ShowDialog() == DialogResult.OK)
                {
                    // txtCSV is disabled in the designer, so this assignment is the only way it
                    // gets filled. Leer refuses to run while the text is empty.
                    txtCSV.Text = oFileDialog.FileName;

                }

            }
            catch (Exception ex) //Si hay un error
            {
                // Shows the exception text from a failed file selection.
                MessageBox.Show("Ha ocurrido un error al momento de seleccionar el archivo CSV: " + Environment.NewLine + Environment.NewLine + ex.Message, "Importación de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
            }

        }

        /// <summary>
        /// Método que genera toda la estructura de datos asociada a las tablas que va a tener el DataSet
        /// </summary>
        /// <returns>Retorna un DataSet con todas las tablas</returns>
        private DataSet GeneraTablas(string TipoTabla)
        {
            // Builds a DataSet whose layout depends on TipoTabla. "CORRECTO" gives a 17-column
            // Encabezado table. "" gives a 9-column Encabezado plus a 9-column Detalle table
            // linked by Folio. Any other value, such as "SNDETALLE", gives the 9-column Encabezado
            // alone.
            DataSet dataSet = new DataSet();

            //Tabla Encabezado

            DataColumn dtCol;

            // Declare DataTable and DataRow objects.
            DataTable table = new DataTable();
            // Both GenerarDocumentos and the Folio relation look this table up by the name
            // "Encabezado".
            table.TableName = "Encabezado";

            // Create new DataColumn, set DataType, ColumnName and add to DataTable.
            dtCol = new DataColumn();
            // First column of Encabezado: a boolean tick column with a blank caption. A column
            // added with an empty name is given a default name such as Column1 by the DataTable.
            dtCol.Caption = "";
            dtCol.ColumnName = "";
            dtCol.DataType = typeof(Boolean);
            // Add the Column to the DataColumnCollection.
            table.Columns.Add(dtCol);

            // Every other column is typed as string, including the dates and amounts. Their date
            // and number display therefore comes only from the masks and styles set in
            // ModificaTablas.
            dtCol = new DataColumn();
            dtCol.Caption = "TipoDTE";
            dtCol.ColumnName = "TipoDTE";
            dtCol.DataType = typeof(string);
            // Add the Column to the DataColumnCollection.
            table.Columns.Add(dtCol);

            dtCol = new DataColumn();
            dtCol.Caption = "Folio";
            dtCol.ColumnName = "Folio";
            dtCol.DataType = typeof(string);
            // Add the Column to the DataColumnCollection.
            table.Columns.Add(dtCol);

            dtCol = new DataColumn();
            dtCol.Caption = "Rut";
            dtCol.ColumnName = "Rut";
            dtCol.DataType = typeof(string);
            // Add the Column to the DataColumnCollection.
            table.Columns.Add(dtCol);

            dtCol = new DataColumn();
            dtCol.Caption = "RazonSocial";
            dtCol.ColumnName = "RazonSocial";
            dtCol.DataType = typeof(string);
            // Add the Column to the DataColumnCollection.
            table.Columns.Add(dtCol);

            dtCol = new DataColumn();
            dtCol.Caption = "FechaDocto";
            dtCol.ColumnName = "FechaDocto";
            dtCol.DataType = typeof(string);
            // Add the Column to the DataColumnCollection.
            table.Columns.Add(dtCol);

            dtCol = new DataColumn();
            dtCol.Caption = "Monto";
            dtCol.ColumnName = "Monto";
            dtCol.DataType = typeof(string);
            // Add the Column to the DataColumnCollection.
            table.Columns.Add(dtCol);

            dtCol = new DataColumn();
            dtCol.Caption = "Fact.Servicio";
            dtCol.ColumnName = "Fact.Servicio";
            dtCol.DataType = typeof(string);
            // Add the Column to the DataColumnCollection.
            table.Columns.Add(dtCol);
            //VISIBLE SOLO EN CORRECTO


            if (TipoTabla == "CORRECTO")
            {

                // These eight columns are added only for "CORRECTO", after Fact.Servicio and
                // before Comentario, so that table's column positions differ from the other
                // layouts.
                dtCol = new DataColumn();
                dtCol.Caption = "TipoDoctoRaltaren";
                dtCol.ColumnName = "TipoDoctoRaltaren";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "NumeroRaltaren";
                dtCol.ColumnName = "NumeroRaltaren";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "FechaDoctoRaltaren";
                dtCol.ColumnName = "FechaDoctoRaltaren";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "CtaCteRaltaren";
                dtCol.ColumnName = "CtaCteRaltaren";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "Moneda";
                dtCol.ColumnName = "Moneda";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "Paridad";
                dtCol.ColumnName = "Paridad";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table.Columns.Add(dtCol);

                //Nuevas Columnas para NC y ND

                dtCol = new DataColumn();
                // The caption and the column name differ here and in the next column. Code that
                // reads these values must use the names TipoDoctoRef and CorrelativoRef.
                dtCol.Caption = "Tipo Doc.Ref.";
                dtCol.ColumnName = "TipoDoctoRef";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "Correl.Ref.";
                dtCol.ColumnName = "CorrelativoRef";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table.Columns.Add(dtCol);
            }
            //HASTA AQUI





            dtCol = new DataColumn();
            // Comentario is added in every layout and is always the last column of Encabezado.
            dtCol.Caption = "Comentario";
            dtCol.ColumnName = "Comentario";
            dtCol.DataType = typeof(string);
            // Add the Column to the DataColumnCollection.
            table.Columns.Add(dtCol);




            // Add the new DataTable to the DataSet.
            dataSet.Tables.Add(table);

            //Solo si la tabla es de Gris entonces creamos el otro registro
            if (TipoTabla == "")
            {
                //Tabla Detalle
                DataTable table2 = new DataTable();
                // Detalle exists only in the "" layout. The two order grids rely on it to get a
                // second band.
                table2.TableName = "Detalle";

                // Detalle has its own boolean tick column. It also receives a default name, inside
                // this table.
                dtCol = new DataColumn();
                dtCol.Caption = "";
                dtCol.ColumnName = "";
                dtCol.DataType = typeof(Boolean);
                // Add the Column to the DataColumnCollection.
                table2.Columns.Add(dtCol);


                dtCol = new DataColumn();
                dtCol.Caption = "TipoDocumento";
                dtCol.ColumnName = "TipoDocumento";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table2.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "Numero";
                dtCol.ColumnName = "Numero";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table2.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "Correlativo";
                dtCol.ColumnName = "Correlativo";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table2.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "CtaCte";
                dtCol.ColumnName = "CtaCte";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table2.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "TipoCtaCte";
                dtCol.ColumnName = "TipoCtaCte";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table2.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "Monto";
                dtCol.ColumnName = "Monto";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table2.Columns.Add(dtCol);

                dtCol = new DataColumn();
                dtCol.Caption = "FechaDocto";
                dtCol.ColumnName = "FechaDocto";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table2.Columns.Add(dtCol);

                dtCol = new DataColumn();
                // Detalle.Folio is the child side of the relation added below. The relation is
                // created without constraints, so duplicate Folio values in Encabezado are allowed
                // and a Detalle row may have no matching parent.
                dtCol.Caption = "Folio";
                dtCol.ColumnName = "Folio";
                dtCol.DataType = typeof(string);
                // Add the Column to the DataColumnCollection.
                table2.Columns.Add(dtCol);

                // Add the new DataTable to the DataSet.
                dataSet.Tables.Add(table2);
            }

            // Gneeramos la relacion entre la Tabla Padre y Hija

            if (TipoTabla == "")
                dataSet.Relations.Add("Primera_Relacion", dataSet.Tables["Encabezado"].Columns["Folio"], dataSet.Tables["Detalle"].Columns["Folio"], false);
           
            // The caller binds this DataSet directly as a grid DataSource.
            return dataSet;
        }



        #endregion

        #region Lectura del Excel

        /// <summary>
        /// The "Cargar Archivo" button runs a full import through Leer. GenerarDocumentos calls
        /// Leer in the same way to reload after generating.
        /// </summary>
        private void btnProcesar_Click(object sender, EventArgs e)
        {

            Leer();
        }

        /// <summary>
        /// Leer calls this after binding new DataSets, so the formatting applies to the columns of
        /// the freshly bound data. All steps share one try block that swallows errors. A missing
        /// column key or position therefore stops the formatting of that grid and of every grid
        /// after it, without any message.
        /// </summary>
        private void ModificaTablas()
        {
            try //Captura la atención del error
            {

                #region FacturaDirecta

                //Título de Cabecera
                uGridFactDirecta.DisplayLayout.Bands[0].Columns[0].Header.Caption = "";
                // The header includes the currency code from lblMoneda, for example "Monto (X)".
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["MONTO"].Header.Caption = "Monto (" + lblMoneda.Text + ")";
                // The loop starts at 1, so column 0, the tick column, stays editable while every
                // other column becomes read-only.
                for (int i = 1; i < uGridFactDirecta.DisplayLayout.Bands[0].Columns.Count; i++)
                    uGridFactDirecta.DisplayLayout.Bands[0].Columns[i].CellActivation = Activation.ActivateOnly;
                // Columns 5 and 11 are chosen by position. They depend on the column order of the
                // DataSet returned by ProcesaDocumentoCSV, so adding or moving a column there
                // shifts which columns get the date format.
                uGridFactDirecta.DisplayLayout.Bands[0].Columns[5].Format = "dd/MM/yyyy";
                uGridFactDirecta.DisplayLayout.Bands[0].Columns[5].Style =  Infragistics.Win.UltraWinGrid.ColumnStyle.Date;
                uGridFactDirecta.DisplayLayout.Bands[0].Columns[11].Format = "dd/MM/yyyy";
                uGridFactDirecta.DisplayLayout.Bands[0].Columns[11].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date;

                // The acceptance date is formatted by key, so its format does not depend on its
                // position.
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["FECHAACEPTACION"].Format = "dd/MM/yyyy";
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["FECHAACEPTACION"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date;
               

                // IncludeLiterals makes the masked values display their literal characters, such
                // as the date separators.
                uGridFactDirecta.DisplayLayout.Bands[0].Columns[5].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridFactDirecta.DisplayLayout.Bands[0].Columns[11].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                
                //FACTURACIONLINEAS
                uGridFactDirecta.DisplayLayout.Bands[0].Columns[6].MaskInput = "{double:-10.0}";

                // This mask allows a signed value with up to 10 integer digits and 8 decimals. The
                // amount masks use 10.0, which allows no decimals.
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["Paridad"].MaskInput = "{double:-10.8}";
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["Paridad"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;




                // The amount column at position 6 and the Paridad column show their literal
                // characters when displayed.
                uGridFactDirecta.DisplayLayout.Bands[0].Columns[6].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["Paridad"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;


                // Hidden columns remain in the bound data. The double-click handler still reads
                // CORRELATIVODOCTOFLEX from this hidden column.
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["CorrelativoDoctoFlex"].Hidden = true;
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["Comentario"].Hidden = true;
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["NuevoTipoDocto"].Hidden = true;

                uGridFactDirecta.DisplayLayout.Bands[0].Columns["TipoPago"].Hidden = true;
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["Clasificacion"].Hidden = true;

                uGridFactDirecta.DisplayLayout.Bands[0].Columns["IDRelacion"].Hidden = true;
                // Fact.Servicio is hidden, but uGridFactDirecta_DoubleClick still reads it to
                // decide whether a row can open its document.
                uGridFactDirecta.DisplayLayout.Bands[0].Columns["FACT.SERVICIO"].Hidden = true;



                #endregion

                #region DocumentosNoProcesados

                // Amount header for the unprocessed-documents grid, built from the same currency
                // label.
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns["MONTO"].Header.Caption = "Monto (" + lblMoneda.Text + ")";

                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns["COMENTARIO"].Width = 400;
                // This loop starts at 0, so every column of this grid, including the first,
                // becomes read-only. Rows here cannot be ticked, and
                // tabControl1_SelectedIndexChanged hides the select-all button for this tab.
                for (int i = 0; i < uGridFactSnProcesar.DisplayLayout.Bands[0].Columns.Count; i++)
                    uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[i].CellActivation = Activation.ActivateOnly;
                // Column 4 is again chosen by position. In this grid's data the date sits one
                // position earlier than in the conciliated grid.
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[4].Format = "dd/MM/yyyy";
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[4].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date;

                

                //Reestrincciones columnas documentosnoprocesar
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[4].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[5].MaskInput = "{double:-10.0}";
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[5].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                // Positions 6 and 8 through 12 are hidden by index. Position 7 stays visible, so
                // the column order of this grid's data decides which fields the user sees.
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[6].Hidden = true;
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[8].Hidden = true;
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[9].Hidden = true;

                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[10].Hidden = true;

                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[11].Hidden = true;
                uGridFactSnProcesar.DisplayLayout.Bands[0].Columns[12].Hidden = true;
                #endregion


                //Filtros
                uGridFactSnProcesar.DisplayLayout.Override.AllowRowFiltering = DefaultableBoolean.True;
                // This grid gets a filter row, which overrides the AllowRowFiltering False set in
                // the designer.
                uGridFactSnProcesar.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;

                // These strings are set through the library's shared resource customizer. They
                // relabel the filter operators for every UltraGrid in the process, not only this
                // grid, and they are set again on every load.
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_Contains", "Contiene");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_DoesNotContain", "No contiene");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_DoesNotEndWith", "No termina con");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_DoesNotMatch", "No coincide con");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_DoesNotStartWith", "No comienza con");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_EndsWith", "Termina con");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_Equals", "=");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_GreaterThan", ">");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_GreaterThanOrEqualTo", ">=");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_LessThan", "<");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_LessThanOrEqualTo", "<=");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_Like", "Como");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_Match", "Coincida");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_NotEquals", "No igual a");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_NotLike", "No como");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDown_Operator_StartsWith", "Comienza con");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownAllItem", "(Todos);");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownBlanksItem", "(En Blanco);");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownCustomItem", "(Personalizado);");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownEquals", "Igual a");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownErrorsItem", "Erróneos");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownGreaterThan", "Mayor que");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownGreaterThanOrEqualTo", "Mayor o igual que");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownLessThan", "Menor que");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownLessThanOrEqualTo", "Menor o igual a que");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownLike", "Como");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownMatch", "Coincide expresión regular");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownNonBlanksItem", "(No En Blanco);");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownNonErrorsItem", "(No Erróneos");
                Infragistics.Win.UltraWinGrid.Resources.Customizer.SetCustomizedString("RowFilterDropDownNotEquals", "No es igual que");
                #region UltimaParte

                #region OrdenCompraFactura
            
                //2012-01-03 Para poner las filas disabled depende de la CELDA
                for (int i = 1; i < uGridOrdenFactura.DisplayLayout.Bands[0].Columns.Count; i++)
                    uGridOrdenFactura.DisplayLayout.Bands[0].Columns[i].CellActivation = Activation.ActivateOnly;

                // Right alignment for the numeric and date fields in the header band of the order
                // grid.
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["CORRELATIVO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["TOTAL"].CellAppearance.TextHAlign =  Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["FECHA"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONEDA"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;

                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["CHECK"].Header.Caption = "";
                // Header captions for band 0. The keys stay unchanged, so code must keep using
                // NUMERO, MONTOASIGNADO and the other keys.
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["NUMERO"].Header.Caption = "Numero OC";
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].Header.Caption = "Total Monto Productos";
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].Header.Caption = "Monto Pendiente x Asignar";
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONEDA"].Header.Caption = "Moneda Orden";
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["TOTAL"].Header.Caption = "Total OC (" + lblMoneda.Text + ")";

                // Amount masks with no decimals for the order total and the two hidden assigned
                // and pending amounts.
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["TOTAL"].MaskInput = "{double:-10.0}";
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["FECHA"].Format = "dd/MM/yyyy";
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["FECHA"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].MaskInput = "{double:-10.0}";
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].MaskInput = "{double:-10.0}";

                



                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["TOTAL"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["FECHA"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;


                // IDRELACION is hidden but still read by uGridOrdenFactura_AfterCellUpdate.
                // MONTOASIGNADO and MONTOPENDIENTE are formatted above even though they are hidden
                // here.
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["IDRELACION"].Hidden = true;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].Hidden = true;
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].Hidden = true;

                #endregion


                #region DetalleOrdenFactura


                // In band 1 (the detail lines) the tick column at position 0 stays editable, and
                // every other column becomes read-only.
                for (int i = 1; i < uGridOrdenFactura.DisplayLayout.Bands[1].Columns.Count; i++)
                    uGridOrdenFactura.DisplayLayout.Bands[1].Columns[i].CellActivation = Activation.ActivateOnly;

                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["MONTO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FECHADOCTO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FOLIO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FECHAACEPTACION"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["LINEA"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["TOTALFACTURA"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;

                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["CHECK"].Header.Caption = "";
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["MONTO"].Header.Caption = "Monto Lineal";
                // The caption only renames TIPODOCTOSIG for display.
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["TIPODOCTOSIG"].Header.Caption = "Tipo Docto a Generar";
                

                
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["MONTO"].MaskInput = "{double:-10.0}";

                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FECHADOCTO"].Format = "dd/MM/yyyy";
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FECHADOCTO"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date;

                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FECHAACEPTACION"].Format = "dd/MM/yyyy";
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FECHAACEPTACION"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date;


                
               

                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["TOTALFACTURA"].MaskInput = "{double:-10.0}";

                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["MONTO"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FECHADOCTO"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FECHAACEPTACION"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["TOTALFACTURA"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;

                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["RUT"].Hidden = true;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["RAZONSOCIAL"].Hidden = true;

                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["IDRELACION"].Hidden = true;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["CLASIFICACION"].Hidden = true;
                // CANTLINEAS is hidden, but uGridOrdenFactura_BeforeCellUpdate reads it as the
                // comma-separated list of line numbers that may be assigned.
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["TIPODTE"].Hidden = true;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["FACTSERVICIO"].Hidden = true;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["CANTLINEAS"].Hidden = true;
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["DIFERENCIA"].Hidden = true;
                
                #endregion


                //2012-03-21 Valor de la paridad
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["Paridad"].MaskInput = "{double:-10.8}";
                // Paridad in band 0 gets the signed 10.8 mask set just before this, shown
                // right-aligned.
                uGridOrdenFactura.DisplayLayout.Bands[0].Columns["Paridad"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                #region Inicio
                // LINEA is made editable only after the loop above has set every column in band 1
                // to ActivateOnly. Moving these lines before the loop would make the column
                // read-only again. Edits to LINEA are validated by the BeforeCellUpdate and
                // AfterCellUpdate handlers.
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["LINEA"].Width = 70;
                // AllowEdit lets the user type a line number into LINEA. Typing there is limited
                // by uGridOrdenFactura_KeyPress to digits, dots and control keys.
                uGridOrdenFactura.DisplayLayout.Bands[1].Columns["LINEA"].CellActivation = Activation.AllowEdit;
                #endregion



                #endregion
                #region OrdenCompraFacturaDiferencia

                #region HEADER

                //Todas las columnas las dejo No-Editables
                for (int i = 1; i < uGridOrdenFactDif.DisplayLayout.Bands[0].Columns.Count; i++)
                    uGridOrdenFactDif.DisplayLayout.Bands[0].Columns[i].CellActivation = Activation.ActivateOnly;
                // The difference grid repeats the order grid's header-band settings. It is
                // formatted separately because it is bound to its own DataSet.
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["CORRELATIVO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["TOTAL"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["FECHA"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONEDA"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;

                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["CHECK"].Header.Caption = "";
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["NUMERO"].Header.Caption = "Numero OC";
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].Header.Caption = "Total Monto Productos";
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].Header.Caption = "Monto Pendiente x Asignar";
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONEDA"].Header.Caption = "Moneda Orden";
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["TOTAL"].Header.Caption = "Total OC (" + lblMoneda.Text + ")";

                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["TOTAL"].MaskInput = "{double:-10.0}";
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["FECHA"].Format = "dd/MM/yyyy";
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["FECHA"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].MaskInput = "{double:-10.0}";
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].MaskInput = "{double:-10.0}";


                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["TOTAL"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["FECHA"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;


                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["IDRELACION"].Hidden = true;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOASIGNADO"].Hidden = true;
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["MONTOPENDIENTE"].Hidden = true;

                #endregion

                #region CUERPO

                // As in the order grid, the tick column of the detail band stays editable and
                // every other column becomes read-only.
                for (int i = 1; i < uGridOrdenFactDif.DisplayLayout.Bands[1].Columns.Count; i++)
                    uGridOrdenFactDif.DisplayLayout.Bands[1].Columns[i].CellActivation = Activation.ActivateOnly;

                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["MONTO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FECHADOCTO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FOLIO"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FECHAACEPTACION"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["LINEA"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["TOTALFACTURA"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;

                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["CHECK"].Header.Caption = "";
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["MONTO"].Header.Caption = "Monto Lineal";
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["TIPODOCTOSIG"].Header.Caption = "Tipo Docto a Generar";

                

                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["MONTO"].MaskInput = "{double:-10.0}";

                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FECHADOCTO"].Format = "dd/MM/yyyy";
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FECHADOCTO"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date;

                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FECHAACEPTACION"].Format = "dd/MM/yyyy";
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FECHAACEPTACION"].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Date;

                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["TOTALFACTURA"].MaskInput = "{double:-10.0}";

                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["MONTO"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FECHADOCTO"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FECHAACEPTACION"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["TOTALFACTURA"].MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;

                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["RUT"].Hidden = true;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["RAZONSOCIAL"].Hidden = true;

                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["IDRELACION"].Hidden = true;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["CLASIFICACION"].Hidden = true;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["TIPODTE"].Hidden = true;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["FACTSERVICIO"].Hidden = true;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["CANTLINEAS"].Hidden = true;
                // Unlike the order grid, this grid hides LINEA. Here a detail line is chosen by
                // ticking it, and uGridOrdenFactDif_AfterCellUpdate limits the ticks.
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["LINEA"].Hidden = true;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["DIFERENCIA"].Hidden = true;

                

                #endregion


                //2012-03-21 Valor de la paridad
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["Paridad"].MaskInput = "{double:-10.8}";
                uGridOrdenFactDif.DisplayLayout.Bands[0].Columns["Paridad"].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;

                #region inicio
                // The same width and edit settings as in the order grid are applied to LINEA,
                // although that column is hidden in this grid.
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["LINEA"].Width = 70;
                uGridOrdenFactDif.DisplayLayout.Bands[1].Columns["LINEA"].CellActivation = Activation.AllowEdit;
                #endregion


                #endregion
            }
            catch (Exception ex)
            { }//Ignoro si hay un error, es debido a que estoy actualizando el Datasource constantemente

        }

        private void btnGenerar_Click(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Generates documents only from the grid on the active tab. It first checks that the
        /// integrator executable exists under sRuta and then sends the rows to DocumentoBC. It
        /// collects its messages into one text shown in FrmMensajes, and at the end calls Leer to
        /// reload the same CSV.
        /// </summary>
        private void GenerarDocumentos()
        {
            DataSet dataSet;
            DocumentoBC comercialBc;
            FrmMensajes OMensaje;
            string strMensajeUsuario = "";
            string strMensaje = "";
            string sMens="";
            string sRutEjecutable = "";
            // Starts true, so when a grid has no rows the generation call is skipped and no error
            // text is added for that tab.
            bool bGenerado = true;
            try
            {
                // When sRuta already contains "IntegraDoctos", sRutEjecutable stays empty.
                // File.Exists returns false for an empty path, so the check below then stops the
                // method.
                if (!sRuta.Contains(@"IntegraDoctos"))
                    sRutEjecutable = sRuta + "\\IntegraDoctos.exe";
                // A missing executable ends the method before any DocumentoBC is created or any
                // row is sent.
                if(!File.Exists(sRutEjecutable))
                {
                    MessageBox.Show("La ruta indicada en el archivo .config, no ha podido encontrar la aplicación de Integrador de documentos, que se utiliza para generar los documentos, por favor revisar." , "Importación de Compras", MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation);
                    return;
                }

                // A new DocumentoBC is built for each run. Its book period is the text chosen in
                // cboPeriodoLibro.
                comercialBc = new DocumentoBC(sConn, sEmpresa, sUsuario);
                comercialBc.PeriodoLibro = cboPeriodoLibro.Text;
                
                //PARTE 1 FACTURA NORMAL

                if (tabControl1.SelectedTab.Name == "tbFacturaDirecta")
                {
                    if (uGridFactDirecta.Rows.Count > 0)
                    {
                        DataRow[] arrDrEncFilas;
                        
                        // After a load this DataSource is the DataSet returned by
                        // ProcesaDocumentoCSV. Before any load it is the empty "CORRECTO" layout
                        // from GeneraTablas.
                        dataSet = (DataSet) uGridFactDirecta.DataSource;
                        
                        // Only ticked header rows are sent. The filter compares the tick column
                        // with the text 'True', so unticked rows and rows with a null tick value
                        // are left out.
                        arrDrEncFilas = dataSet.Tables["Encabezado"].Select("check = 'True'");

                        // This heading is written only when the grid has rows, and it starts a new
                        // message text.
                        strMensaje = "************************* Proceso Documentos Conciliados ********************************" + Environment.NewLine + Environment.NewLine;
                        
                        // With no ticked rows, a note is added and GeneraFacturaDirecta is not
                        // called.
                        if (arrDrEncFilas.Count() > 0)
                        comercialBc.GeneraFacturaDirecta(arrDrEncFilas, sRutEjecutable, out sMens, out strMensajeUsuario);
                        else
                        strMensaje+= "    - No se han seleccionado filas a integrar" + Environment.NewLine + Environment.NewLine;
                    }

                    // A user-facing error takes precedence: when strMensajeUsuario is set, sMens
                    // is dropped. Otherwise a non-empty sMens is added.
                    if (strMensajeUsuario != "")
                    {
                        strMensaje += Environment.NewLine + Environment.NewLine + "Error al procesar: " + strMensajeUsuario + Environment.NewLine + Environment.NewLine;
                        sMens = "";
                    }
                    else if (sMens != "")
                    {
                        strMensaje += Environment.NewLine + Environment.NewLine + sMens + Environment.NewLine + Environment.NewLine;
                        sMens = "";
                    }
                }

                //PARTE 2
                if (tabControl1.SelectedTab.Name == "tbOrdenFactura")
                {
                    // The whole DataSet of the order grid is passed, not only the ticked rows, so
                    // GeneraFacturaxOrden decides which rows to use.
                    if (uGridOrdenFactura.Rows.Count > 0)
                        bGenerado = comercialBc.GeneraFacturaxOrden((DataSet)uGridOrdenFactura.DataSource, sRutEjecutable, out sMens, out strMensajeUsuario);
                    // The heading and the result text are added only when the call returned
                    // something in sMens.
                    if (sMens != "")
                        strMensaje += "******************* Proceso Facturas en Ordenes ***********************" + Environment.NewLine + Environment.NewLine + sMens;
                    // A run that fails returns false with its error in strMensajeUsuario.
                    if (!bGenerado && strMensajeUsuario != "")
                        strMensaje += Environment.NewLine + Environment.NewLine + "Error al procesar: " + strMensajeUsuario + Environment.NewLine + Environment.NewLine;

                }

                //PARTE 3
                if (tabControl1.SelectedTab.Name == "tbOrdenFactDif")
                {
                    // Same flow as the order tab, using the difference grid's DataSet.
                    if (uGridOrdenFactDif.Rows.Count > 0)
                        bGenerado = comercialBc.GeneraFacturaxOrden((DataSet)uGridOrdenFactDif.DataSource, sRutEjecutable, out sMens, out strMensajeUsuario);
                    if (sMens != "")
                        strMensaje += "**************** Proceso Facturas en Ordenes (Diferencias Paridad o Ajuste) ******************" + Environment.NewLine + Environment.NewLine + sMens;
                    if (!bGenerado && strMensajeUsuario != "")
                        strMensaje += Environment.NewLine + Environment.NewLine + "Error al procesar: " + strMensajeUsuario + Environment.NewLine + Environment.NewLine;
                }
                



                // The summary dialog opens only when some tab added text. An empty grid on the
                // active tab leads straight to the reload.
                if (strMensaje != "")
                {
                    OMensaje = new FrmMensajes(strMensaje);
                    OMensaje.ShowDialog();
                }
                uStatusBar.Panels[0].Text = "Listo";
                // Leer reloads from the file still named in txtCSV. It shows its own "Carga
                // Finalizada" message, so the user sees both dialogs after a successful run.
                Leer();
                uStatusBar.Panels[0].Text = "Listo";
            }
            catch (Exception ex) //Si hay un error
            {
                // On failure the status is reset and the exception text is shown. The grids are
                // not reloaded.
                uStatusBar.Panels[0].Text = "Listo";
                MessageBox.Show("Ha ocurrido un error al momento de generar los archivos: " + Environment.NewLine + Environment.NewLine + ex.Message, "Importación de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Steps, in order: check a file is chosen, read it whole, size the progress bar, check the
        /// header width, load the configuration tables, build a 27-column table from the lines,
        /// load the exempt-RUT table, call ProcesaDocumentoCSV and bind its results. Every early
        /// exit clears the status panel. Any exception ends in one message box, and the grids keep
        /// their earlier data.
        /// </summary>
        private void Leer()
        {
            try
            {
                uStatusBar.Panels[0].Text = "Cargando Documentos...";
                // DoEvents lets the status text repaint before the blocking file read.
                Application.DoEvents();
                //Validamos que se haya seleccionado un archivo a cargar
                if (txtCSV.Text == "")
                {
                    // Shown when txtCSV is empty, which is always the case until a file has been
                    // chosen with the "?" button.
                    MessageBox.Show("No ha seleccionado ningún archivo para cargar, por favor seleccione uno antes de procesar.", "Importación de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Information);
                    uStatusBar.Panels[0].Text = "";
                    Application.DoEvents();
                    return;
                }

                DataSet dataSetConfig; 
                DataTable dtRutExentos;
                Gen_TabCodBC verTablas;
                DocumentoBC comercialBc;
                DataTable dtCsv, daGridDif;
                DataSet defEncabezado, defEncabezadoDir, defEncabezadoSN, defDetalle, defEncabezadoDif;

                string strMensaje;
                string strMensajeUsuario;

                // The whole file is read into memory at once; the first line is the header and
                // every later line is one data row. An empty file makes arrLineas[0] throw, which
                // lands in the catch below as a generic load error.
                string[] arrLineas = File.ReadAllLines(txtCSV.Text);
                string[] arrDatos;
                // The first line is treated as the header, and its semicolon-separated fields
                // become the column names.
                string titulo = arrLineas[0];

                #region Barra Progreso
                // The maximum is three steps per line, header included. For example, 51 lines give
                // a maximum of 153, and each progress report adds one step.
                progressbar.Maximum = 3*arrLineas.Count();
                progressbar.Value = 0;
                #endregion
                

                #region Modificar
                //Modificar la cantidad de colunas con la exportación del Sii
                if (titulo.Split(';').Count() < 27)
                {
                    // Reached when the header has fewer than 27 semicolon-separated fields. A
                    // wider header passes, and only its first 27 fields become columns below.
                    MessageBox.Show("La cantidad de columnas (27) del archivo del S.I.I. ha cambiado en relación al desarrollo de esta aplicación, y no se podrá procesar la información.  Por favor revisar que el archivo .CSV provenga del S.I.I., o de lo contrario comunicarse con Soporte Raltaren.", "Importación de Compras", MessageBoxButtons.OK,
                                MessageBoxIcon.Warning);
                    uStatusBar.Panels[0].Text = "";
                    Application.DoEvents();
                    return;
                }
                #endregion


                // The same Gen_TabCodBC supplies both the document-type configuration and the
                // exempt-RUT table.
                verTablas = new Gen_TabCodBC(sConn, sEmpresa);

                //Revisamos las tablas genericas que no corresponden a Facturas o Software
                //Primero los de Facturas
                dataSetConfig = verTablas.TipoDoctoFactura(out strMensaje);
                // A non-empty message from the lookup is raised as an exception, so it reaches the
                // catch below and the user sees it there.
                if (strMensaje != "")
                    throw new Exception(strMensaje);
                // The tables are looked up by name. If the DataSet lacks a named table, the
                // indexer returns null and reading Rows throws, which ends in the generic error
                // message.
                if (!(dataSetConfig.Tables["IMP.COM.FACTURA"].Rows.Count > 0))
                {
                    MessageBox.Show("No se han encontrado documentos asociados para los tipos de documentos de Factura, por favor configurar la tabla genérica IMP.COM.FACTURA e indique los parámetros de documentos a utilizar.", "Importación de Compras", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    uStatusBar.Panels[0].Text = "";
                    Application.DoEvents();
                    return;
                }
                //Primero los de Servicios
                if (!(dataSetConfig.Tables["IMP.COM.SERVICIOS"].Rows.Count > 0))
                {
                    // The import stops when the IMP.COM.SERVICIOS table has no rows, just as it
                    // does for the invoice table above.
                    MessageBox.Show("No se han encontrado documentos asociados para los tipos de documentos de Factura, por favor configurar la tabla genérica IMP.COM.SERVICIOS e indique los parámetros de documentos a utilizar.", "Importación de Compras", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    uStatusBar.Panels[0].Text = "";
                    Application.DoEvents();
                    return;
                }

                // This table is optional. Without rows, an empty DataTable is passed to
                // ProcesaDocumentoCSV instead.
                if (dataSetConfig.Tables["IMP.COM.ANALISISE.OC"].Rows.Count > 0)
                    daGridDif = dataSetConfig.Tables["IMP.COM.ANALISISE.OC"];
                else
                    daGridDif = new DataTable();
                dtCsv = new DataTable();

                //Usamos este String[] para guardar los nombres de las columnas

                string[] split = titulo.Split(';');

                //Se hace un Foreach para agregar el nombre de la variable, para despues realizar el seteo en bloque.
                for (int contadorTitulo = 0; contadorTitulo < 27; contadorTitulo++)
                {
                    // Names are upper-cased and stripped of spaces, so a header "Fecha Docto"
                    // becomes the column FECHADOCTO. Two headers that become the same name after
                    // this make Columns.Add throw, which aborts the load.
                    DataColumn dtColCsv = new DataColumn();
                    dtColCsv.ColumnName = split[contadorTitulo].ToUpper().Replace(" ", "");
                    dtColCsv.Caption = split[contadorTitulo].ToUpper().Replace(" ", "");
                    dtCsv.Columns.Add(dtColCsv);
                }
                // Drops the header so that each remaining line becomes one data row.
                arrLineas = arrLineas.Skip(1).ToArray();

                //Las filas las creamos manuales
                foreach (string sDatos in arrLineas)
                {
                    // Plain Split on ';' with no quote handling. A line with fewer than 27 fields,
                    // such as a trailing blank line, makes arrDatos[i] throw, which aborts the
                    // whole import.
                    arrDatos = sDatos.Split(';');
                    DataRow drFila = dtCsv.NewRow();

                    // Only the first 27 fields of each line are copied. Any extra fields are
                    // ignored.
                    for (int i = 0; i < 27; i++)
                        drFila[i] = arrDatos[i];
                    dtCsv.Rows.Add(drFila);
                }

                // Clears the references to the raw text before the processing call, so the table
                // built above is what remains in use.
                titulo = null;
                arrDatos = null;
                arrLineas = null;
                split = null;

                dtRutExentos = new DataTable();
                // A fresh DocumentoBC for this load, with the same connection, company and user as
                // in generation.
                comercialBc = new DocumentoBC(sConn,sEmpresa, sUsuario);

                dtRutExentos = verTablas.Rutexentos(out strMensaje);
                if (strMensaje != "")
                    throw new Exception(strMensaje);
                // Passes the CSV table, the configuration, the exempt RUTs, the "Incluir Facturas
                // sin O/C" tick and the optional analysis table. The worker is passed by reference
                // for progress reporting. It returns five DataSets through out parameters, and the
                // next lines bind four of them.
                comercialBc.ProcesaDocumentoCSV(dtCsv, dataSetConfig, dtRutExentos, out strMensajeUsuario, out defEncabezadoDir, out defEncabezado, out defEncabezadoSN, out defDetalle, out defEncabezadoDif, out strMensaje, ref bg, chkFacturarSinOC.Checked, daGridDif);
                // strMensaje carries technical errors, raised here as exceptions.
                // strMensajeUsuario carries text meant for the user and is handled next.
                if (strMensaje != "")
                    throw new Exception(strMensaje);

                // A user message is shown in FrmMensajes, and the method returns before rebinding,
                // so the grids keep their previous data.
                if (strMensajeUsuario.Length > 0)
                {
                    FrmMensajes OMensaje = new FrmMensajes(strMensajeUsuario);
                    OMensaje.ShowDialog();
                    uStatusBar.Panels[0].Text = "";
                    Application.DoEvents();
                    return;
                }
                //Recupero el DataSet para generar la tabla en la cual se insertaran los registros
                uGridFactDirecta.DataSource = defEncabezadoDir;
                // The difference DataSet goes to the third tab and the detail DataSet to the order
                // tab. Both carry a second band, which ModificaTablas formats through Bands[1].
                uGridFactSnProcesar.DataSource = defEncabezadoSN;
                uGridOrdenFactura.DataSource = defDetalle;
                uGridOrdenFactDif.DataSource = defEncabezadoDif;
                // The count needs the new DataSources to be bound, and ModificaTablas needs the
                // new columns to exist. Both therefore run only after all four assignments.
                DevuelveCantidadFilas();
                ModificaTablas();
                MessageBox.Show("Carga Finalizada", "Importación de Compras", MessageBoxButtons.OK,
                           MessageBoxIcon.Information);

                uStatusBar.Panels[0].Text = "";
                // The select-all button stays disabled from the designer until the first
                // successful load.
                btnSeleccionarTodo.Enabled = true;
                Application.DoEvents();

            }
            catch (Exception ex) //Si hay un error
            {
                // Reports any exception raised during the import with its message and clears the
                // status panel.
                MessageBox.Show("Ha ocurrido un error al momento procesar el archivo CSV: " + Environment.NewLine + Environment.NewLine + ex.Message, "Importación de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
                uStatusBar.Panels[0].Text = "";
                Application.DoEvents();
            }

        }

      

        
        #endregion
        /// <summary>
        /// Funcion que recupera del total de filas que existan en alguna de las cuadriculas
        /// </summary>
        private void DevuelveCantidadFilas()
        {
            // Counts documents for the active tab. On the conciliated tab and the unprocessed tab
            // it counts the rows of the first table. On the two order tabs it counts distinct
            // (TipoDTE, Folio, RUT) triples in the second table, so one invoice spread over
            // several detail lines counts once. The result is written to status panel 1.
            int iCantidadFilas = 0;
            // The cast expects a DataSet. One is always bound from FrmMain_Load onwards.
            if (tabControl1.SelectedTab.Name == "tbFacturaDirecta")
                iCantidadFilas = ((DataSet)uGridFactDirecta.DataSource).Tables[0].Rows.Count;
            else if (tabControl1.SelectedTab.Name == "tbOrdenFactura")
            {

                // Without a second table the count stays 0.
                if (((DataSet)uGridOrdenFactura.DataSource).Tables.Count > 1)
                {
                    // Anonymous types compare by value, so Distinct merges rows whose three fields
                    // all match. For example, five detail rows covering two invoices give 2.
                    // Field<string> throws if one of these columns is missing from the table.
                    iCantidadFilas = ((DataSet)uGridOrdenFactura.DataSource).Tables[1].AsEnumerable()
    .Select(x => new
    {
        TipoDTE = x.Field<string>("TipoDTE"),
        Folio = x.Field<string>("Folio"),
        RUT = x.Field<string>("RUT")
    }).Distinct().ToList().Count();
                }
            }

            else if (tabControl1.SelectedTab.Name == "tbOrdenFactDif")
            {

                if (((DataSet)uGridOrdenFactDif.DataSource).Tables.Count > 1)
                {
                    iCantidadFilas = ((DataSet)uGridOrdenFactDif.DataSource).Tables[1].AsEnumerable()
    .Select(x => new
    {
        TipoDTE = x.Field<string>("TipoDTE"),
        Folio = x.Field<string>("Folio"),
        RUT = x.Field<string>("RUT")
    }).Distinct().ToList().Count();
                }
            }
            
            else
            {
                // Any tab not named above, which in practice is the unprocessed tab, counts its
                // first table's rows.
                if (((DataSet)uGridFactSnProcesar.DataSource).Tables.Count > 0)
                {
                    iCantidadFilas = ((DataSet)uGridFactSnProcesar.DataSource).Tables[0].Rows.Count;
                   

                }
            }
            // The plural "s" is dropped only for exactly one document: 1 gives "1 documento",
            // while 0 or 3 give "0 documentos" or "3 documentos".
            uStatusBar.Panels[1].Text = iCantidadFilas.ToString() + " documento" + (iCantidadFilas == 1 ? "" : "s");



        }
        /// <summary>
        /// Método que levanta el documento que se le pasa
        /// </summary>
        private void LevantarIngDocto(string TipoDocto, string Correlativo, string Numero, string CtaCte)
        {
            // Opens a document by starting Panel_ComunicadorDDE.exe from the Comunes folder next
            // to sRuta. The document is identified by a semicolon-separated key=value string. A
            // missing folder raises an exception, which becomes the error message below.
            try
            {
                string sRutaComunes = sRuta + @"\..\Comunes";
                if (! Directory.Exists(sRutaComunes))
                    throw new Exception("La ruta indicada: " + sRutaComunes + " no se encuentra en el Equipo.");
                string archParams2="";
                // The values are joined without escaping, so a value containing ';' or '=' changes
                // the layout of the string.
                archParams2 = "Aplicacion=INGDOCTO.EXE;Empresa=" + sEmpresa + ";TipoDocto=" + TipoDocto + ";Correlativo=" + Correlativo + ";CtaCte=" + CtaCte + ";Numero=" + Numero + ";AppAnterior=Panel_Comunicador.exe;";
                // The same parameter string is put into this process's INGDOCTODDE environment
                // variable and also passed as the command-line arguments of the process started
                // next.
                Environment.SetEnvironmentVariable("INGDOCTODDE", archParams2);
                sRutaComunes += @"\Panel_ComunicadorDDE.exe";
                Process.Start(sRutaComunes, archParams2);
            }
            catch (Exception ex) //Si hay un error
            {
                // Shows why the document could not be opened, such as a missing Comunes folder.
                MessageBox.Show("Ha ocurrido un error al momento de mostrar el documento" + Environment.NewLine + " " + ex.Message, "Importación de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
            }
        }

        #region Levantar Ingreso Documento

        /// <summary>
        /// Double-clicking a conciliated row opens its matching document, except when the row's
        /// Fact.Servicio value is "SI".
        /// </summary>
        private void uGridFactDirecta_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                if (uGridFactDirecta.Rows.Count > 0)
                {
                    // Nothing happens without an active row and an active cell, for example when
                    // the double-click lands outside the data rows.
                    if (((UltraGrid) sender).ActiveRow == null || ((UltraGrid) sender).ActiveCell == null) return;
                    UltraGridRow ugrRowPadre = ((UltraGrid) sender).ActiveRow;
                    // A DBNull value converts to "", so rows without this value are treated as not
                    // being services and do open.
                    if (ugrRowPadre.Cells["Fact.Servicio"].Value.ToString() != "SI")
                    {
                        // The four values are read from the bound columns by key, including the
                        // hidden CORRELATIVODOCTOFLEX.
                        string TipoDocto = ugrRowPadre.Cells["TIPODOCTORALTAREN"].Value.ToString();
                        string Correlativo = ugrRowPadre.Cells["CORRELATIVODOCTOFLEX"].Value.ToString();
                        string Numero = ugrRowPadre.Cells["NUMERORALTAREN"].Value.ToString();
                        string CtaCte = ugrRowPadre.Cells["CtaCteRaltaren"].Value.ToString();
                        LevantarIngDocto(TipoDocto, Correlativo, Numero, CtaCte);
                    }
                    
                }
            }
            catch (Exception ex) //Si hay un error
            {
                MessageBox.Show("Ha ocurrido un problema al momento de levantar el ingreso de documentos: " + Environment.NewLine + ex.Message, "Importacion de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
            }
        }
        #endregion

        private void uGridFactDirecta_InitializeRow(object sender, InitializeRowEventArgs e)
        {
        }

        /// <summary>
        /// Tints a row light cyan when its second column has the key CtaCte. Column keys belong to
        /// the band, so either every row of a band is tinted or none is.
        /// </summary>
        private void uGridOrdenFactura_InitializeRow(object sender, InitializeRowEventArgs e)
        {

            string keyName = e.Row.Cells[1].Column.Key;
            if (keyName == "CtaCte")
                e.Row.Appearance.BackColor = Color.LightCyan;
        
		
        
		}

        private void uGridOrdenFactDif_DoubleClick(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Opens the purchase order of the active row in the order grid, using the TIPODOCTO,
        /// CORRELATIVO, NUMERO and CTACTE values of band 0.
        /// </summary>
        private void uGridOrdenFactura_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                if (uGridOrdenFactura.Rows.Count > 0)
                {
                    if (((UltraGrid)sender).ActiveRow == null || ((UltraGrid)sender).ActiveCell == null) return;
                    UltraGridRow ugrRowPadre = ((UltraGrid)sender).ActiveRow;
                    // Rows without child bands return here. Only rows that own a detail band go on
                    // to open a document.
                    if (ugrRowPadre.ChildBands == null) return;
                        string TipoDocto = ugrRowPadre.Cells["TIPODOCTO"].Value.ToString();
                        string Correlativo = ugrRowPadre.Cells["CORRELATIVO"].Value.ToString();
                        string Numero = ugrRowPadre.Cells["NUMERO"].Value.ToString();
                        string CtaCte = ugrRowPadre.Cells["CTACTE"].Value.ToString();

                        LevantarIngDocto(TipoDocto, Correlativo, Numero, CtaCte);
                       
                }
            }
            catch (Exception ex) //Si hay un error
            {
                MessageBox.Show("Ha ocurrido un problema al momento de levantar el ingreso de documentos: " + Environment.NewLine + ex.Message, "Importacion de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
            }

        }

        /// <summary>
        /// Checks a typed line number against the active row's CANTLINEAS list and cancels the edit
        /// when the number is not listed. For example, with "1,2,5" the value 2 is accepted and 3
        /// is rejected. The match is exact text, so "02" or " 2" are rejected too.
        /// </summary>
        private void uGridOrdenFactura_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                // An empty value returns at once, so clearing a line number is always allowed.
                if (e.Cell.Text.ToString() == "") return;

                // Only cells whose resolved style is Edit are checked. The tick column and the
                // date-styled columns have other styles, so their changes pass without checks.
                if (e.Cell.StyleResolved.ToString().ToUpper() == @"EDIT")
                {
                    UltraGridRow ugrRowFactura = ((UltraGrid)sender).ActiveRow;
                    // Splitting a value without commas gives a one-element array, so a single
                    // available line still matches.
                    string[] lineasDisponibles = ugrRowFactura.Cells["CANTLINEAS"].Value.ToString().Split(',');
                    foreach (string sLinea in lineasDisponibles)
                    {
                        if (sLinea == e.Cell.Text.ToString())
                        {
                            return;
                        }


                    }

                    MessageBox.Show("La linea que esta intentando asignar: " + e.Cell.Text.ToString() + " no existe o no esta disponible, por favor indique una linea valida", "Importacion de Compras",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    // Cancelling keeps the cell's previous value after the warning.
                    e.Cancel = true;

                }

            }
            catch (Exception ex) //Si hay un error
            {
                // Shows any error raised while checking the line, for example a missing CANTLINEAS
                // column.
                MessageBox.Show("Ha ocurrido un error al asignar la linea: " + Environment.NewLine + ex.Message, "Importacion de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
            }
           
        }

        /// <summary>
        /// Blocks every typed character except digits, '.' and control keys such as Backspace. The
        /// handler covers the whole grid, so it applies to any editable cell there.
        /// </summary>
        private void uGridOrdenFactura_KeyPress(object sender, KeyPressEventArgs e)
        {
            //To make sure it is numeric only 
            if (!Char.IsControl(e.KeyChar) && !Char.IsDigit(e.KeyChar)
            && (e.KeyChar != '.'))
            {
                e.Handled = true;
            }
        }

        private void uGridOrdenFactura_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter leaves edit mode, which commits the typed value and raises the
            // BeforeCellUpdate and AfterCellUpdate handlers at once.
            if (e.KeyCode == Keys.Return)
            {
                UltraGridCell cell = uGridOrdenFactura.ActiveCell;
                if (!(cell == null))
                {
                    if (cell.IsInEditMode)
                        uGridOrdenFactura.PerformAction(UltraGridAction.ExitEditMode);
                }
            }
        }

        private void uGridOrdenFactura_AfterCellUpdate(object sender, CellEventArgs e)
        {
            
            UltraGridRow ugrRowFactura = uGridOrdenFactura.ActiveRow;

            // Skips all checks while this handler is itself restoring a value.
            if (!RevisaFilaAnterior)
            {
                // Only runs with an active row and a non-empty new value, and only for bands other
                // than Encabezado.
                if (ugrRowFactura != null)
                if (e.Cell.Value.ToString() != "")
                    if (e.Cell.Band.Key != "Encabezado")
                    {
                        DataSet ds;
                        // The active row is taken as the edited row. Its IDRelacion selects the
                        // sibling lines to compare against.
                        string IDRelacion = ugrRowFactura.Cells["IDRelacion"].Value.ToString();
                        string Numero;
                        try
                        {
                            // A row without a Numero column makes this lookup throw, and the Folio
                            // column is tried next.
                            Numero = ugrRowFactura.Cells["Numero"].Value.ToString();
                        }
                        catch
                        {
                            try
                            {
                                Numero = ugrRowFactura.Cells["Folio"].Value.ToString();
                            }
                            catch
                            {
                                // A row with neither column lets the exception leave this handler.
                                throw;
                            }
                        }
                        // Checks the DataSource's exact type before the cast.
                        if (uGridOrdenFactura.DataSource.GetType() == typeof(DataSet))
                        {
                          ds = (DataSet)uGridOrdenFactura.DataSource;
                            
                        if (ds != null)
                        {
                            if (ds.Tables["DETALLE"].Rows.Count > 0)
                            {
                                // The IDRelacion value is placed inside quotes in the filter text.
                                // A value containing an apostrophe would break the filter
                                // expression.
                                DataRow[] arrDrEncFilas = ds.Tables["DETALLE"].Select("IDRelacion = '" + IDRelacion + "'");



                                foreach (DataRow drEncFila in arrDrEncFilas)
                                { 
                                    //Cuando tienen el mismo Id pero distintos documentos se puede salir de la condición
                                    if (drEncFila["Linea"].ToString() == e.Cell.Value.ToString())
                                    {
                                        // A duplicate counts only when another document uses the
                                        // same line number. A row with the same FOLIO as Numero is
                                        // not treated as a conflict.
                                        if (drEncFila["FOLIO"].ToString() != Numero)
                                        {
                                            // Writing the old value back raises AfterCellUpdate
                                            // again. Raising the flag first makes that nested call
                                            // skip the checks, and the flag is lowered after the
                                            // write.
                                            RevisaFilaAnterior = true;
                                            MessageBox.Show("La línea indicada: " + e.Cell.Value.ToString() +
                                                            ", ya se ha asignado en otra celda, por favor revise la informacion",
                                                            "Importacion de Compras", MessageBoxButtons.OK,
                                                            MessageBoxIcon.Warning);
                                            // Restores the cell's OriginalValue, the value it had
                                            // before the rejected edit.
                                            e.Cell.Value = e.Cell.OriginalValue;
                                            RevisaFilaAnterior = false;
                                            return;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }





        }

        private void tbFacturaDirecta_Click(object sender, EventArgs e)
        {

        }

        private void uGridFactDirecta_KeyDown(object sender, EventArgs e)
        {

        }

  

        /// <summary>
        /// Opens Comercial.chm from sRuta through hh.exe at a fixed map id. The path is wrapped in
        /// quotes so that spaces in sRuta do not split the argument.
        /// </summary>
        private void tópicoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Process oProc;
            oProc = new Process();
            oProc.StartInfo.UseShellExecute = true;
            oProc.StartInfo.FileName = "hh.exe";
            oProc.StartInfo.Arguments = "-mapid 177" + " " + "\"" + sRuta + "\\Comercial.chm" + "\" ";
            oProc.StartInfo.CreateNoWindow = false;
            oProc.Start();
        }

        private void acercaDeToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }

        private void tbFacturaDirecta_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {

        }

        private void btnSeleccionarTodo_Click(object sender, EventArgs e)
        {
            try
            {
                if (tabControl1.SelectedTab.Name == "tbFacturaDirecta")
                {
                    if (uGridFactDirecta.Rows.Count > 0)
                    {
                        // Only the top-level rows are ticked here. This grid has no child band.
                        foreach (UltraGridRow ugrRowFactura in uGridFactDirecta.Rows)
                        {
                            if (btnSeleccionarTodo.Text == "Seleccionar todo")
                                ugrRowFactura.Cells["check"].Value = true;
                            else
                                ugrRowFactura.Cells["check"].Value = false;

                        }

                        // UpdateData commits the ticks to the bound DataSet, where
                        // GenerarDocumentos finds them with its "check = 'True'" filter.
                        uGridFactDirecta.UpdateData();
                    }
                    if (btnSeleccionarTodo.Text == "Seleccionar todo")
                        btnSeleccionarTodo.Text = "Deseleccionar todo";
                    else
                        btnSeleccionarTodo.Text = "Seleccionar todo";

                }
                else 
                    if (tabControl1.SelectedTab.Name == "tbOrdenFactura")
                    {
                        if (uGridOrdenFactura.Rows.Count > 0)
                        {
                            foreach (UltraGridRow ugrRowFactura in uGridOrdenFactura.Rows)
                            {
                                if (btnSeleccionarTodo.Text == "Seleccionar todo")
                                    ugrRowFactura.Cells["Check"].Value = true;
                                else
                                    ugrRowFactura.Cells["Check"].Value = false;
                                // On the order tabs each header row and every line in its first
                                // child band get the same tick. A row without child bands makes
                                // rows[0] throw, which ends in the error message below.
                                ChildBandsCollection rows = ugrRowFactura.ChildBands;

                                    foreach (UltraGridRow ugrRowDetalle in rows[0].Rows)
                                    {
                                        if (btnSeleccionarTodo.Text == "Seleccionar todo")
                                            ugrRowDetalle.Cells["check"].Value = true;
                                        else
                                            ugrRowDetalle.Cells["check"].Value = false;
                                    }
                            }

                            // Commits both levels of ticks to the bound DataSet, which
                            // GenerarDocumentos passes whole to GeneraFacturaxOrden.
                            uGridOrdenFactura.UpdateData();
                        }
                        if (btnSeleccionarTodo.Text == "Seleccionar todo")
                            btnSeleccionarTodo.Text = "Deseleccionar todo";
                        else
                            btnSeleccionarTodo.Text = "Seleccionar todo";
                    }
                    else if (tabControl1.SelectedTab.Name == "tbOrdenFactDif")
                    {
                        if (uGridOrdenFactDif.Rows.Count > 0)
                        {
                            foreach (UltraGridRow ugrRowFactura in uGridOrdenFactDif.Rows)
                            {
                                if (btnSeleccionarTodo.Text == "Seleccionar todo")
                                    ugrRowFactura.Cells["Check"].Value = true;
                                else
                                    ugrRowFactura.Cells["Check"].Value = false;
                                // Same two-level tick for the difference grid. This sets several
                                // ticked lines under one header without going through the one-tick
                                // limit that uGridOrdenFactDif_AfterCellUpdate applies to single
                                // edits.
                                ChildBandsCollection rows = ugrRowFactura.ChildBands;

                                foreach (UltraGridRow ugrRowDetalle in rows[0].Rows)
                                {
                                    if (btnSeleccionarTodo.Text == "Seleccionar todo")
                                        ugrRowDetalle.Cells["check"].Value = true;
                                    else
                                        ugrRowDetalle.Cells["check"].Value = false;
                                }
                            }

                            uGridOrdenFactDif.UpdateData();
                        }
                        if (btnSeleccionarTodo.Text == "Seleccionar todo")
                            btnSeleccionarTodo.Text = "Deseleccionar todo";
                        else
                            btnSeleccionarTodo.Text = "Seleccionar todo";
                    }
            }
            catch (Exception ex) //Si hay un error
            {
                MessageBox.Show("Ha ocurrido un problema al momento de seleccionar documentos: " + Environment.NewLine + ex.Message, "Importación de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Resets the select-all label on every tab change, while the ticks already set in the
        /// grids are kept. The button is shown only on the three tabs it can act on, and the status
        /// count is then refreshed for the new tab.
        /// </summary>
        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            btnSeleccionarTodo.Text = "Seleccionar todo";

            if (tabControl1.SelectedTab.Name == "tbFacturaDirecta" || tabControl1.SelectedTab.Name == "tbOrdenFactura" || tabControl1.SelectedTab.Name=="tbOrdenFactDif")
                btnSeleccionarTodo.Visible = true;
            else
                btnSeleccionarTodo.Visible = false;
            
            DevuelveCantidadFilas();
        }

        /// <summary>
        /// This is the handler the designer attaches to the Generar Documentos button.
        /// </summary>
        private void btnGenerar_Click_1(object sender, EventArgs e)
        {
            GenerarDocumentos();
        }

        private void chkFacturarSinOC_CheckedChanged(object sender, EventArgs e)
        {
            
        }

        private void label4_Click(object sender, EventArgs e)
        {
            
        }

        private void uGridFactDirecta_KeyDown(object sender, KeyEventArgs e)
        {
        }

        /// <summary>
        /// Enforces at most one ticked detail line per IDRelacion in the difference grid. The check
        /// runs only when a cell becomes "True", so unticking is never blocked. For example, if
        /// line A of a group is already ticked, ticking line B reverts B.
        /// </summary>
        private void uGridOrdenFactDif_AfterCellUpdate(object sender, CellEventArgs e)
        {
            // The active row is taken as the edited row. Its IDRelacion selects the group to
            // check.
            UltraGridRow ugrRowFactura = uGridOrdenFactDif.ActiveRow;

            // The same flag as in the order grid stops the value restore below from triggering
            // this check again.
            if (!RevisaFilaAnterior)
            {
                if (ugrRowFactura != null)
                    if (e.Cell.Value.ToString() == "True")
                        if (e.Cell.Band.Key != "Encabezado")
                        {
                            DataSet ds;
                            string IDRelacion = ugrRowFactura.Cells["IDRelacion"].Value.ToString();
                            string Numero;
                            try
                            {
                                // Falls back to the Folio column when the row has no Numero
                                // column, as in the order grid.
                                Numero = ugrRowFactura.Cells["Numero"].Value.ToString();
                            }
                            catch
                            {
                                try
                                {
                                    Numero = ugrRowFactura.Cells["Folio"].Value.ToString();
                                }
                                catch
                                {
                                    throw;
                                }
                            }
                            if (uGridOrdenFactDif.DataSource.GetType() == typeof(DataSet))
                            {
                                ds = (DataSet)uGridOrdenFactDif.DataSource;

                                if (ds != null)
                                {
                                    if (ds.Tables["DETALLE"].Rows.Count > 0)
                                    {
                                        // The grid commits the row's edit after this event, so the
                                        // count holds only the other rows already checked.
                                        DataRow[] arrDrEncFilas = ds.Tables["DETALLE"].Select("IDRelacion = '" + IDRelacion + "' AND CHECK = 'True'");
                                        // Any ticked sibling already in the group means this tick
                                        // breaks the one-per-group rule.
                                        if (arrDrEncFilas.Count() > 0)
                                        {
                                            RevisaFilaAnterior = true;
                                            MessageBox.Show("Sólo se puede seleccionar una fila en cada detalle, por favor revise la información",
                                                            "Importación de Compras", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                            // The tick is reverted to OriginalValue while the flag
                                            // is raised, so the nested AfterCellUpdate caused by
                                            // this write skips the check.
                                            e.Cell.Value = e.Cell.OriginalValue;
                                            RevisaFilaAnterior = false;
                                        }
                                    }
                                }
                            }
                        }
            }




        }

        /// <summary>
        /// Same band-wide tint rule as the order grid: every row of a band whose second column is
        /// CtaCte turns light cyan.
        /// </summary>
        private void uGridOrdenFactDif_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            string keyName = e.Row.Cells[1].Column.Key;
            if (keyName == "CtaCte")
                e.Row.Appearance.BackColor = Color.LightCyan;
        }

        private void uGridOrdenFactDif_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
 
        }

        private void uGridOrdenFactDif_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                UltraGridCell cell = uGridOrdenFactDif.ActiveCell;
                if (!(cell == null))
                {
                    if (cell.IsInEditMode)
                        uGridOrdenFactDif.PerformAction(UltraGridAction.ExitEditMode);
                }
            }
        }

        /// <summary>
        /// Opens the purchase order of the active header row in the difference grid. Detail rows
        /// have no child bands and return without opening anything.
        /// </summary>
        private void uGridOrdenFactDif_DoubleClick_1(object sender, EventArgs e)
        {
            try
            {
                if (uGridOrdenFactDif.Rows.Count > 0)
                {
                    if (((UltraGrid)sender).ActiveRow == null || ((UltraGrid)sender).ActiveCell == null) return;
                    UltraGridRow ugrRowPadre = ((UltraGrid)sender).ActiveRow;
                    if (ugrRowPadre.ChildBands == null) return;
                    // The keys are the same band-0 columns used by the order grid's double-click
                    // handler.
                    string TipoDocto = ugrRowPadre.Cells["TIPODOCTO"].Value.ToString();
                    string Correlativo = ugrRowPadre.Cells["CORRELATIVO"].Value.ToString();
                    string Numero = ugrRowPadre.Cells["NUMERO"].Value.ToString();
                    string CtaCte = ugrRowPadre.Cells["CTACTE"].Value.ToString();

                    LevantarIngDocto(TipoDocto, Correlativo, Numero, CtaCte);

                }
            }
            catch (Exception ex) //Si hay un error
            {
                MessageBox.Show("Ha ocurrido un problema al momento de levantar el ingreso de documentos: " + Environment.NewLine + ex.Message, "Importacion de Compras", MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Same character filter as the order grid: only digits, '.' and control keys reach the
        /// cell editor.
        /// </summary>
        private void uGridOrdenFactDif_KeyPress(object sender, KeyPressEventArgs e)
        {
            
            if (!Char.IsControl(e.KeyChar) && !Char.IsDigit(e.KeyChar)
            && (e.KeyChar != '.'))
            {
                e.Handled = true;
            }
        }


    }
}
