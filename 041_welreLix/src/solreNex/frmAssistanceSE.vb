' Runs a query through a result provider and shows the rows in a grid, using filter values typed
' into label and textbox pairs built from the provider's parameter definitions. Depending on Tipo,
' the caller gets back one grid row (F8), the first result row without any grid (BF8), or a table
' of rows that were checked and moved into a second grid (SE). Callers set Tipo and the paging
' properties, then call SetForm, then show the form, because Load runs Consultar, which reads the
' provider. CapturarParametros writes the typed values back into the provider's colParams before
' each GetResult call. Paging passes the quoted key of the last shown row as ClaveAnterior, and
' "''" means the first page. _oDs holds the last result, and the SE selection handlers take their
' table schema from it.
Imports System.Windows.Forms
Imports elvavelConfig.cConfig
Imports elvavelUtils.cUtils
Imports elvavelUtils.cGlobals
Imports elvavelUtils.cText
Imports elvavelUtils.cApplicationControlFuncs
Imports elvavelUtils.cDbUtils
Imports elvavelUtils.cApplicationEnums
Imports System.Drawing
Imports System.Data
Imports System.Data.SqlClient
Imports elvavelCommonDataAccess.cFinderFuncs
Imports SYSADEX.Framework

Namespace solreNex
Partial Public Class frmAssistanceSE
    Inherits System.Windows.Forms.Form

