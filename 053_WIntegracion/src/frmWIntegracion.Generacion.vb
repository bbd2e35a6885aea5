' Generates follow-on documents from the source documents the user selects or the ones named on
' the command line, and handles the filter, grouping, help and skin controls around that process.
' Interactive generation copies the selected GrdDoctosWZ rows into a thirteen-column DataTable and
' passes it to a WIntegracionCore object together with the source and destination types.
' GeneraDoctoSiguientePanel builds the same table for one document read from the command-line
' arguments, then closes the application. The lookup buttons fill DTCTACTE and the number boxes,
' and the three grouping menu items behave as a single choice that btnGenerar_Click turns into
' ParamAgrupacion.
Imports System.ComponentModel
Imports System.IO
Imports WIntegracionCore
Imports SYSADEX
Imports SYSADEX.Framework
Imports System.Drawing


Partial Public Class frmWIntegracion
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextoGrid As New Infragistics.Win.UltraWinEditors.UltraTextEditor
    ''' <summary>
    ''' Holds the current-account rows shown in gridCtaCte. UBtnCtaCte_Click only appends to it, and
    ''' only LimpiarToolStripMenuItem_Click clears it, so picks from several lookups pile up.
    ''' </summary>
    Dim DTCTACTE As New DataTable
    ''' <summary>
    ''' Folder of the running assembly. ayuda_topico builds the help-file path relative to it.
    ''' </summary>
    Public dirActual As String = System.IO.Path.GetDirectoryName( _
System.Reflection.Assembly.GetExecutingAssembly.Location)

#Region "SUB Y FUNCIONES PARA HACER EL TOOLSTIRP CAMBIESKIN FUNCIONAL"

#End Region

#Region "Generar Documentos"

    ''' <summary>
    ''' Checks the inputs, copies each selected grid row into a table whose thirteen columns are in
    ''' the order the core expects, and refuses to generate in date mode if any selected document is
    ''' dated after the chosen date. It then configures a fresh WIntegracionCore and reloads the
    ''' grid through btnLeer_Click_1.
    ''' </summary>
    Private Sub btnGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerar.Click
        Dim Posteriores As Long
        Dim Tabla As DataTable
        Dim FechaRef As Date
        Dim i As Integer
        Dim WIntegracionCore1 As New WIntegracionCore.WIntegracionCore

        If RdProceso.Checked Then
            ' In process mode the reference date is a floor that every real document passes, so
            ' the later-date check below never blocks. The string has day and month both 01, so
            ' culture order does not change the result.
            FechaRef = "01/01/1900"
        Else
            FechaRef = DtFecha.Value
        End If

        If CmbDoctoOrigen.Text = "" Then
            MsgBox("Debe seleccionar documento origen", MsgBoxStyle.Exclamation, "Generador de Documentos siguientes")
        ElseIf CmbDoctoDestino.Text = "" Then
            MsgBox("Debe seleccionar documento destino", MsgBoxStyle.Exclamation, "Generador de Documentos siguientes")
        ElseIf IsNothing(GrdDoctosWZ.DataSource) Then
            MsgBox("Debe seleccionar documentos a generar", MsgBoxStyle.Exclamation, "Generador de Documentos siguientes")
        Else
            Tabla = New System.Data.DataTable
            Tabla.Columns.Add("TipoDocto")
            Tabla.Columns.Add("Correlativo")
            Tabla.Columns.Add("Numero")
            Tabla.Columns.Add("IDCtaCte")
            Tabla.Columns.Add("Agrupar")
            Tabla.Columns.Add("DoctoCreado")
            Tabla.Columns.Add("TipoDoctoDestino")
            Tabla.Columns.Add("NumeroDestino")
            Tabla.Columns.Add("FechaDestino")
            Tabla.Columns.Add("CorrelativoDestino")
            Tabla.Columns.Add("RefTipoDocto")
            Tabla.Columns.Add("RefCorrelativo")
            Tabla.Columns.Add("RefNumero")

            Posteriores = 0
            For i = 0 To GrdDoctosWZ.Rows.Count - 1
                If GrdDoctosWZ.Rows(i).Selected Then
                    ' Bound 12 gives thirteen slots, one for each column added above, filled by
                    ' position. Slots 5 to 9 hold the destination data and start empty.
                    Dim iRow(12) As String
                    iRow(0) = GrdDoctosWZ.Rows(i).Cells("Tipo").Text
                    iRow(1) = GrdDoctosWZ.Rows(i).Cells("Correlativo").Text
                    iRow(2) = GrdDoctosWZ.Rows(i).Cells("Numero").Text
                    iRow(3) = GrdDoctosWZ.Rows(i).Cells("IdCuentaCte").Text
                    iRow(4) = GrdDoctosWZ.Rows(i).Cells("AgruparDoctoSig").Text
                    iRow(5) = ""
                    iRow(6) = ""
                    iRow(7) = ""
                    iRow(8) = ""
                    iRow(9) = ""
                    iRow(10) = GrdDoctosWZ.Rows(i).Cells("RefTipoDocto").Text
                    iRow(11) = GrdDoctosWZ.Rows(i).Cells("RefCorrelativo").Text
                    iRow(12) = GrdDoctosWZ.Rows(i).Cells("RefNumero").Text

                    ' Counts every selected row dated after FechaRef. For example, with FechaRef
                    ' on the last day of a month, a row dated the 5th of the next month adds 1,
                    ' and in date mode that aborts the whole generation.
                    If CDate(GrdDoctosWZ.Rows(i).Cells("Fecha").Text) > FechaRef Then
                        Posteriores = Posteriores + 1
                    End If

                    Tabla.Rows.Add(iRow)
                End If
            Next

            If RdFecha.Checked Then
                If Posteriores > 0 Then
                    MsgBox("Hay " & Posteriores & " documento(s) con fecha(s) posteriores a la fecha ingresada, esto provocará inconsistencias" & vbCrLf & "Revise los filtros o cambie la fecha", MsgBoxStyle.Exclamation, "Generador de Documentos siguientes")
                    Exit Sub
                End If
            End If

            ' The grid can have a data source while no row is selected, so an empty table is
            ' caught here separately from the null check above.
            If Tabla.Rows.Count = 0 Then
                MsgBox("Debe seleccionar documentos a generar", MsgBoxStyle.Exclamation, "Generador de Documentos siguientes")
            Else
                WIntegracionCore1.EmpresaGL = EmpresaGL
                WIntegracionCore1.Usuario = Usuario
                WIntegracionCore1.ConexionGL = ConexionGL

                ' The first checked item wins. The menu handlers keep only one of them checked,
                ' and if none is checked the property keeps whatever value the core object started
                ' with.
                If MantenerAtribCtaCteToolStripMenuItem.Checked Then
                    WIntegracionCore1.ParamAgrupacion = "Atributo"
                ElseIf AgruparDocumentosToolStripMenuItem.Checked Then
                    WIntegracionCore1.ParamAgrupacion = "Agrupar"
                ElseIf SinAgruparToolStripMenuItem.Checked Then
                    WIntegracionCore1.ParamAgrupacion = "SinAgrupar"
                End If

                WIntegracionCore1.ProvLp = chkProvLP.Checked
                WIntegracionCore1.GenerarDocumentos(Tabla, CmbDoctoOrigen.Text, CmbDoctoDestino.Text, tSistema, FechaRef, RdDocumento.Checked)

                ' BDeGenerar is True only while the reload triggered by generation runs, so code
                ' that reads it can tell that reload apart from one the user asked for.
                BDeGenerar = True
                btnLeer_Click_1(sender, e)
                BDeGenerar = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' chkProvLP eligibility depends on the source and destination pair, so it is rechecked
    ''' whenever the destination changes.
    ''' </summary>
    Private Sub CmbDoctoDestino_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbDoctoDestino.SelectedIndexChanged
        RevisaTDProv()
    End Sub

    ''' <summary>
    ''' The menu items call the button handlers, so both paths go through the same validation.
    ''' </summary>
    Private Sub LeerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeerToolStripMenuItem.Click
        btnLeer_Click_1(sender, e)
    End Sub

    Private Sub GenerarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerarToolStripMenuItem.Click
        btnGenerar_Click(sender, e)
    End Sub

    Private Sub CancelarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelarToolStripMenuItem.Click
        btnCancelar_Click(sender, e)
    End Sub

