' Implements a lookup dialog that builds one label and textbox per parameter of an
' IResultProvider, queries the provider and shows the result in an Infragistics grid, or picks a
' row directly, for the caller to read after the form closes. Callers set Tipo, Paginar and the
' paging keys, then call SetForm before showing the form, because SetForm checks Tipo and lays out
' the parameter controls that Load's first Consultar reads back. Consultar copies the textbox
' values into the provider's parameters, calls GetResult and either refreshes the grid or captures
' the first row. Tipo "F8" returns one row in oRowSel, "SE" returns checked rows in
' oRowSelEspecifica, and "BF8" returns the first result row without displaying it. Free releases
' the result and disposes the form.
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinGrid
Imports elvavelCONFIG.Configuration
Imports elvavelBLPOSCore
Imports System.Windows.Forms
Imports System.Drawing

Public Class frmAssistance

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Default only; SetForm always overwrites it with its own IsChecks argument, whose default is
    ''' False.
    ''' </summary>
    Private _IsChecks As Boolean = True
    Private _sSep As String = ""
    ''' <summary>
    ''' Supplies the parameter definitions (colParams), the column definitions (colColumns), the
    ''' field-name list and the result DataSet.
    ''' </summary>
    Private _oResProv As WIntegracion.IResultProvider
    ''' <summary>
    ''' _colLabels and _colTexts are filled by SetDisplayParams in colParams order, so
    ''' CapturarParametros can read _colTexts(t) for parameter t; SetForm clears both.
    ''' </summary>
    Private _colLabels As New ArrayList
    Private _colTexts As New ArrayList
    ''' <summary>
    ''' Pixel gap added to the running left offset before each parameter control after the first.
    ''' </summary>
    Private _SepCtrParams As Integer = 2
    ''' <summary>
    ''' Selection mode: "F8" picks a single grid row, "SE" ticks rows in a leading checkbox column,
    ''' "BF8" skips the grid and takes the first result row.
    ''' </summary>
    Private _Tipo As String = "F8"
    ''' <summary>
    ''' CaptureSelection sets this to -1 and a cancel sets it to 0.
    ''' </summary>
    Private _RowSelIndex As Long = -1
    Private _IsCancel As Boolean = False

    Private _oRowSel As DataRow
    Private _oRowSelEspecifica As DataTable

    ''' <summary>
    ''' Last DataSet returned by the provider; the selection methods clone its first table's schema,
    ''' so they need a completed query.
    ''' </summary>
    Private _oDs As DataSet = Nothing

    ''' <summary>
    ''' A value above zero shows cmdAvanzar on Load and lets an empty page disable it; the value is
    ''' passed to GetResult as is.
    ''' </summary>
    Private _Paginar As Integer

    Private _ClavePagina As String
    ''' <summary>
    ''' Passed to GetResult; cmdAvanzar sets it to the quoted first cell of the last grid row, and
    ''' Enter in txtField sets it to "''" to restart the listing.
    ''' </summary>
    Private _ClaveAnterior As String

    ''' <summary>
    ''' Only "CLARO" has an effect, recolouring the active row and selected cells in
    ''' GRLista_InitializeLayout.
    ''' </summary>
    Private _EstiloGrilla As String

    ''' <summary>
    ''' When False, errors are only stored in MsgError, so a caller running without UI can inspect
    ''' them.
    ''' </summary>
    Private _MsgShowWindow As Boolean = True
    Private _MsgError As String = ""

    ''' <summary>
    ''' A single delegate instance attached by SetDisplayParams to every parameter textbox, so Enter
    ''' in any of them runs a query.
    ''' </summary>
    Private oEventHandler As KeyPressEventHandler = New KeyPressEventHandler(AddressOf txtField_KeyPress)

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

    Public ReadOnly Property RowSel() As Long
        Get
            Return _RowSelIndex
        End Get
    End Property

    Public ReadOnly Property IsCancel() As Boolean
        Get
            Return _IsCancel
        End Get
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

    Public Property Tipo() As String
        Get
            Return _Tipo
        End Get
        Set(ByVal Value As String)
            _Tipo = Value
        End Set
    End Property

    Public Property Paginar() As Integer
        Get
            Return _Paginar
        End Get
        Set(ByVal Value As Integer)
            _Paginar = Value
        End Set
    End Property

    Public Property ClavePagina() As String
        Get
            Return _ClavePagina
        End Get
        Set(ByVal Value As String)
            _ClavePagina = Value
        End Set
    End Property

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

    ''' <summary>
    ''' Resets the dialog for a provider and lays out its parameter controls. A blank caption
    ''' becomes "Asistencia". Without checks the invert and select-all buttons are hidden. Tipo must
    ''' already be set, since "SE" adds the grid context menu here and widens the layout.
    ''' </summary>
    Public Sub SetForm(ByRef oResProv As WIntegracion.IResultProvider, Optional ByVal sCaption As String = "", Optional ByVal IsChecks As Boolean = False, Optional ByVal sSep As String = ";")
        _oResProv = oResProv
        _IsChecks = IsChecks
        _sSep = sSep
        _colLabels.Clear()
        _colTexts.Clear()
        _IsCancel = False

        If sCaption.Trim.Length = 0 Then sCaption = "Asistencia"
        Me.Text = sCaption

        If Not _IsChecks Then
            Me.cmdInvSel.Visible = False
            Me.cmdSelTodo.Visible = False
        End If

        If Me.Tipo = "SE" Then OpcionesBotonSecundario()

        Me.SetDisplayParams()
    End Sub

    ''' <summary>
    ''' Clears the result rows, drops the references and disposes the form; the properties return
    ''' Nothing afterwards.
    ''' </summary>
    Public Sub Free()
        With Me
            ._oRowSel = Nothing
            If Not _oDs Is Nothing Then ._oDs.Clear()
            _oDs = Nothing
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Runs one query. A DataSet with no tables sets MsgError and leaves the grid unchanged. With
    ''' paging, a page of zero rows only disables cmdAvanzar, keeping the previous page visible.
    ''' "BF8" never touches the grid and goes straight to CaptureSelection. Any exception text is
    ''' kept in MsgError.
    ''' </summary>
    Public Sub Consultar()
        Try
            Me.CapturarParametros()
            _oDs = Me._oResProv.GetResult("", _Paginar, _ClavePagina, _ClaveAnterior)
            If _oDs.Tables.Count = 0 Then
                _MsgError = "No se pueden recuperar datos para la consulta requerida."
                If _MsgShowWindow Then MessageBox.Show(_MsgError, Me.Text)
                Exit Sub
            End If

            If _Tipo <> "BF8" Then
                If _Paginar > 0 Then
                    If _oDs.Tables(0).Rows.Count > 0 Then
                        Me.cmdAvanzar.Enabled = True
                        Me.RefreshDisplay(_oDs, Me._IsChecks, Me._sSep)
                    Else
                        Me.cmdAvanzar.Enabled = False
                    End If
                Else
                    Me.RefreshDisplay(_oDs, Me._IsChecks, Me._sSep)
                End If
            Else

                Me.CaptureSelection()

            End If

        Catch ex As Exception
            _MsgError = ex.Message
            If _MsgShowWindow Then MessageBox.Show(ex.Message, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Places one label above one textbox per parameter, left to right. The first parameter reuses
    ''' the designer's lblFieldName and txtField; later ones get new controls. Width is length - 1
    ''' when length is positive, otherwise size. Example: a first width of 100 leaves iParamLeft at
    ''' 100; a second of width 80 starts at lblFieldName.Left + 100 and raises iParamLeft to 100 + 2
    ''' + 80 = 182.
    ''' </summary>
    Private Sub SetDisplayParams()
        If _oResProv.colParams Is Nothing Then Exit Sub
        Dim oParam As ColParamDefStruct
        Dim oAlignment As ContentAlignment
        Dim iParamLeft As Integer = 0
        For t As Integer = 0 To _oResProv.colParams.Count - 1
            oParam = _oResProv.colParams(t)
            Dim oCtr1 As Label
            Dim oCtr2 As TextBox
            Dim iWidth As Short
            If iParamLeft = 0 Then
                oCtr1 = Me.lblFieldName
                oCtr2 = Me.txtField
            Else
                oCtr1 = New Label
                oCtr2 = New TextBox
            End If
            With oCtr1
                .Visible = True
                .Top = Me.lblFieldName.Top
                .Height = Me.lblFieldName.Height
                .BackColor = Color.Transparent
                If oParam.length > 0 Then
                    iWidth = oParam.length - 1
                Else
                    iWidth = oParam.size
                End If
                .Width = iWidth
                ' The first control gets an extra indent (32 in "SE" mode, 17 otherwise), which is
                ' not added to iParamLeft.
                If t >= 0 Then
                    If _Tipo = "SE" Then
                        If t = 0 Then
                            .Left = Me.lblFieldName.Left + iParamLeft + 32
                        Else
                            .Left = Me.lblFieldName.Left + iParamLeft
                        End If
                    Else
                        If t = 0 Then
                            .Left = Me.lblFieldName.Left + iParamLeft + 17
                        Else
                            .Left = Me.lblFieldName.Left + iParamLeft
                        End If
                    End If
                    iParamLeft = iParamLeft + IIf(iParamLeft = 0, 0, _SepCtrParams) + iWidth
                End If
                ' Only the exact strings "LEFT" and "RIGHT" are recognised; any other value,
                ' including Nothing, centres the label.
                Select Case oParam.Alignment
                    Case "LEFT" : oAlignment = ContentAlignment.BottomLeft
                    Case "RIGHT" : oAlignment = ContentAlignment.BottomRight
                    Case Else : oAlignment = ContentAlignment.BottomCenter
                End Select
                .TextAlign = oAlignment
                .SendToBack()
            End With
            With oCtr2
                .Visible = True
                .Top = Me.txtField.Top
                .Height = Me.txtField.Height
                .Width = iWidth
                .Left = oCtr1.Left
            End With
            oCtr1.Text = oParam.Name
            ' A parameter with no value starts with an empty textbox.
            If Not oParam.value Is Nothing Then oCtr2.Text = oParam.value Else oCtr2.Text = ""
            _colLabels.Add(oCtr1)
            _colTexts.Add(oCtr2)
            If t >= 0 Then
                Me.panParametros.Controls.Add(oCtr1)
                Me.panParametros.Controls.Add(oCtr2)
                ' The panel and the form are resized after every parameter, so they end up sized
                ' to the final iParamLeft plus a margin.
                If Me.Tipo = "SE" Then
                    Me.panParametros.Width = iParamLeft + 65
                Else
                    Me.panParametros.Width = iParamLeft + 50
                End If
            End If
            AddHandler oCtr2.KeyPress, oEventHandler
            ' Parameters marked not visible still get controls, but disabled, so their indexes
            ' stay aligned with colParams.
            oCtr2.Enabled = oParam.Visible
            oCtr1.Enabled = oParam.Visible
        Next
        If Me.Tipo = "SE" Then
            Me.Width = iParamLeft + 85
        Else
            Me.Width = iParamLeft + 70
        End If
    End Sub

    ''' <summary>
    ''' Copies each visible textbox's trimmed text into its parameter, then prepares non-blank
    ''' String values of visible parameters for a LIKE-style match: single quotes are removed and
    ''' the value is wrapped in % unless it already contains one. Example: "ab'c" becomes "%abc%",
    ''' while "ab%" is left as is. Hidden parameters keep the value they had. Each modified copy is
    ''' stored back at index t.
    ''' </summary>
    Private Sub CapturarParametros()
        If _oResProv.colParams Is Nothing Then Exit Sub
        Dim sParamWild As String = "%"
        Dim oParam As ColParamDefStruct
        Dim oCtr As Control
        Dim i As Integer = 0
        Dim sValue As String
        For t As Integer = 0 To _oResProv.colParams.Count - 1
            oParam = _oResProv.colParams(t)
            If oParam.Visible Then
                oCtr = _colTexts(t)
                oParam.value = oCtr.Text.Trim
                i = i + 1
            End If
            If oParam.pType = "String" And Trim(oParam.value).Length > 0 Then
                sValue = oParam.value
                If oParam.Visible Then
                    If sValue.IndexOf("'") >= 0 Then
                        oParam.value = sValue.Replace("'", "")
                        sValue = oParam.value
                    End If
                    If sValue.IndexOf(sParamWild) < 0 Then
                        oParam.value = sParamWild & oParam.value & sParamWild
                    End If
                End If
            End If
            _oResProv.colParams(t) = oParam
        Next

    End Sub

    Friend WithEvents TextoGrid As Infragistics.Win.UltraWinEditors.UltraTextEditor = New Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents ControlF8 As Infragistics.Win.UltraWinEditors.UltraTextEditor = New Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Check As Infragistics.Win.UltraWinEditors.UltraCheckEditor = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
    ''' <summary>
    ''' Helper that defines grid columns, fills them from a DataTable and reads back selections.
    ''' </summary>
    Private Grid As New GridInfra


    ''' <summary>
    ''' An empty first table is bound directly. Otherwise the grid is rebuilt from colColumns: in
    ''' "SE" mode a Boolean checkbox column goes first at index 0, which is why the selection
    ''' handlers read Cells(0). Hidden columns are bound by the full sourceColumn at width 0;
    ''' visible ones by the text after the first dot, e.g. "t.codigo" gives "codigo", and a name
    ''' without a dot is kept whole.
    ''' </summary>
    Private Sub RefreshDisplay(ByRef oDs As DataSet, Optional ByVal sLstFields As String = "", Optional ByVal sLstHeaders As String = "", Optional ByVal IsChecks As Boolean = False, Optional ByVal sSep As String = ";")

        Dim iField As Integer
        Dim vCheck As Boolean = False
        Dim vAlignCheck As System.Windows.Forms.HorizontalAlignment = System.Windows.Forms.HorizontalAlignment.Center

        Grid.GridClear()

        If oDs.Tables(0).Rows.Count = 0 Then
            GRLista.DataSource = oDs.Tables(0)
        Else
            sLstFields = _oResProv.GetLstFieldNames
            Dim vLstFields() As String = Nothing
            With GRLista
                If _oResProv.colColumns.Count > 0 Then
                    vCheck = True
                    vLstFields = Split(sLstFields, sSep)
                Else
                    iField = 0
                End If


            End With

            Dim iCol As Integer = 0

            If Me.Tipo = "SE" Then
                Grid.PropiedadesGrid(Me.GRLista, iCol, " ", " ", Check, GetType(Boolean), 10, False, "Center", False)
                iCol = iCol + 1
            End If

            If vCheck Then
                For Each oCol As ColParamDefStruct In _oResProv.colColumns
                    If Not oCol.Visible Then
                        Grid.PropiedadesGrid(Me.GRLista, iCol, oCol.Name, oCol.sourceColumn, Me.TextoGrid, GetType(String), 0, oCol.key, oCol.Alignment, True)
                        iCol = iCol + 1
                        iField = iField + 1
                    Else
                        ' Mid starts after the dot: for "t.codigo" InStr returns 2, so Mid starts
                        ' at 3 and takes the remaining "codigo".
                        Grid.PropiedadesGrid(Me.GRLista, iCol, oCol.Name, Mid(oCol.sourceColumn, InStr(oCol.sourceColumn, ".") + 1, oCol.sourceColumn.Length - InStr(oCol.sourceColumn, ".") + 1), Me.TextoGrid, GetType(String), oCol.length, oCol.key, oCol.Alignment, True)
                        iCol = iCol + 1
                        iField = iField + 1
                    End If
                Next
            End If

            ' The rows are loaded into the helper's table, and the typed table it returns becomes
            ' the grid's data source.
            Grid.GridAddDatatable(oDs.Tables(0), Tipo)

            GRLista.DataSource = Grid.TypesTableADD(GRLista)

        End If
    End Sub

    ''' <summary>
    ''' Context menu only set up in "SE" mode, giving mouse access to tick selected rows, tick all,
    ''' or clear all.
    ''' </summary>
    Private Sub OpcionesBotonSecundario()

        Dim myItems(2) As MenuItem

        myItems(0) = New MenuItem("Seleccionar", AddressOf OpSelection)
        myItems(1) = New MenuItem("Seleccionar Todo", AddressOf SelectAll)
        myItems(2) = New MenuItem("Limpiar Todo", AddressOf CleanAll)

        Dim myContextMenu As New ContextMenu(myItems)
        GRLista.ContextMenu = myContextMenu

    End Sub

    ''' <summary>
    ''' Resets oRowSelEspecifica to an empty copy of the result schema, then ticks every row whose
    ''' check cell reads "False". A cell whose text is neither "True" nor "False" is left alone, as
    ''' in CleanAll, OpSelection and SpaceSelection.
    ''' </summary>
    Private Sub SelectAll(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oRowSel As Infragistics.Win.UltraWinGrid.UltraGridRow

        _oRowSelEspecifica = New DataTable
        _oRowSelEspecifica = _oDs.Tables(0).Clone
        _oRowSelEspecifica.Rows.Clear()

        For Each oRowSel In GRLista.Rows
            If oRowSel.Cells(0).Value.ToString = "False" Then
                oRowSel.Cells(0).Value = True
                oRowSel.Update()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same reset as SelectAll, then unticks every row whose check cell reads "True".
    ''' </summary>
    Private Sub CleanAll(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oRowSel As Infragistics.Win.UltraWinGrid.UltraGridRow

        _oRowSelEspecifica = New DataTable
        _oRowSelEspecifica = _oDs.Tables(0).Clone
        _oRowSelEspecifica.Rows.Clear()

        For Each oRowSel In GRLista.Rows
            If oRowSel.Cells(0).Value.ToString = "True" Then
                oRowSel.Cells(0).Value = False
                oRowSel.Update()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only ticks highlighted rows that are unticked; it never unticks.
    ''' </summary>
    Private Sub OpSelection(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oRowSel As Infragistics.Win.UltraWinGrid.UltraGridRow

        _oRowSelEspecifica = New DataTable
        _oRowSelEspecifica = _oDs.Tables(0).Clone
        _oRowSelEspecifica.Rows.Clear()

        For Each oRowSel In GRLista.Rows
            If oRowSel.Cells(0).Value.ToString = "False" And oRowSel.Selected = True Then
                oRowSel.Cells(0).Value = True
                oRowSel.Update()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Called on Space in "SE" mode; flips the check cell of each highlighted row.
    ''' </summary>
    Private Sub SpaceSelection()
        Dim oRowSel As Infragistics.Win.UltraWinGrid.UltraGridRow
        _oRowSelEspecifica = New DataTable
        _oRowSelEspecifica = _oDs.Tables(0).Clone
        _oRowSelEspecifica.Rows.Clear()

        For Each oRowSel In GRLista.Rows
            If oRowSel.Selected = True Then
                If oRowSel.Cells(0).Value.ToString = "False" Then
                    oRowSel.Cells(0).Value = True
                Else
                    oRowSel.Cells(0).Value = False
                End If
                oRowSel.Update()
            End If
        Next

    End Sub

    ''' <summary>
    ''' "F8" asks the grid helper for the chosen row. "BF8" takes the first row of the result and
    ''' keeps any earlier oRowSel when the result is empty. "SE" collects checked rows into a fresh
    ''' empty clone of the result schema.
    ''' </summary>
    Private Sub CaptureSelection()

        Select Case _Tipo
            Case "F8"
                _RowSelIndex = -1
                _oRowSel = Grid.seleccion(Me.GRLista)

            Case "BF8"
                _RowSelIndex = -1
                If Not IsNothing(_oDs) Then
                    If Not _oDs.Tables(0).Rows.Count = 0 Then
                        _oRowSel = _oDs.Tables(0).Rows(0)
                    End If

                End If

            Case "SE"
                Dim i As Integer = 0

                _oRowSelEspecifica = New DataTable
                _oRowSelEspecifica = _oDs.Tables(0).Clone
                _oRowSelEspecifica.Rows.Clear()
                Grid.seleccionData(Me.GRLista, _oRowSelEspecifica)

        End Select

    End Sub

    ''' <summary>
    ''' Only a cancel marks IsCancel and sets RowSel to 0; a plain close leaves both as they were.
    ''' </summary>
    Private Sub Salir(Optional ByVal Cancel As Boolean = False)
        If Cancel Then
            _RowSelIndex = 0
            _IsCancel = True
        End If
        Me.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' With an empty grid nothing is captured, so an earlier selection stays in place.
    ''' </summary>
    Private Sub SeleccionarItem()
        If Me.GRLista.Rows.Count = 0 Then
            Exit Sub
        End If

        CaptureSelection()
    End Sub

    Private Sub cmdConsultar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConsultar.Click
        Consultar()
    End Sub

    ''' <summary>
    ''' Closes only when something was chosen: a row in "F8", at least one checked row in "SE".
    ''' Otherwise the dialog stays open, and in "BF8" this button never closes it.
    ''' </summary>
    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        SeleccionarItem()
        If Me._Tipo = "F8" And Not IsNothing(Me._oRowSel) Then
            Salir()
        End If

        If Me._Tipo = "SE" And Not IsNothing(Me.oRowSelEspecifica) Then
            If Not Me.oRowSelEspecifica.Rows.Count = 0 Then
                Salir()
            End If
        End If
    End Sub

    Private Sub lstLista_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SeleccionarItem()
    End Sub

    ''' <summary>
    ''' Closes only when _RowSelIndex is above zero.
    ''' </summary>
    Private Sub lstLista_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            If _RowSelIndex > 0 Then
                Salir()
            End If
        End If
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Salir(True)
    End Sub

    ''' <summary>
    ''' Enter resets the paging key so the query restarts from the first page; Escape closes without
    ''' the cancel flag.
    ''' </summary>
    Private Sub txtField_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtField.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            _ClaveAnterior = "''"
            Consultar()
        ElseIf Asc(e.KeyChar) = Keys.Escape Then
            Salir()
        End If
    End Sub


    ''' <summary>
    ''' Escape closes without setting IsCancel, the same as Escape in the grid or on either button.
    ''' </summary>
    Private Sub frmAssistance_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Salir()
        End If
    End Sub

    ''' <summary>
    ''' The first query runs before the form is shown, so SetForm must already have set the
    ''' provider.
    ''' </summary>
    Private Sub frmAssistance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmdAvanzar.Visible = _Paginar > 0
        Me.Consultar()
        Me.GRLista.Focus()

    End Sub

    ''' <summary>
    ''' Copies the untrimmed text into the first parameter as the user types; CapturarParametros
    ''' later overwrites it with the trimmed text. This assumes at least one parameter.
    ''' </summary>
    Private Sub txtField_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtField.TextChanged
        Dim oParam As ColParamDefStruct
        oParam = _oResProv.colParams(0)
        oParam.value = txtField.Text
        _oResProv.colParams(0) = oParam
    End Sub

    ''' <summary>
    ''' Double-click only accepts in "F8"; in "SE" rows are ticked instead.
    ''' </summary>
    Private Sub GRLista_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles GRLista.DoubleClickRow
        If _Tipo = "F8" Then
            cmdSalir_Click(sender, e)
        End If
    End Sub

    Private Sub GRLista_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles GRLista.InitializeLayout
        If _EstiloGrilla = "CLARO" Then
            With Me.GRLista
                .DisplayLayout.Override.ActiveRowAppearance.BackColor = System.Drawing.Color.Beige
                .DisplayLayout.Override.ActiveRowAppearance.ForeColor = System.Drawing.Color.Black

                .DisplayLayout.Override.SelectedCellAppearance.BackColor = System.Drawing.Color.Beige
                .DisplayLayout.Override.SelectedCellAppearance.ForeColor = System.Drawing.Color.Black

            End With
        End If
    End Sub

    ''' <summary>
    ''' Space toggles checks in "SE", Delete is swallowed, Enter accepts in "F8", Tab jumps to the
    ''' accept button, and Page Down on the last row loads the next page.
    ''' </summary>
    Private Sub GRLista_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GRLista.KeyDown
        Select Case e.KeyCode
            Case Keys.Space : If Me._Tipo = "SE" Then SpaceSelection()
            Case Keys.Delete
                e.SuppressKeyPress = True
            Case Keys.Enter
                If Me._Tipo = "F8" Then
                    cmdSalir_Click(sender, e)
                End If
            Case Keys.Escape
                Salir()
            Case Keys.Tab
                e.SuppressKeyPress = True
                Me.cmdSalir.Focus()
            Case Keys.Next
                If Not IsNothing(Me.GRLista.ActiveRow) Then
                    If Me.GRLista.ActiveRow.Index = Me.GRLista.Rows.Count - 1 Then

                        Me.cmdAvanzar_Click(sender, e)
                    End If
                End If

        End Select

    End Sub

    Private Sub cmdSalir_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdSalir.KeyDown
        If e.KeyCode = Keys.Escape Then
            Salir()
        End If
    End Sub

    Private Sub cmdCancelar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdCancelar.KeyDown
        If e.KeyCode = Keys.Escape Then
            Salir()
        End If
    End Sub

    ''' <summary>
    ''' Builds the next-page key from the first cell of the last row, doubling single quotes and
    ''' wrapping the text in quotes, e.g. O'Neil gives 'O''Neil', then queries again and returns
    ''' focus to the grid.
    ''' </summary>
    Private Sub cmdAvanzar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAvanzar.Click
        With Me.GRLista


            If .Rows.Count > 0 Then
                _ClaveAnterior = "'" & .Rows(.Rows.Count - 1).Cells(0).Text.Replace("'", "''") & "'"

                Me.Consultar()
                Me.GRLista.Focus()
            End If
        End With
    End Sub

End Class