#Region "Local Variables"
    ''' <summary>
    ''' Overwritten by SetForm. When it is False, the invert and select-all buttons are hidden.
    ''' </summary>
    Private _IsChecks As Boolean = True
    ''' <summary>
    ''' Separator that RefreshDisplay passes to Split when it breaks up the provider's field list.
    ''' </summary>
    Private _sSep As String = ""
    ''' <summary>
    ''' Supplies colParams, colColumns, GetLstFieldNames and GetResult. Every query and layout
    ''' method reads it, so it must be set by SetForm before the form loads.
    ''' </summary>
    Private _oResProv As cCommonBase.IResultProvider
    ''' <summary>
    ''' Holds each parameter's label, added in colParams order.
    ''' </summary>
    Private _colLabels As New ArrayList
    ''' <summary>
    ''' Holds each parameter's textbox. CapturarParametros reads this list by the same index as
    ''' colParams, so the two must stay in the same order.
    ''' </summary>
    Private _colTexts As New ArrayList
    ''' <summary>
    ''' Gap in pixels added between parameter boxes after the first one.
    ''' </summary>
    Private _SepCtrParams As Integer = 2
    ''' <summary>
    ''' Mode switch that the code compares against "F8", "BF8" and "SE". It must be set before
    ''' SetForm, because SetForm and SetDisplayParams read it.
    ''' </summary>
    Private _Tipo As String = "F8"
    ''' <summary>
    ''' Set to -1 when a selection is captured and to 0 on cancel. The list Return-key handler
    ''' closes the form only while it is above 0.
    ''' </summary>
    Private _RowSelIndex As Long = -1
    Private _IsCancel As Boolean = False
    ''' <summary>
    ''' Single-row result: the active grid row in F8, or the first result row in BF8.
    ''' </summary>
    Private _oRowSel As DataRow
    ''' <summary>
    ''' SE result: an empty clone of the result table's schema, filled from the second grid by
    ''' CaptureSelection.
    ''' </summary>
    Private _oRowSelEspecifica As DataTable
    ''' <summary>
    ''' Last DataSet returned by GetResult. Its first table is the schema source for every SE
    ''' selection handler.
    ''' </summary>
    Private _oDs As DataSet = Nothing

    ''' <summary>
    ''' Page size sent to GetResult. A value of 0 or less turns off page buttons and page checks.
    ''' </summary>
    Private _Paginar As Integer
    ''' <summary>
    ''' Name of the grid column whose value in the last row becomes the key for the next page.
    ''' </summary>
    Private _ClavePagina As String
    ''' <summary>
    ''' Quoted key text sent to GetResult. The literal "''" (two apostrophes) marks a query that
    ''' starts from the first page.
    ''' </summary>
    Private _ClaveAnterior As String
    ''' <summary>
    ''' Only the value "CLARO" changes the grid highlight colours.
    ''' </summary>
    Private _EstiloGrilla As String

    ''' <summary>
    ''' When False, errors are only stored in _MsgError and no message box appears.
    ''' </summary>
    Private _MsgShowWindow As Boolean = True
    Private _MsgError As String = ""
    ''' <summary>
    ''' One delegate instance is built here and attached to every parameter box other than txtField, so they all get the
    ''' same Enter/Escape handling as txtField.
    ''' </summary>
    Private oEventHandler As New KeyPressEventHandler(AddressOf txtField_KeyPress)
    ''' <summary>
    ''' Shared by all instances of the form. Each constructor replaces it with a new one.
    ''' </summary>
    Private Shared oCambioFacing As cambioFacingCore
    ''' <summary>
    ''' Shared flag, so setFacingWinForm runs once per process: on the first paint of whichever
    ''' instance paints first.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True
#End Region

#Region "Constructors and Destructors"

    ''' <summary>
    ''' The skin settings and the skin core are set up before InitializeComponent creates the
    ''' designer controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Dim oSkinSettings As New XtremeSkinFramework.SkinFrameworkGlobalSettings
        oSkinSettings.License = "<SKIN_FRAMEWORK_LICENSE>"

        IniciarSkin()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Raised on every repaint, but CambioSkin does its work only while the shared flag is still
    ''' True.
    ''' </summary>
    Private Sub frmAssistanceSE_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        CambioSkin()
    End Sub

    Private Sub IniciarSkin()
        oCambioFacing = New cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    ''' <summary>
    ''' Clears the shared flag before applying the white facing, so later paints, including those of
    ''' later instances, skip it.
    ''' </summary>
    Private Sub CambioSkin()
        If Not bCambiarSkin Then
        Else
            bCambiarSkin = False
            oCambioFacing.setFacingWinForm(Color.White, "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Releases the selected row and empties the result set before disposing the form. oRowSel must
    ''' be read before this call.
    ''' </summary>
    Public Sub Free()
        With Me
            ._oRowSel = Nothing
            If Not _oDs Is Nothing Then
                ._oDs.Clear()
            End If
            _oDs = Nothing
            Me.Dispose()
        End With
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Cargar configuración del centro de consulta, setear las listas y ubicar el cursor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetForm(ByRef oResProv As cCommonBase.IResultProvider, Optional ByVal sCaption As String = "", Optional ByVal IsChecks As Boolean = False, Optional ByVal sSep As String = ";")
        ' Resets the parameter lists and the cancel flag so the form can be prepared again. Builds
        ' the parameter boxes last, using the Tipo already set.
        _oResProv = oResProv
        _IsChecks = IsChecks
        _sSep = sSep
        _colLabels.Clear()
        _colTexts.Clear()
        _IsCancel = False

        ' A blank or whitespace-only caption becomes "Asistencia".
        If sCaption.Trim.Length = 0 Then
            sCaption = "Asistencia"
        End If
        Me.Text = sCaption

        ' Without check mode, the bulk selection buttons are hidden. They are never shown again
        ' here.
        If Not _IsChecks Then
            Me.cmdInvSel.Visible = False
            Me.cmdSelTodo.Visible = False
        End If

        ' Only SE mode gets the right-click menu on the main grid.
        If _Tipo = "SE" Then
            Me.OpcionesBotonSecundario()
        End If

        Me.SetDisplayParams()

    End Sub

    ''' <summary>
    ''' Copies the typed parameters into the provider, fetches a page, then either refreshes the
    ''' grid or, in BF8, captures the first row directly. Any exception is caught. Its message goes
    ''' to MsgError and is shown only when MsgShowWindow is True.
    ''' </summary>
    Public Sub Consultar()
        Try
            CapturarParametros()
            _oDs = _oResProv.GetResult("", _Paginar, _ClavePagina, _ClaveAnterior)

            ' A result with no tables leaves the grid as it was and stores a message.
            If _oDs.Tables.Count = 0 Then
                _MsgError = "No se pueden recuperar datos para la consulta requerida."
                If _MsgShowWindow Then
                    MessageBox.Show(_MsgError, Me.Text)
                End If
                Exit Sub
            End If

            ' BF8 never fills the grid. It takes its row straight from the DataSet.
            If _Tipo <> "BF8" Then
                If _Paginar > 0 Then
                    ' A full page means more rows may follow, so Avanzar is enabled. For example,
                    ' with Paginar 50, getting 50 rows enables it and getting 37 rows disables it.
                    If _oDs.Tables(0).Rows.Count = _Paginar Then
                        Me.cmdAvanzar.Enabled = True
                        Me.RefreshDisplay(_oDs, _IsChecks, _sSep)
                        ' Iniciar is enabled whenever the current page was not requested from the
                        ' start, that is, when ClaveAnterior is not "''".
                        If Me.ClaveAnterior <> "''" Then
                            Me.cmdIniciar.Enabled = True
                        Else
                            Me.cmdIniciar.Enabled = False
                        End If
                    Else
                        Me.cmdAvanzar.Enabled = False
                        Me.RefreshDisplay(_oDs, _IsChecks, _sSep)
                        If Me.ClaveAnterior <> "''" Then
                            Me.cmdIniciar.Enabled = True
                        Else
                            Me.cmdIniciar.Enabled = False
                        End If
                    End If
                Else
                    ' Without paging, the page buttons keep whatever state they already had.
                    Me.RefreshDisplay(_oDs, _IsChecks, _sSep)
                End If
            Else
                CaptureSelection()
            End If

        Catch ex As Exception
            _MsgError = ex.Message
            If _MsgShowWindow Then
                MessageBox.Show(ex.Message, Me.Text)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lays out one label and textbox per parameter, left to right inside panParametros. The first
    ''' pair reuses the designer's lblFieldName and txtField, and the others are created. iAncho
    ''' accumulates the used width and sets both the panel and form widths.
    ''' </summary>
    Private Sub SetDisplayParams()

        If _oResProv.colParams Is Nothing Then Exit Sub

        Dim i, Iwas, iAncho As Integer
        Dim size As Int16
        Dim lbl As System.Windows.Forms.Label
        Dim tx As System.Windows.Forms.TextBox
        Dim oPar As New ColParamDefStruct
        Dim TextAlign As System.Drawing.ContentAlignment

        Iwas = _oResProv.colParams.Count - 1
        iAncho = 0
        For i = 0 To Iwas
            oPar = _oResProv.colParams(i)

            ' The designer pair is used while no width has been accumulated yet.
            If iAncho = 0 Then
                lbl = Me.lblFieldName
                tx = Me.txtField
            Else
                lbl = New System.Windows.Forms.Label
                tx = New System.Windows.Forms.TextBox
            End If

            With lbl
                .Visible = True
                .Top = Me.lblFieldName.Top
                .Height = Me.lblFieldName.Height
                .BackColor = Color.Transparent
                ' A positive length gives a width one pixel smaller, so a length of 120 gives 119.
                ' Otherwise the size field is used as is.
                If oPar.length > 0 Then
                    size = oPar.length - 1
                Else
                    size = oPar.size
                End If

                .Width = size

                If i >= 0 Then
                    If Me._Tipo = "SE" Then
                        If i = 0 Then .Left = Me.lblFieldName.Left + iAncho + 45 Else .Left = Me.lblFieldName.Left + iAncho
                    Else
                        If i = 0 Then .Left = Me.lblFieldName.Left + iAncho + 17 Else .Left = Me.lblFieldName.Left + iAncho
                    End If
                    ' The gap is added only after the first box. Widths of 100 and 80 give iAncho
                    ' values of 100, then 100 + 2 + 80 = 182.
                    iAncho = iAncho + IIf(iAncho = 0, 0, _SepCtrParams) + size
                End If

                ' Any alignment other than "LEFT" or "RIGHT", including an empty one, centres the
                ' label text.
                Select Case oPar.Alignment
                    Case "LEFT"
                        TextAlign = System.Drawing.ContentAlignment.BottomLeft
                    Case "RIGHT"
                        TextAlign = System.Drawing.ContentAlignment.BottomRight
                    Case Else
                        TextAlign = System.Drawing.ContentAlignment.BottomCenter
                End Select
                .TextAlign = TextAlign

                ' Puts the label behind the textboxes that share its column.
                .SendToBack()
            End With

            With tx
                .Visible = True
                .Top = Me.txtField.Top
                .Height = Me.txtField.Height
                .Width = size
                .Left = lbl.Left
            End With

            lbl.Text = oPar.Name
            ' A missing value shows as an empty box instead of failing on the assignment.
            If Not oPar.value Is Nothing Then
                tx.Text = oPar.value
            Else
                tx.Text = ""
            End If

            _colLabels.Add(lbl)
            _colTexts.Add(tx)

            ' Always true for a loop index that starts at 0. The panel width is recomputed after
            ' each pair, so the last pass decides it; 182 gives 232 outside SE.
            If i >= 0 Then
                Me.panParametros.Controls.Add(lbl)
                Me.panParametros.Controls.Add(tx)

                If Me.Tipo = "SE" Then
                    Me.panParametros.Width = iAncho + 65
                Else
                    Me.panParametros.Width = iAncho + 50
                End If
            End If

            ' txtField already gets this handler through its Handles clause. Adding it again would
            ' run Consultar twice per Return.
            If tx IsNot Me.txtField Then
                AddHandler tx.KeyPress, oEventHandler
            End If

            ' Non-visible parameters stay on screen but disabled. CapturarParametros then leaves
            ' their stored value untouched.
            tx.Enabled = oPar.Visible
            lbl.Enabled = oPar.Visible

        Next

        ' Continuing the trace, an iAncho of 182 gives a form width of 252, or 267 in SE.
        If Me.Tipo = "SE" Then
            Me.Width = iAncho + 85
        Else
            Me.Width = iAncho + 70
        End If

    End Sub

    ''' <summary>
    ''' Reads each visible parameter's textbox, trims it, and, for non-empty string parameters,
    ''' strips apostrophes and wraps the value in % wildcards. Each modified copy is written back to
    ''' colParams at the end of its loop pass, so the provider sees the new values.
    ''' </summary>
    Private Sub CapturarParametros()

        If _oResProv.colParams Is Nothing Then Exit Sub

        Dim i, _contador As Integer
        Dim tx As System.Windows.Forms.Control
        Dim oPar As New ColParamDefStruct
        Dim _txtidx As Integer
        Dim txtContWildCards As String = "%"
        Dim txtCombo As String
        Dim lIndex As Integer

        _contador = _oResProv.colParams.Count - 1
        _txtidx = 0

        For i = 0 To _contador

            oPar = _oResProv.colParams(i)
            If oPar.Visible Then
                ' Uses the same index as colParams, which relies on SetDisplayParams having added
                ' exactly one textbox per parameter.
                tx = _colTexts.Item(i)
                oPar.value = tx.Text.Trim
                _txtidx = _txtidx + 1
            End If

            ' Numeric and other non-string parameters are passed through without wildcards.
            If oPar.pType = "String" And Trim(oPar.value).Length > 0 Then
                txtCombo = (oPar.value)
                If oPar.Visible Then
                    ' Se sacan los apostrofes del texto que se ingresa en grillas
                    lIndex = txtCombo.IndexOf("'")
                    If lIndex >= 0 Then
                        oPar.value = txtCombo.Replace("'", "")
                        txtCombo = (oPar.value)
                    End If
                    ' Only a value with no % gets wrapped. For example, "O'Brien" becomes
                    ' "%OBrien%", while "ab%" typed by the user stays "ab%".
                    lIndex = txtCombo.IndexOf(txtContWildCards)
                    If lIndex < 0 Then
                        oPar.value = txtContWildCards & oPar.value & txtContWildCards
                    End If
                End If
            End If

            _oResProv.colParams(i) = oPar

        Next

    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' These editor instances are handed to PropiedadesGrid as the cell editors for text and check
    ''' columns.
    ''' </summary>
    Friend WithEvents TextoGrid As New Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents ControlF8 As New Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Check As New Infragistics.Win.UltraWinEditors.UltraCheckEditor

    ''' <summary>
    ''' Grid builds GRLista and is also used by CaptureSelection in F8. GridS builds GridListSelec
    ''' and is used in SE.
    ''' </summary>
    Private Grid As New GridInfra
    Private GridS As New GridInfra

    ''' <summary>
    ''' Rebuilds GRLista from the first table. In SE, a 30-pixel check column is placed first, so
    ''' cell 0 is the check state that the menu and Space handlers read. Hidden columns get width 0
    ''' and keep their full source name.
    ''' </summary>
    Private Sub RefreshDisplay(ByRef oDs As DataSet, Optional ByVal sLstFields As String = "", Optional ByVal sLstHeaders As String = "", _
                               Optional ByVal IsChecks As Boolean = False, Optional ByVal sSep As String = ";")
        Dim vFields() As String
        Dim DefaultAlignment As HorizontalAlignment
        Dim IsFields As Boolean = False
        DefaultAlignment = HorizontalAlignment.Center

        Dim cont As Integer
        Dim i As Integer
        Dim oCol As ColParamDefStruct

        Grid = New GridInfra
        Grid.GridClear()

        ' An empty result is bound directly, without defining any columns.
        If oDs.Tables(0).Rows.Count = 0 Then
            GRLista.DataSource = oDs.Tables(0)
            Exit Sub
        End If

        ' Whatever was passed in sLstFields is replaced by the provider's field list.
        sLstFields = _oResProv.GetLstFieldNames

        vFields = Nothing

        With GRLista

            If _oResProv.colColumns.Count > 0 Then
                IsFields = True
                vFields = Split(sLstFields, sSep)
            Else
                cont = 0
            End If
            i = 0
            If _Tipo = "SE" Then
                Grid.PropiedadesGrid(GRLista, i, "   ", "   ", Check, GetType(Boolean), 30, False, "Center")
                i = i + 1
            End If

            If IsFields Then

                For Each oCol In _oResProv.colColumns

                    If oCol.Visible = False Then
                        Grid.PropiedadesGrid(GRLista, i, oCol.Name, oCol.sourceColumn, TextoGrid, GetType(String), 0, oCol.key, oCol.Alignment, True)
                        i = i + 1
                        cont = cont + 1
                    Else
                        ' Visible columns drop any prefix up to the first dot. "t.codigo" becomes
                        ' "codigo", and a name without a dot stays whole.
                        Grid.PropiedadesGrid(GRLista, i, oCol.Name, Mid(oCol.sourceColumn, InStr(oCol.sourceColumn, ".") + 1, oCol.sourceColumn.Length - InStr(oCol.sourceColumn, ".") + 1), TextoGrid, GetType(String), oCol.length, oCol.key, oCol.Alignment, True)
                        i = i + 1
                        cont = cont + 1
                    End If
                Next
            End If

            ' The column definitions above must come before the data is added, because the grid's
            ' DataSource is the table that TypesTableADD returns.
            Grid.GridAddDatatable(oDs.Tables(0), Me.Tipo)
            GRLista.DataSource = Grid.TypesTableADD(GRLista)

        End With

    End Sub

    ''' <summary>
    ''' Mirror of RefreshDisplay for the second grid. It takes a DataTable and uses a 20-pixel check
    ''' column with a blank header.
    ''' </summary>
    Private Sub RefreshDisplayS(ByRef oDs As DataTable, Optional ByVal sLstFields As String = "", Optional ByVal sLstHeaders As String = "", _
                               Optional ByVal IsChecks As Boolean = False, Optional ByVal sSep As String = ";")
        Dim vFields() As String
        Dim DefaultAlignment As HorizontalAlignment
        Dim IsFields As Boolean = False
        DefaultAlignment = HorizontalAlignment.Center

        Dim cont As Integer
        Dim i As Integer
        Dim oCol As ColParamDefStruct

        GridS = New GridInfra
        GridS.GridClear()

        ' An empty table still becomes the second grid's DataSource, so btndeseleccionar can empty
        ' the grid completely.
        If oDs.Rows.Count = 0 Then
            GridListSelec.DataSource = oDs
            Exit Sub
        End If

        sLstFields = _oResProv.GetLstFieldNames

        vFields = Nothing

        With GridListSelec

            If _oResProv.colColumns.Count > 0 Then
                IsFields = True
                vFields = Split(sLstFields, sSep)
            Else
                cont = 0
            End If
            i = 0
            If _Tipo = "SE" Then
                GridS.PropiedadesGrid(GridListSelec, i, " ", " ", Check, GetType(Boolean), 20, False, "Center")
                i = i + 1
            End If

            If IsFields Then

                For Each oCol In _oResProv.colColumns

                    If oCol.Visible = False Then
                        GridS.PropiedadesGrid(GridListSelec, i, oCol.Name, oCol.sourceColumn, TextoGrid, GetType(String), 0, oCol.key, oCol.Alignment, True)
                        i = i + 1
                        cont = cont + 1
                    Else
                        GridS.PropiedadesGrid(GridListSelec, i, oCol.Name, Mid(oCol.sourceColumn, InStr(oCol.sourceColumn, ".") + 1, oCol.sourceColumn.Length - InStr(oCol.sourceColumn, ".") + 1), TextoGrid, GetType(String), oCol.length, oCol.key, oCol.Alignment, True)
                        i = i + 1
                        cont = cont + 1
                    End If
                Next
            End If

            GridS.GridAddDatatable(oDs, Me.Tipo)
            GridListSelec.DataSource = GridS.TypesTableADD(GridListSelec)

        End With

    End Sub


#Region "solicitudes de Funcionarios el SE"


    ''' <summary>
    ''' Builds the right-click menu for GRLista in SE. Its three items call OpSelection, SelectAll
    ''' and CleanAll.
    ''' </summary>
    Private Sub OpcionesBotonSecundario()
        Dim myMenuItem(2) As MenuItem

        myMenuItem(0) = New MenuItem("Seleccionar", AddressOf OpSelection)
        myMenuItem(1) = New MenuItem("Seleccionar Todo", AddressOf SelectAll)
        myMenuItem(2) = New MenuItem("Limpiar Todo", AddressOf CleanAll)
        Dim mnuPopUp As New ContextMenu(myMenuItem)

        Me.GRLista.ContextMenu = mnuPopUp

    End Sub

    ''' <summary>
    ''' Resets the SE result to an empty clone of the result schema. It then checks every unchecked
    ''' row by comparing cell 0's text with "False". This needs _oDs to hold a table.
    ''' </summary>
    Private Sub SelectAll(ByVal sender As Object, ByVal e As System.EventArgs)
        Me._oRowSelEspecifica = New DataTable
        Me._oRowSelEspecifica = _oDs.Tables(0).Clone
        Me._oRowSelEspecifica.Rows.Clear()
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each oRow In Me.GRLista.Rows
            ' Update commits the changed cell value to the bound row.
            If oRow.Cells(0).Value.ToString() = "False" Then
                oRow.Cells(0).Value = True
                oRow.Update()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every row whose cell 0 reads "True", after resetting the SE result the same way.
    ''' </summary>
    Private Sub CleanAll(ByVal sender As Object, ByVal e As System.EventArgs)
        Me._oRowSelEspecifica = New DataTable
        Me._oRowSelEspecifica = _oDs.Tables(0).Clone
        Me._oRowSelEspecifica.Rows.Clear()
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each oRow In Me.GRLista.Rows
            If oRow.Cells(0).Value.ToString() = "True" Then
                oRow.Cells(0).Value = False
                oRow.Update()
            End If
        Next
    End Sub


    ''' <summary>
    ''' Checks only rows that are both highlighted and unchecked. It never unchecks a row.
    ''' </summary>
    Private Sub OpSelection(ByVal sender As Object, ByVal e As System.EventArgs)

        Me._oRowSelEspecifica = New DataTable
        Me._oRowSelEspecifica = _oDs.Tables(0).Clone
        Me._oRowSelEspecifica.Rows.Clear()
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each oRow In Me.GRLista.Rows
            If (oRow.Cells(0).Value.ToString() = "False") And (oRow.Selected = True) Then
                oRow.Cells(0).Value = True
                oRow.Update()
            End If
        Next
    End Sub


    ''' <summary>
    ''' Space flips the check state of every highlighted row, so a mix of checked and unchecked rows
    ''' ends up inverted.
    ''' </summary>
    Private Sub SpaceSelection()

        Me._oRowSelEspecifica = New DataTable
        Me._oRowSelEspecifica = _oDs.Tables(0).Clone
        Me._oRowSelEspecifica.Rows.Clear()
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each oRow In Me.GRLista.Rows
            If (oRow.Selected = True) Then
                If (oRow.Cells(0).Value.ToString() = "False") Then
                    oRow.Cells(0).Value = True
                Else
                    oRow.Cells(0).Value = False
                End If
                oRow.Update()
            End If
        Next
    End Sub


#End Region


#Region "solicitudes de Funcionarios el SE"


    ''' <summary>
    ''' Same menu for the second grid. It is attached each time BtnSeleccionar refills that grid.
    ''' </summary>
    Private Sub OpcionesBotonSecundarioS()
        Dim myMenuItem(2) As MenuItem

        myMenuItem(0) = New MenuItem("Seleccionar", AddressOf OpSelectionS)
        myMenuItem(1) = New MenuItem("Seleccionar Todo", AddressOf SelectAllS)
        myMenuItem(2) = New MenuItem("Limpiar Todo", AddressOf CleanAllS)
        Dim mnuPopUp As New ContextMenu(myMenuItem)

        Me.GridListSelec.ContextMenu = mnuPopUp

    End Sub

    ''' <summary>
    ''' Checks every unchecked row in the second grid. The schema still comes from _oDs.
    ''' </summary>
    Private Sub SelectAllS(ByVal sender As Object, ByVal e As System.EventArgs)
        Me._oRowSelEspecifica = New DataTable
        Me._oRowSelEspecifica = _oDs.Tables(0).Clone
        Me._oRowSelEspecifica.Rows.Clear()
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each oRow In Me.GridListSelec.Rows
            If oRow.Cells(0).Value.ToString() = "False" Then
                oRow.Cells(0).Value = True
                oRow.Update()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every checked row in the second grid.
    ''' </summary>
    Private Sub CleanAllS(ByVal sender As Object, ByVal e As System.EventArgs)
        Me._oRowSelEspecifica = New DataTable
        Me._oRowSelEspecifica = _oDs.Tables(0).Clone
        Me._oRowSelEspecifica.Rows.Clear()
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each oRow In Me.GridListSelec.Rows
            If oRow.Cells(0).Value.ToString() = "True" Then
                oRow.Cells(0).Value = False
                oRow.Update()
            End If
        Next
    End Sub


    ''' <summary>
    ''' Checks highlighted, unchecked rows in the second grid.
    ''' </summary>
    Private Sub OpSelectionS(ByVal sender As Object, ByVal e As System.EventArgs)

        Me._oRowSelEspecifica = New DataTable
        Me._oRowSelEspecifica = _oDs.Tables(0).Clone
        Me._oRowSelEspecifica.Rows.Clear()
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each oRow In Me.GridListSelec.Rows
            If (oRow.Cells(0).Value.ToString() = "False") And (oRow.Selected = True) Then
                oRow.Cells(0).Value = True
                oRow.Update()
            End If
        Next
    End Sub


    ''' <summary>
    ''' Flips the check state of the highlighted rows in the second grid. No handler shown here
    ''' calls it.
    ''' </summary>
    Private Sub SpaceSelectionS()

        Me._oRowSelEspecifica = New DataTable
        Me._oRowSelEspecifica = _oDs.Tables(0).Clone
        Me._oRowSelEspecifica.Rows.Clear()
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each oRow In Me.GridListSelec.Rows
            If (oRow.Selected = True) Then
                If (oRow.Cells(0).Value.ToString() = "False") Then
                    oRow.Cells(0).Value = True
                Else
                    oRow.Cells(0).Value = False
                End If
                oRow.Update()
            End If
        Next
    End Sub


#End Region

    ''' <summary>
    ''' Stores the selection according to Tipo. F8 asks Grid for the row, BF8 takes the first result
    ''' row, and SE copies the second grid's rows into a fresh clone of the result schema. Any other
    ''' Tipo captures nothing.
    ''' </summary>
    Private Sub CaptureSelection()
        Dim index As Integer

        Select Case _Tipo
            Case "F8"
                _RowSelIndex = -1
                _oRowSel = Grid.seleccion(GRLista)
            Case "BF8"
                _RowSelIndex = -1
                ' With an empty result, _oRowSel keeps the row it already held.
                If Not IsNothing(_oDs) Then
                    If _oDs.Tables(0).Rows.Count <> 0 Then
                        _oRowSel = _oDs.Tables(0).Rows.Item(0)
                    End If
                End If

            ' Only rows moved into GridListSelec are returned. Rows that are merely checked in
            ' GRLista are not.
            Case "SE"

                index = 0
                _oRowSelEspecifica = New DataTable
                _oRowSelEspecifica = _oDs.Tables(0).Clone
                _oRowSelEspecifica.Rows.Clear()
                GridS.seleccionData(GridListSelec, _oRowSelEspecifica)

        End Select

    End Sub

#End Region

#Region "Propiedades Publicas"

    ''' <summary>
    ''' Lets callers turn off message boxes and read MsgError instead.
    ''' </summary>
    Public Property MsgShowWindow() As Boolean
        Get
            Return _MsgShowWindow
        End Get
        Set(ByVal Value As Boolean)
            _MsgShowWindow = Value
        End Set
    End Property

    Public Property MsgError() As String
        Get
            Return _MsgError
        End Get
        Set(ByVal Value As String)
            _MsgError = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored index value, -1 or 0 as set by this form.
    ''' </summary>
    Public ReadOnly Property RowSel() As Long
        Get
            Return _RowSelIndex
        End Get
    End Property

    ''' <summary>
    ''' True only after Salir(True), which is the Cancel button.
    ''' </summary>
    Public ReadOnly Property IsCancel() As Boolean
        Get
            Return _IsCancel
        End Get

    End Property
    ''' <summary>
    ''' Read by SetForm, RefreshDisplay, CaptureSelection and the key and click handlers. Change it
    ''' only before SetForm.
    ''' </summary>
    Public Property Tipo() As String
        Get
            Return _Tipo
        End Get

        Set(ByVal Value As String)
            _Tipo = Value
        End Set
    End Property

    Public ReadOnly Property oRowSel() As DataRow
        Get
            Return _oRowSel
        End Get

    End Property

    Public ReadOnly Property oRowSelEspecifica() As DataTable
        Get
            Return _oRowSelEspecifica
        End Get

    End Property


    ''' <summary>
    ''' Load reads it to decide whether Avanzar is visible.
    ''' </summary>
    Public Property Paginar() As Integer
        Get
            Return _Paginar
        End Get

        Set(ByVal Value As Integer)
            _Paginar = Value
        End Set
    End Property

    ''' <summary>
    ''' Used as the cell key in cmdAvanzar, so it must match a column in GRLista.
    ''' </summary>
    Public Property ClavePagina() As String
        Get
            Return _ClavePagina
        End Get

        Set(ByVal Value As String)
            _ClavePagina = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts unset. Return and Iniciar set it to "''", and Avanzar sets it to a quoted key.
    ''' </summary>
    Public Property ClaveAnterior() As String
        Get
            Return _ClaveAnterior
        End Get

        Set(ByVal Value As String)
            _ClaveAnterior = Value
        End Set
    End Property

    Public Property EstiloGrilla() As String
        Get
            Return _EstiloGrilla
        End Get

        Set(ByVal Value As String)
            _EstiloGrilla = Value
        End Set
    End Property

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Only a cancel marks IsCancel and sets the index to 0. A plain close leaves any captured
    ''' selection in place.
    ''' </summary>
    Private Sub Salir(Optional ByVal Cancel As Boolean = False)
        If Cancel Then
            _RowSelIndex = 0
            _IsCancel = True
        End If
        Me.Close()
    End Sub


    ''' <summary>
    ''' Checked before capturing, so an empty SE list leaves _oRowSelEspecifica as it was.
    ''' </summary>
    Private Sub SeleccionarItem()
        ' In SE nothing is captured while the second grid has no rows.
        If _Tipo = "SE" AndAlso Me.GridListSelec.Rows.Count = 0 Then
            Exit Sub
        End If
        CaptureSelection()
    End Sub

#End Region

#Region "Eventos"
    Private Sub cmdConsultar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConsultar.Click
        Consultar()
    End Sub

    ''' <summary>
    ''' Captures the selection, then closes only when F8 got a row or SE got at least one row. BF8
    ''' and an empty selection leave the form open.
    ''' </summary>
    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        SeleccionarItem()
        If _Tipo = "F8" And Not IsNothing(_oRowSel) Then
            Salir()
        End If
        If _Tipo = "SE" And Not IsNothing(_oRowSelEspecifica) Then
            If _oRowSelEspecifica.Rows.Count <> 0 Then
                Salir()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Routes a list selection change through the same capture as cmdSalir.
    ''' </summary>
    Private Sub lstLista_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SeleccionarItem()
    End Sub

    ''' <summary>
    ''' Closes the form on Return only when _RowSelIndex is above 0.
    ''' </summary>
    Private Sub lstLista_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Return Then
            If _RowSelIndex > 0 Then
                Salir()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The only path that sets IsCancel.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Salir(True)
    End Sub

    ''' <summary>
    ''' Return restarts the query from the first page with the current parameters. Escape closes
    ''' without marking cancel. The same handler serves every created parameter box.
    ''' </summary>
    Private Sub txtField_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtField.KeyPress
        If Asc(e.KeyChar) = 13 Then ' Return key
            Me._ClaveAnterior = "''"
            Me.Consultar()
        ElseIf Asc(e.KeyChar) = 27 Then
            Me.Salir()
        End If
    End Sub

    ''' <summary>
    ''' Escape on the form closes it without marking IsCancel.
    ''' </summary>
    Private Sub frmAssistance_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Salir()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Shows Avanzar only when paging is on, then runs the first query with whatever ClaveAnterior
    ''' the caller set.
    ''' </summary>
    Private Sub frmAssistance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmdAvanzar.Visible = Me._Paginar > 0
        Me.Consultar()
        Me.GRLista.Focus()
    End Sub
    ''' <summary>
    ''' Keeps the first parameter's value in step with txtField, regardless of whether it is
    ''' visible.
    ''' </summary>
    Private Sub txtField_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtField.TextChanged
        Dim cp As New ColParamDefStruct
        ' Runs on every keystroke and does nothing unless colParams has at least one entry.
        If _oResProv.colParams Is Nothing OrElse _oResProv.colParams.Count = 0 Then Exit Sub
        cp = _oResProv.colParams(0)
        cp.value = txtField.Text
        _oResProv.colParams(0) = cp
    End Sub

    ''' <summary>
    ''' Double-click works like pressing cmdSalir, and only in F8.
    ''' </summary>
    Private Sub GRLista_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles GRLista.DoubleClickRow
        If _Tipo = "F8" Then
            cmdSalir_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Applies the beige active-row and selected-cell colours when the style is "CLARO". Any other
    ''' value leaves the grid's defaults.
    ''' </summary>
    Private Sub GRLista_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles GRLista.InitializeLayout

        If _EstiloGrilla = "CLARO" Then
            ' Configurar Grilla de la forma:
            GRLista.DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.Beige
            GRLista.DisplayLayout.Override.ActiveRowAppearance.ForeColor = Color.Black

            GRLista.DisplayLayout.Override.SelectedCellAppearance.BackColor = Color.Beige
            GRLista.DisplayLayout.Override.SelectedCellAppearance.ForeColor = Color.Black
        Else
            ' Do Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same "CLARO" highlight for the second grid.
    ''' </summary>
    Private Sub GRListSelec_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles GridListSelec.InitializeLayout

        If _EstiloGrilla = "CLARO" Then
            ' Configurar Grilla de la forma:
            GridListSelec.DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.Beige
            GridListSelec.DisplayLayout.Override.ActiveRowAppearance.ForeColor = Color.Black

            GridListSelec.DisplayLayout.Override.SelectedCellAppearance.BackColor = Color.Beige
            GridListSelec.DisplayLayout.Override.SelectedCellAppearance.ForeColor = Color.Black
        Else
            ' Do Nothing
        End If

    End Sub

    ''' <summary>
    ''' Lets header clicks sort by several columns. A sorted grid is why BtnSeleccionar reaches rows
    ''' through ListObject.
    ''' </summary>
    Public Sub HabilitaSortGrid()
        GRLista.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
    End Sub

    ''' <summary>
    ''' Space toggles checks in SE, and Delete is swallowed so rows cannot be removed from the
    ''' keyboard. Enter confirms in F8, Escape closes, and Tab jumps to cmdSalir.
    ''' </summary>
    Private Sub GRLista_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GRLista.KeyDown
        Select Case e.KeyCode
            Case Keys.Space
                If _Tipo = "SE" Then SpaceSelection()
            Case Keys.Delete
                e.SuppressKeyPress = True
            Case Keys.Enter
                If _Tipo = "F8" Then
                    cmdSalir_Click(sender, e)
                End If
            Case Keys.Escape
                Salir()
            Case Keys.Tab
                e.SuppressKeyPress = True
                Me.cmdSalir.Focus()
            Case Keys.PageDown
                ' Calls the handler directly, so PageDown on the last row of a paged list fetches
                ' the next page while cmdAvanzar is enabled.
                If Not IsNothing(GRLista.ActiveRow) AndAlso Me._Paginar > 0 AndAlso Me.cmdAvanzar.Enabled Then
                    If GRLista.ActiveRow.Index = (GRLista.Rows.Count - 1) Then
                        cmdAvanzar_Click(sender, e)
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Escape on the accept button closes without marking cancel.
    ''' </summary>
    Private Sub cmdSalir_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdSalir.KeyDown
        If e.KeyCode = Keys.Escape Then
            Salir()
        End If
    End Sub

    ''' <summary>
    ''' Escape on the Cancel button closes without setting IsCancel; only a click sets it.
    ''' </summary>
    Private Sub cmdCancelar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdCancelar.KeyDown
        If e.KeyCode = Keys.Escape Then
            Salir()
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Builds the next-page key from the last grid row's ClavePagina cell. Apostrophes are doubled
    ''' and the text is wrapped in quotes, so O'Hara becomes 'O''Hara'. The query then runs again.
    ''' </summary>
    Private Sub cmdAvanzar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAvanzar.Click
        With Me.GRLista
            If .Rows.Count > 0 Then
                Me._ClaveAnterior = "'" & Replace(.Rows(.Rows.Count - 1).Cells(Me._ClavePagina).Text, "'", "''") & "'"
                Me.Consultar()
                Me.GRLista.Focus()
            End If
        End With
    End Sub

    Private Sub panParametros_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panParametros.Click

    End Sub

    ''' <summary>
    ''' Sets the key back to "''" and queries again to return to the first page.
    ''' </summary>
    Private Sub cmdIniciar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIniciar.Click
        With Me.GRLista
            If .Rows.Count > 0 Then
                Me._ClaveAnterior = "''"
                Me.Consultar()
                Me.GRLista.Focus()
            End If
        End With
    End Sub


#Region "solicitudes de Funcionarios el SE Botanes"

    ''' <summary>
    ''' Moves every checked GRLista row into the second grid's table. Duplicate checks depend on the
    ''' form caption: "SOLICITUDES DE FUNCIONARIOS" compares cells 1 and 11, "DIAS EFECTIVOS"
    ''' compares cells 1 and 10, and any other caption compares cell 1 only. A duplicate shows a
    ''' message and leaves the method before RefreshDisplayS runs.
    ''' </summary>
    Private Sub UltraButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSeleccionar.Click

        Dim oSeleccionado As DataTable = New DataTable
        Dim oSeleccionadoS As DataTable = New DataTable
        Dim dr As DataRow
        Dim ds As DataSet = New DataSet()
        Dim i As Integer = 0
        Dim x As Integer = 0
        Dim j As Integer = 0
        oSeleccionado = Me.GRLista.DataSource
        oSeleccionadoS = Me.GridListSelec.DataSource
        ' On the first move the second grid has no source, so an empty clone of the first grid's
        ' table is used.
        If IsNothing(oSeleccionadoS) Then
            oSeleccionadoS = oSeleccionado.Clone()
            oSeleccionadoS.Rows.Clear()
        End If

        With Me.GRLista

            If .Rows.Count > 0 Then

                While (i <= .Rows.Count - 1)
                    If .Rows(i).Cells(0).Text = "True" Then

                        If Me.Text = "SOLICITUDES DE FUNCIONARIOS" Then

                            If oSeleccionadoS.Rows.Count > 0 Then
                                For j = 0 To oSeleccionadoS.Rows.Count - 1
                                    Dim ya As Boolean
                                    ' For example, a checked row with the same cell 1 and cell 11
                                    ' text as an existing row counts as already entered. The
                                    ' message shows the dates in cells 7 and 8.
                                    ya = (.Rows(i).Cells(1).Text = oSeleccionadoS.Rows(j).ItemArray(1)) And _
                                    (.Rows(i).Cells(11).Text = oSeleccionadoS.Rows(j).ItemArray(11))
                                    If ya Then
                                        MsgBox("El elemento " & .Rows(i).Cells(1).Text & " Desde: " & _
                                                                 .Rows(i).Cells(7).Text & " Hasta: " & _
                                                                 .Rows(i).Cells(8).Text & " ya fue ingresado", _
                                        MsgBoxStyle.Information, _
                                        Me.Text)
                                        Exit Sub
                                    End If
                                Next
                            End If

                            ' Takes the table row behind the grid row, so a sorted grid still
                            ' copies the checked row. Setting cell 0 to "False" unchecks the
                            ' source row before it is copied.
                            dr = CType(.Rows(i).ListObject, DataRowView).Row
                            dr(0) = "False"
                            oSeleccionadoS.ImportRow(dr)
                        ElseIf Me.Text = "DIAS EFECTIVOS" Then

                            If oSeleccionadoS.Rows.Count > 0 Then
                                For j = 0 To oSeleccionadoS.Rows.Count - 1
                                    Dim ya As Boolean
                                    ' In this branch the match uses cells 1 and 10, and the
                                    ' message shows the dates in cells 5 and 6.
                                    ya = (.Rows(i).Cells(1).Text = oSeleccionadoS.Rows(j).ItemArray(1)) And _
                                    (.Rows(i).Cells(10).Text = oSeleccionadoS.Rows(j).ItemArray(10))
                                    If ya Then
                                        MsgBox("El elemento " & .Rows(i).Cells(1).Text & " Desde: " & _
                                                                 .Rows(i).Cells(5).Text & " Hasta: " & _
                                                                 .Rows(i).Cells(6).Text & " ya fue ingresado", _
                                        MsgBoxStyle.Information, _
                                        Me.Text)
                                        Exit Sub
                                    End If
                                Next
                            End If

                            ' As in the branch above, the bound row is reached through ListObject
                            ' and unchecked before it is imported.
                            dr = CType(.Rows(i).ListObject, DataRowView).Row
                            dr(0) = "False"
                            oSeleccionadoS.ImportRow(dr)
                        Else

                            ' Checks cell 1 against the rows already shown in the second grid, not
                            ' against its table.
                            For j = 0 To Me.GridListSelec.Rows.Count - 1
                                If .Rows(i).Cells(1).Text = Me.GridListSelec.Rows(j).Cells(1).Text Then
                                    MsgBox("El elemento " & .Rows(i).Cells(1).Text & " ya fue ingresado", MsgBoxStyle.Information, _
                               Me.Text)
                                    Exit Sub
                                End If
                            Next

                            ' Finds the table row by its column 1 value. If several rows match,
                            ' the last one is used.
                            For x = 0 To oSeleccionado.Rows.Count - 1
                                If oSeleccionado.Rows(x)(1) = .Rows(i).Cells(1).Text Then
                                    dr = oSeleccionado.Rows(x)
                                End If
                            Next
                            dr(0) = "False"
                            oSeleccionadoS.ImportRow(dr)
                        End If
                    End If
                    i = i + 1
                End While
                ' Rebinds the second grid and attaches its context menu after all checked rows are
                ' imported.
                Call Me.RefreshDisplayS(oSeleccionadoS)
                Call Me.OpcionesBotonSecundarioS()
            End If

        End With

    End Sub

    ''' <summary>
    ''' Removes every checked row from the second grid's table, then rebinds the grid. After each
    ''' removal the index steps back, so the row that moved into that slot is tested too. For
    ''' example, with rows True, True, False, both True rows are removed at index 0 and the loop
    ''' ends after the False row.
    ''' </summary>
    Private Sub btndeseleccionar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btndeseleccionar.Click
        Dim dr As DataRow
        Dim oSeleccionado As DataTable = New DataTable
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim oSeleccionadoS As DataTable = New DataTable
        Dim iUltimo As Integer

        oSeleccionado = Me.GridListSelec.DataSource

        With Me.GridListSelec
            If .Rows.Count > 0 Then

                iUltimo = .Rows.Count - 1
                While (i <= iUltimo)

                    ' Reads column 0 of the bound table, where the check value was imported as
                    ' text.
                    If oSeleccionado.Rows(i).Item(0) = "True" Then
                        dr = oSeleccionado.Rows(i)
                        oSeleccionado.Rows.Remove(dr)
                        iUltimo = iUltimo - 1
                        i = i - 1
                    End If

                    i = i + 1
                End While
                Call Me.RefreshDisplayS(oSeleccionado)
            End If
        End With
    End Sub

#End Region

    Private Sub GridListSelec_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles GridListSelec.InitializeLayout

    End Sub

    ''' <summary>
    ''' Delete is swallowed here too, so the second grid only loses rows through btndeseleccionar.
    ''' </summary>
    Private Sub GridListSelec_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridListSelec.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                e.SuppressKeyPress = True
        End Select
    End Sub


End Class
End Namespace