#End Region

#Region "Detecta Llamada Generar Docto siguiente en Panel en R7"

    ''' <summary>
    ''' Command-line mode: argument 1 is the destination type, 2 the source type and 3 the source
    ''' correlative, while argument 0 is the program path. It looks up the document's number and
    ''' account type, generates without grouping ("N") and with the 1900 floor date, then exits. Any
    ''' exception, such as a non-numeric correlative failing CInt, is shown in a message box.
    ''' </summary>
    Private Sub GeneraDoctoSiguientePanel()

        Dim iRow(12) As String
        Dim CorrDoctoOrigen As Integer
        Dim TipoCtaCte As String

        Dim Tabla As DataTable
        Dim FechaRef As Date
        Dim WIntegracionCore1 As New WIntegracionCore.WIntegracionCore
        Dim NumDoctoOrigen As String
        Dim TipoDoctoDestino As String
        Dim TipoDoctoOrigen As String

        Try

            ' Fewer than four entries means at least the correlative is missing, because entry 0
            ' is always the executable.
            If Environment.GetCommandLineArgs.Length < 4 Then
                MsgBox("No hay parámetros suficientes para identificar el tipo documento de destino y la llave del docto de origen", MsgBoxStyle.Information, "Generar Docto Siguiente")
                Application.Exit()
                Exit Sub
            End If

            Tabla = New System.Data.DataTable
            Tabla.Columns.Add("TipoDocto")
            Tabla.Columns.Add("Correlativo")
            Tabla.Columns.Add("Numero")
            Tabla.Columns.Add("IDCtaCte")
            Tabla.Columns.Add("Agrupar")
            Tabla.Columns.Add("DoctoCreado")
            Tabla.Columns.Add("TipoDoctoDestino")
            Tabla.Columns.Add("NumeroDestino")
            Tabla.Columns.Add("FechaDestino")
            Tabla.Columns.Add("CorrelativoDestino")
            Tabla.Columns.Add("RefTipoDocto")
            Tabla.Columns.Add("RefCorrelativo")
            Tabla.Columns.Add("RefNumero")

            TipoDoctoDestino = Environment.GetCommandLineArgs.GetValue(1).ToString
            TipoDoctoOrigen = Environment.GetCommandLineArgs.GetValue(2).ToString
            CorrDoctoOrigen = CInt(Environment.GetCommandLineArgs.GetValue(3).ToString)
            FechaRef = "01/01/1900"

            WIntegracionCore1.EmpresaGL = EmpresaGL
            WIntegracionCore1.Usuario = Usuario
            WIntegracionCore1.ConexionGL = ConexionGL
            ' NumDoctoOrigen and TipoCtaCte are passed in to be filled by the core. If nothing is
            ' assigned, the String is still Nothing, which VB compares equal to "", so the check
            ' below catches it.
            WIntegracionCore1.BuscaDatosGenDoctoPanel(TipoDoctoOrigen, CorrDoctoOrigen, NumDoctoOrigen, TipoCtaCte)

            If NumDoctoOrigen = "" Then
                MsgBox("No se ha podido identificar la informacion del Documento", MsgBoxStyle.OkOnly, Nothing)
                Application.Exit()
                Exit Sub
            End If

            iRow(0) = TipoDoctoOrigen
            ' Integer values placed in the String array become text, so the correlative here and
            ' the 0 in slot 11 are stored as strings.
            iRow(1) = CorrDoctoOrigen
            iRow(2) = NumDoctoOrigen
            iRow(3) = TipoCtaCte
            iRow(4) = "N"
            iRow(5) = ""
            iRow(6) = ""
            iRow(7) = ""
            iRow(8) = ""
            iRow(9) = ""
            iRow(10) = ""
            iRow(11) = 0
            iRow(12) = ""

            Tabla.Rows.Add(iRow)

            ' The final False matches an unchecked RdDocumento in the interactive path.
            WIntegracionCore1.GenerarDocumentos(Tabla, TipoDoctoOrigen, TipoDoctoDestino, tSistema, FechaRef, False)

            Application.Exit()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Generar Docto Siguiente")
        End Try


    End Sub

#End Region

#Region "Limpiar y Actualizar Consulta al hacer clic opción siguiente de UltraExpandableGroupBox3"

    ''' <summary>
    ''' This event fires before the state changes, so Expanded True means the box is about to
    ''' collapse. In that case the documents grid moves up, and a read-only recap of the current
    ''' filters is shown in its place.
    ''' </summary>
    Private Sub UltraExpandableGroupBox3_ExpandedStateChanging(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UltraExpandableGroupBox3.ExpandedStateChanging
        Dim Lista As String
        Dim drFila As DataRow
        Dim Dtblv As DataTable
        If UltraExpandableGroupBox3.Expanded = True Then
            grDoctos.Top = 90
            grDoctos.Height = Me.Height - 180
            TxtDocOrigRec.Text = CmbDoctoOrigen.Text
            txtdocDesRec.Text = CmbDoctoDestino.Text
            txtFecDesRec.Text = dtpFDoctoDesde.Text
            txtFecHasRec.Text = dtpFDoctoHasta.Text
            txtNroDesRec.Text = txtNroDesde.Text
            txtNroHasRec.Text = txtNroHasta.Text
            Lista = ""
            ' Expects gridCtaCte to be bound to a DataTable, as UBtnCtaCte_Click leaves it.
            Dtblv = gridCtaCte.DataSource
            For Each drFila In Dtblv.Rows
                Lista = Lista & drFila("CtaCte") & ", "
            Next
            If Lista <> "" Then
                ' Removes the trailing separator. "A, B, " trims to "A, B," and Left with length
                ' minus 1 gives "A, B".
                Lista = Microsoft.VisualBasic.Left(Trim(Lista), Len(Trim(Lista)) - 1)
            End If
            txtCtaCteRec.Text = Lista

            grpFiltrosRec.Visible = True
        Else
            grDoctos.Top = 217
            grDoctos.Height = Me.Height - 310
            grpFiltrosRec.Visible = False
        End If
    End Sub

#End Region

#Region "Controles de Click en el ContexMenuStrip"

    ''' <summary>
    ''' The three grouping items act like radio buttons: clicking an unchecked one checks it and
    ''' clears the other two. Clicking the checked one changes nothing, so the choice can never be
    ''' cleared.
    ''' </summary>
    Private Sub MantenerAtribCtaCteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MantenerAtribCtaCteToolStripMenuItem.Click

        If MantenerAtribCtaCteToolStripMenuItem.Checked = False Then
            MantenerAtribCtaCteToolStripMenuItem.Checked = True
            AgruparDocumentosToolStripMenuItem.Checked = False
            SinAgruparToolStripMenuItem.Checked = False
        End If

    End Sub

    Private Sub AgruparDocumentosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgruparDocumentosToolStripMenuItem.Click
        If AgruparDocumentosToolStripMenuItem.Checked = False Then
            AgruparDocumentosToolStripMenuItem.Checked = True
            MantenerAtribCtaCteToolStripMenuItem.Checked = False
            SinAgruparToolStripMenuItem.Checked = False
        End If
    End Sub

    Private Sub SinAgruparToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SinAgruparToolStripMenuItem.Click
        If SinAgruparToolStripMenuItem.Checked = False Then
            SinAgruparToolStripMenuItem.Checked = True
            MantenerAtribCtaCteToolStripMenuItem.Checked = False
            AgruparDocumentosToolStripMenuItem.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Resets every filter and disables its inputs. The date range becomes the first of the current
    ''' month through today.
    ''' </summary>
    Private Sub LimpiarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimpiarToolStripMenuItem.Click
        CmbDoctoOrigen.Text = ""
        CmbDoctoDestino.Text = ""
        CmbDoctoDestino.Enabled = False

        TxtCtaCte.Text = ""
        DTCTACTE.Clear()
        grdCtaCte.Enabled = False
        gridCtaCte.Enabled = False

        txtNroDesde.Text = ""
        txtNroHasta.Text = ""
        grdNumeros.Enabled = False
        txtNroDesde.Enabled = False
        txtNroHasta.Enabled = False

        ' Builds text such as "01-3-" plus the year and relies on the current culture to parse it
        ' as day-month-year.
        dtpFDoctoDesde.Value = "01-" & Now.Date.Month & "-" & Now.Date.Year
        dtpFDoctoHasta.Value = Now.Date
        grdFDocto.Enabled = False
        dtpFDoctoDesde.Enabled = False
        dtpFDoctoHasta.Enabled = False

        ' Doctos may not have been created yet if no read has happened, so it is checked before
        ' use.
        If IsNothing(Doctos) = False Then
            Doctos.DtGrDoctos.Clear()
        End If
    End Sub

#End Region

    Private Sub GrdDoctosWZ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GrdDoctosWZ.KeyDown

        ' Suppressing Delete keeps a key press from removing rows of the documents grid.
        If e.KeyCode = Keys.Delete Then
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub GrdDoctosWZ_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GrdDoctosWZ.MouseDown

    End Sub

    Private Sub gridCtaCte_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles gridCtaCte.InitializeLayout


    End Sub

    Private Sub gridCtaCte_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridCtaCte.KeyDown

        If e.KeyCode = Keys.Delete Then
            If MsgBox("¿Desea eliminar la Fila?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' The user's answer is asked for here, so Delete(False) stops the grid from
                ' showing its own prompt as well. It requires an active row.
                gridCtaCte.Rows(gridCtaCte.ActiveRow.Index).Delete(False)
            End If
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub TópicoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TópicoToolStripMenuItem.Click
        ayuda_topico()
    End Sub

    Private Sub AcercaDeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcercaDeToolStripMenuItem.Click
        AcercaDe()
    End Sub
    ''' <summary>
    ''' Opens the compiled help file in the Comercial folder next to the program's folder, at a
    ''' fixed topic number.
    ''' </summary>
    Public Sub ayuda_topico()

        Dim strArchivo As String
        Dim lngTopic As Integer
        Dim lngRTN As Long

        strArchivo = dirActual & "\..\Comercial\Comercial.CHM"

        lngTopic = 165
        lngRTN = HTMLHelp_BaseCall(0, strArchivo, 15, (lngTopic))

    End Sub
    ''' <summary>
    ''' The About dialog is shown only when Get_ParametrosHelp returns True. Any exception is
    ''' swallowed, so a failure leaves the form as it was.
    ''' </summary>
    Public Sub AcercaDe()

        Dim oAcercaDe As New ObtieneVersion
        Dim _ObtieneVersion As New ObtieneVersion
        Dim nameEXE As String = ""

        Try
            nameEXE = System.Reflection.Assembly.GetExecutingAssembly.Location
            If oAcercaDe.Get_ParametrosHelp("Generador de Documentos Siguientes", _
                                            nameEXE, "Comercial", MdGeneral.ParamSeguridadERP.ApVersion) Then
                oAcercaDe.ShowDialog()
            End If
            oAcercaDe.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
#Region "Parte cambio de Skin control"

    ''' <summary>
    ''' Called from New before InitializeComponent, so oCambioFacing is attached to the form before
    ''' its controls exist.
    ''' </summary>
    Private Sub IniciarSkin()
        oCambioFacing = New SYSADEX.Framework.cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    ''' <summary>
    ''' Runs on every Paint, but the flag is cleared before the work, so each time bCambiarSkin is
    ''' set to True the skin is applied once, with a white color and an empty image path.
    ''' </summary>
    Private Sub CambioSkin()

        If bCambiarSkin = True Then

            bCambiarSkin = False
            Dim _PathImagen As String = ""
            oCambioFacing.setFacingWinForm(Color.White, _PathImagen, Nothing)
        End If

    End Sub

#End Region
    ''' <summary>
    ''' The skin framework's global settings get their license text before the skin is initialised
    ''' and before the designer controls are created.
    ''' </summary>
    Public Sub New()
        Dim p As New XtremeSkinFramework.SkinFrameworkGlobalSettingsClass
        p.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & vbCrLf & _
                     "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & vbCrLf & _
                     "VALIDATE-CODE: <VALIDATE-CODE>"

        IniciarSkin()
        InitializeComponent()
    End Sub

    Private Sub FrmMain_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        CambioSkin()
    End Sub

#Region "Control de Clic en botones de Consulta"
    ''' <summary>
    ''' Opens the multi-select account lookup filtered by company, the current document type's
    ''' account type and two status values. The second status is "B" when the ClientesBloqueados
    ''' setting is on. Each chosen account is appended to DTCTACTE and to GrupoCtaCte, and the grid
    ''' columns are then formatted.
    ''' </summary>
    Private Sub UBtnCtaCte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UBtnCtaCte.Click
        Dim clsCtrlF8 As New CtrlF8
        GrupoCtaCte = ""
        Dim drFila As DataRow
        clsCtrlF8.AddParametro("@EMPRESA", EmpresaGL)
        clsCtrlF8.AddParametro("@TIPO", MdGeneral.TipoDocumentosMG.DBTipoDoctoActual(1).TipoCtaCte)
        clsCtrlF8.AddParametro("@Vig1", "S")
        If MdGeneral.ParamgeneralMG.ClientesBloqueados = True Then
            clsCtrlF8.AddParametro("@Vig2", "B")
        Else
            clsCtrlF8.AddParametro("@Vig2", "S")
        End If
        clsCtrlF8.sConexionGL = ConexionGL
        clsCtrlF8.Tipo = "SE"
        clsCtrlF8.iIcono = Me.Icon
        Dim dRow As DataRow

        dRow = clsCtrlF8.Mostrar("POS", "CTACTES")

        If Not IsNothing(clsCtrlF8.oRowSelEspecifica) Then
            If clsCtrlF8.oRowSelEspecifica.Rows.Count <> 0 Then
                For Each drFila In clsCtrlF8.oRowSelEspecifica.Rows

                    GrupoCtaCte = GrupoCtaCte & drFila("CTACTE").ToString & "','"
                    ' Splitting on the separator produces a two-item array (account, business
                    ' name) that fills the table's columns by position.
                    Dim Fila() As String = Split(drFila("CTACTE").ToString & "####" & drFila("RAZONSOCIAL").ToString, "####")
                    DTCTACTE.Rows.Add(Fila)
                Next
                GrupoCtaCte = "'" & Mid(GrupoCtaCte, 1, Len(GrupoCtaCte) - 2)

                gridCtaCte.DataSource = DTCTACTE
            End If
        End If

        ' These column names must exist in band 0, which holds once DTCTACTE is bound. If
        ' gridCtaCte has never been bound, the lookups here can fail.
        Dim Columnas As Infragistics.Win.UltraWinGrid.ColumnsCollection
        Columnas = gridCtaCte.DisplayLayout.Bands(0).Columns

        Columnas("CtaCte").Width = 80
        Columnas("CtaCte").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
        Columnas("CtaCte").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect

        Columnas("RazonSocial").Width = 100
        Columnas("RazonSocial").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
        Columnas("RazonSocial").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect


    End Sub
    ''' <summary>
    ''' Fills txtNroDesde from a lookup of document numbers of the source type. When accounts are
    ''' listed, the lookup is narrowed to those accounts with an SQL fragment passed as a parameter.
    ''' </summary>
    Private Sub UbtnNumeroDesde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UbtnNumeroDesde.Click
        Dim clsCtrlF8 As New CtrlF8
        clsCtrlF8.AddParametro("@EMPRESA", EmpresaGL)
        clsCtrlF8.AddParametro("@TIPODOCTO", CmbDoctoOrigen.Text)
        clsCtrlF8.AddParametro("@USR", "ROOT")
        Dim i As Integer
        Dim Filtro As String = ""
        Dim dRow As DataRow
        If gridCtaCte.Rows.Count <> 0 Then

            For i = 0 To gridCtaCte.Rows.Count - 1
                ' Quotes inside account codes are doubled. O'K becomes 'O''K', so the IN list
                ' stays valid SQL.
                Filtro = Filtro + "'" + Replace(gridCtaCte.Rows(i).Cells(0).Text, "'", "''") + "',"
            Next

            ' After a completed For loop the counter equals Rows.Count, so the trailing comma is
            ' always removed. For A and B, 'A','B', becomes 'A','B'.
            If i = gridCtaCte.Rows.Count Then
                Filtro = Microsoft.VisualBasic.Left(Filtro, Filtro.Length - 1)
            End If
        End If

        ' With no accounts the parameter is empty and the lookup is not narrowed by account.
        clsCtrlF8.AddParametro("@CTACTE", IIf(Filtro = "", "", "and C.ctacte in (" + Filtro + ")"))

        clsCtrlF8.sConexionGL = ConexionGL
        clsCtrlF8.iIcono = Me.Icon
        dRow = clsCtrlF8.Mostrar("POS", "NRODOCTOS")

        If Not IsNothing(dRow) Then
            txtNroDesde.Text = dRow.Item("NUMERO")
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as UbtnNumeroDesde_Click, but the chosen number goes into txtNroHasta.
    ''' </summary>
    Private Sub UltraButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraButton1.Click

        Dim clsCtrlF8 As New CtrlF8
        clsCtrlF8.AddParametro("@EMPRESA", EmpresaGL)
        clsCtrlF8.AddParametro("@TIPODOCTO", CmbDoctoOrigen.Text)
        clsCtrlF8.AddParametro("@USR", "ROOT")
        Dim i As Integer
        Dim Filtro As String = ""
        Dim dRow As DataRow
        If gridCtaCte.Rows.Count <> 0 Then

            For i = 0 To gridCtaCte.Rows.Count - 1
                Filtro = Filtro + "'" + Replace(gridCtaCte.Rows(i).Cells(0).Text, "'", "''") + "',"
            Next

            If i = gridCtaCte.Rows.Count Then
                Filtro = Microsoft.VisualBasic.Left(Filtro, Filtro.Length - 1)
            End If
        End If

        clsCtrlF8.AddParametro("@CTACTE", IIf(Filtro = "", "", "and C.ctacte in (" + Filtro + ")"))
        clsCtrlF8.sConexionGL = ConexionGL
        clsCtrlF8.iIcono = Me.Icon
        dRow = clsCtrlF8.Mostrar("POS", "NRODOCTOS")

        If Not IsNothing(dRow) Then
            txtNroHasta.Text = dRow.Item("NUMERO")
        End If
    End Sub

#End Region
#Region "Revisa TiPos Docto Prov"
    ''' <summary>
    ''' Enables chkProvLP only when both document types are filled and TipoDocumentosMG.RevisaTDProv
    ''' accepts the pair. Otherwise the box is disabled.
    ''' </summary>
    Private Sub RevisaTDProv()
        Dim TDProv As Integer

        If CmbDoctoOrigen.Text = "" OrElse CmbDoctoDestino.Text = "" Then
            TDProv = 0
        Else
            TDProv = 1
        End If

        ' The Integer flag converts to Boolean: 0 gives False and 1 gives True.
        If TDProv Then
            chkProvLP.Enabled = MdGeneral.TipoDocumentosMG.RevisaTDProv(MdGeneral.TipoDocumentosMG, CmbDoctoOrigen.Text, CmbDoctoDestino.Text)
        Else
            chkProvLP.Enabled = False
        End If
        ' A box left ticked while it is disabled is cleared, so it is not sent with another pair.
        If Not chkProvLP.Enabled Then chkProvLP.Checked = False

    End Sub
#End Region

    ''' <summary>
    ''' While the supplier option is ticked the grouping menu cannot be changed. Because
    ''' RevisaTDProv unticks the box whenever it disables it, the menu is enabled again at that
    ''' point.
    ''' </summary>
    Private Sub chkProvLP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProvLP.CheckedChanged
        If chkProvLP.Checked = False Then
            AgrupacionToolStripMenuItem.Enabled = True
        Else
            AgrupacionToolStripMenuItem.Enabled = False
        End If
    End Sub
End Class
