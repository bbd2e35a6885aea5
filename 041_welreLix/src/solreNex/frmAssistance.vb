' Implements a lookup dialog that builds a row of parameter boxes from a result provider, runs the
' provider's query and shows the result in a grid, from which the caller reads the chosen data
' after the form closes. SetForm stores the provider and lays out one label and textbox per entry
' in colParams. Load, Enter and the Consultar button all run Consultar, which copies the typed
' values back into colParams, fetches a DataSet and binds its first table through the GridInfra
' helper. Tipo picks the result: "F8" fills oRowSel with one row, "SE" adds a check column and
' fills oRowSelEspecifica with the checked rows, and "BF8" skips the grid and takes the first
' returned row. Tipo, the paging properties and EstiloGrilla must be set before SetForm and before
' the form is shown, because layout, menus and the first query all read them.
Imports System.xml
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Namespace solreNex
Public Class frmAssistance : Inherits System.Windows.Forms.Form

	''' <summary>
	''' Shared by every instance of the form; each constructor replaces it with a new object
	''' initialised on the newest form.
	''' </summary>
	Private Shared oCambioFacing As SYSADEX.Framework.cambioFacingCore

	Private Sub IniciarSkin()
		' Cambio de skin
		oCambioFacing = New SYSADEX.Framework.cambioFacingCore()
		oCambioFacing.Init(Me)
	End Sub

	''' <summary>
	''' Shared and never set back to True, so only the first Paint of the first form in the process
	''' applies the skin; later forms skip it.
	''' </summary>
	Private Shared bCambiarSkin As Boolean = True
	Private Sub CambioSkin()
		If Not bCambiarSkin Then Exit Sub
		bCambiarSkin = False
		Dim patron As String = ""
		oCambioFacing.setFacingWinForm(Color.White, patron, Nothing)
	End Sub


	''' <summary>
	''' Skin setup runs before InitializeComponent, so Init receives the form before its designer
	''' controls exist.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'Call seteo del skin FRAMEWORKTFC
		Dim oSkinGlobal As XtremeSkinFramework.SkinFrameworkGlobalSettings
		oSkinGlobal = New XtremeSkinFramework.SkinFrameworkGlobalSettings
		oSkinGlobal.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & vbCrLf & _
		    "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & vbCrLf & _
		    "VALIDATE-CODE: <VALIDATE-CODE>"

		' Cambio de skin
		IniciarSkin()

		InitializeComponent()

	End Sub


	Private Sub frmAssistance_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
		CambioSkin()
	End Sub

	'-- atributos privados

	Private _IsChecks As Boolean = True
	''' <summary>
	''' Separator handed to RefreshDisplay; SetForm defaults it to ";".
	''' </summary>
	Private _sSep As String = ""
	Private _oResProv As IResultProvider
	Private _colLabels As New ArrayList
	Private _colTexts As New ArrayList
	''' <summary>
	''' Pixel gap added between parameter columns once the running offset is non-zero.
	''' </summary>
	Private _SepCtrParams As Integer = 2
	Private _Tipo As String = "F8"
	''' <summary>
	''' Set to -1 each time a selection is captured for F8 or BF8, and to 0 by a cancel.
	''' </summary>
	Private _RowSelIndex As Long = -1
	Private _IsCancel As Boolean = False
	Private _oRowSel As DataRow
	Private _oRowSelEspecifica As DataTable
	Private _oDs As DataSet = Nothing
	''' <summary>
	''' Page size sent to the provider; zero or less turns paging off and hides the Avanzar button.
	''' </summary>
	Private _Paginar As Integer
	Private _ClavePagina As String
	''' <summary>
	''' Key after which the next page starts; the literal "''" marks the first page.
	''' </summary>
	Private _ClaveAnterior As String
	Private _EstiloGrilla As String ' SC-34383

	' 24/06/2008. Prevencion de mensaje error. 
	' Bug #12000
	Private _MsgShowWindow As Boolean = True
	Private _MsgError As String = ""

	''' <summary>
	''' One delegate instance attached to every generated parameter box, so Enter and Escape there
	''' behave the same as in txtField.
	''' </summary>
	Private oEventHandler As New KeyPressEventHandler(AddressOf txtField_KeyPress)

#Region " Propiedades publicas "

	' 24/06/2008. Prevencion de mensaje error. 
	' Bug #12000
	''' <summary>
	''' Desactiva mensajes (ventanas MsgBox) originados en esta clase.
	''' </summary>
	Property MsgShowWindow() As Boolean
		Get
			Return _MsgShowWindow
		End Get
		Set(ByVal Value As Boolean)
			_MsgShowWindow = Value
		End Set
	End Property
	''' <summary>
	''' Permite captura el mensaje de error desarrollado en la consulta de datos.
	''' </summary>
	Property MsgError() As String
		Get
			Return _MsgError
		End Get
		Set(ByVal Value As String)
			_MsgError = Value
		End Set
	End Property

	''' <summary>
	''' Holds -1 after a capture and 0 after a cancel; it is not a grid row position.
	''' </summary>
	ReadOnly Property RowSel() As Long
		Get
			Return _RowSelIndex
		End Get
	End Property
	ReadOnly Property IsCancel() As Boolean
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
	Property Tipo() As String
		Get
			Return _Tipo
		End Get
		Set(ByVal Value As String)
			_Tipo = Value
		End Set
	End Property
	Property Paginar() As Integer
		Get
			Return _Paginar
		End Get
		Set(ByVal Value As Integer)
			_Paginar = Value
		End Set
	End Property
	Property ClavePagina() As String
		Get
			Return _ClavePagina
		End Get
		Set(ByVal Value As String)
			_ClavePagina = Value
		End Set
	End Property
	Property ClaveAnterior() As String
		Get
			Return _ClaveAnterior
		End Get
		Set(ByVal Value As String)
			_ClaveAnterior = Value
		End Set
	End Property

	' SC-34383
	''' <summary>Setea estilo de grilla.</summary>
	Property EstiloGrilla() As String
		Get
			Return _EstiloGrilla
		End Get
		Set(ByVal Value As String)
			_EstiloGrilla = Value
		End Set
	End Property

#End Region

#Region " Contrato "

	'---- Seteo del asistente
	''' <summary>
	''' Setea informacion de asistente para poblar el objeto de IResultProvider obtenido del contrato
	''' </summary>
	''' <param name="oResProv">Objeto con informacion para el asistente</param>
	''' <param name="sCaption">Encabezado de asistente.</param>
	''' <param name="IsChecks">
	''' Indica si es F8 o SE
	''' F8: Puede volver valores en forma concatenada de grilla (CSV)
	''' SE: Puede volver valores en forma de DataTable con datos de seleccion de grilla
	''' </param>
	''' <param name="sSep">Separador de valores retornados.</param>
	Public Sub SetForm(ByRef oResProv As IResultProvider, _
	  Optional ByVal sCaption As String = "", _
	  Optional ByVal IsChecks As Boolean = False, _
	  Optional ByVal sSep As String = ";")

		'--0. seteos generales
		_oResProv = oResProv
		' Called again on the same form, the lists start empty, and the layout is rebuilt from the
		' new provider.
		_IsChecks = IsChecks
		_sSep = sSep
		_colLabels.Clear()
		_colTexts.Clear()
		_IsCancel = False

		'--1. Setea caption
		If sCaption.Trim.Length = 0 Then sCaption = "Asistencia"
		Me.Text = sCaption

		'--2. Setea atributos visibles de asistente
		If Not _IsChecks Then
			Me.cmdInvSel.Visible = False
			Me.cmdSelTodo.Visible = False
		End If

		' Tipo must already be "SE" here for the grid to get its check context menu.
		If Tipo = "SE" Then : OpcionesBotonSecundario()
		End If

		'--3. Setea parametros
		SetDisplayParams()

	End Sub


	' Libera memoria.
	Public Sub Free()

		' Disposes the form, so it cannot be shown again after this call.
		With Me

			._oRowSel = Nothing

			If Not Me._oDs Is Nothing Then ._oDs.Clear()
			Me._oDs = Nothing

			.Dispose()

		End With

	End Sub


	Public Sub Consultar()

		Try

			' Seteo parametros
			CapturarParametros()

			' Passes the page size, the key column and the last key so the provider can return the
			' next slice.
			_oDs = _oResProv.GetResult("", _Paginar, _ClavePagina, _ClaveAnterior)

			'Chequea si trajo algo
			If _oDs.Tables.Count = 0 Then
				_MsgError = "No se pueden recuperar datos para la consulta requerida."
				If _MsgShowWindow Then MessageBox.Show(_MsgError, Me.Text)
				Exit Sub
			End If

			If _Tipo <> "BF8" Then   'Se setea luego de la grilla para que el cursor quede en la grilla
				If _Paginar > 0 Then
					' A full page means more rows may follow, so Avanzar is enabled: with Paginar
					' 50, 50 rows enable it and 37 rows disable it.
					If _oDs.Tables(0).Rows.Count = _Paginar Then
						cmdAvanzar.Enabled = True
						Me.RefreshDisplay(_oDs, Me._IsChecks, Me._sSep)
						' Any key other than the first-page marker means a later page, so
						' returning to the start is allowed.
						If ClaveAnterior <> "''" Then
							cmdIniciar.Enabled = True
						Else
							cmdIniciar.Enabled = False
						End If
					Else
						cmdAvanzar.Enabled = False
						Me.RefreshDisplay(_oDs, Me._IsChecks, Me._sSep)
						If ClaveAnterior <> "''" Then
							cmdIniciar.Enabled = True
						Else
							cmdIniciar.Enabled = False
						End If
					End If
				Else
					Me.RefreshDisplay(_oDs, Me._IsChecks, Me._sSep)
				End If
			Else
				' BF8 never binds the grid; it takes the first row of the result directly.
				Me.CaptureSelection()
			End If

		Catch ex As Exception
			' Every failure, including a provider error, ends here; the message is kept in
			' MsgError and a box is shown only when MsgShowWindow is True.
			_MsgError = ex.Message
			If _MsgShowWindow Then MessageBox.Show(ex.Message, Me.Text)
		End Try

	End Sub

#End Region

	''' <remarks>
	''' Sabemos que esta creado el objeto _oResProv
	''' Si no hay parametros capturados no hay que setear
	''' </remarks>
	Private Sub SetDisplayParams()

		' A provider without parameters keeps the designer's single label and textbox as they are.
		If _oResProv.colParams Is Nothing Then Exit Sub

		' default values definidos para que el compilador no se pueda quejar
		Dim ctrLabel As Label
		Dim ctrTextBox As TextBox
		Dim colParamDef As New ColParamDefStruct
		Dim i As Integer
		Dim iOffset As Integer = 0


		' The first pass reuses lblFieldName and txtField; later passes create new controls.
		For i = 0 To _oResProv.colParams.Count - 1
			' Setea controles
			If iOffset = 0 Then
				' La primera vez utiliza los ya creados
				ctrLabel = lblFieldName
				ctrTextBox = txtField
			Else
				ctrLabel = New Label
				ctrTextBox = New TextBox
			End If

			' Setea propiedades generales
			With ctrLabel
				.Visible = True
				' Alineaciones diferentes
				.Top = lblFieldName.Top
				.Height = lblFieldName.Height
				.BackColor = System.Drawing.Color.Transparent
			End With


			' Toma parametro
			colParamDef = CType(_oResProv.colParams(i), ColParamDefStruct)
			Dim iWidth As Short
			' A positive length gives width length minus 1; otherwise size is used.
			If colParamDef.length > 0 Then
				iWidth = colParamDef.length - 1
			Else
				iWidth = colParamDef.size
			End If
			With ctrLabel
				.Width = iWidth
				If i >= 0 Then
					If Tipo = "SE" Then
						If i = 0 Then
							.Left = lblFieldName.Left + iOffset + 40
						Else
							.Left = lblFieldName.Left + iOffset
						End If
					Else
						If i = 0 Then
							.Left = lblFieldName.Left + iOffset + 17
						Else
							.Left = lblFieldName.Left + iOffset
						End If
					End If
					' Worked example outside SE with widths 80, 60 and 100: the first label sits
					' at base+17 and the offset becomes 80; the second at base+80, offset
					' 80+2+60=142; the third at base+142, offset 142+2+100=244.
					iOffset = iOffset + IIf(iOffset = 0, 0, _SepCtrParams) + iWidth
				End If

				' "LEFT" and "RIGHT" select that side; any other value centres the text, always
				' bottom-aligned so the caption sits on its box.
				Select Case colParamDef.Alignment
					Case "LEFT"
						.TextAlign = ContentAlignment.BottomLeft
					Case "RIGHT"
						.TextAlign = ContentAlignment.BottomRight
					Case Else
						.TextAlign = ContentAlignment.BottomCenter
				End Select
				.SendToBack()
			End With

			With ctrTextBox
				.Visible = True
				.Top = txtField.Top
				.Height = txtField.Height
				.Width = iWidth
				.Left = ctrLabel.Left
			End With

			ctrLabel.Text = colParamDef.name

			' A Nothing value shows as an empty box.
			If Not colParamDef.value Is Nothing Then
				ctrTextBox.Text = CType(colParamDef.value, String)
			Else
				ctrTextBox.Text = ""
			End If

			_colLabels.Add(ctrLabel)
			_colTexts.Add(ctrTextBox)

			If i >= 0 Then
				Me.panParametros.Controls.Add(ctrLabel)
				Me.panParametros.Controls.Add(ctrTextBox)
				If Tipo = "SE" Then
					' With the offset of 244 from the example, the panel becomes 294 wide outside
					' SE or 309 in SE.
					panParametros.Width = iOffset + 65
				Else
					panParametros.Width = iOffset + 50
				End If
			End If

			' txtField is already wired through Handles, so attaching the handler again would make
			' Enter run the query twice.
			If Not ctrTextBox Is txtField Then AddHandler ctrTextBox.KeyPress, oEventHandler

			' A parameter's Visible flag only enables or disables its controls; every parameter is
			' still shown.
			ctrTextBox.Enabled = colParamDef.Visible
			ctrLabel.Enabled = colParamDef.Visible

		Next

		' Form width follows the final offset: 244 gives 314 outside SE and 329 in SE.
		If Tipo = "SE" Then
			Me.Width = iOffset + 85
		Else
			Me.Width = iOffset + 70
		End If

	End Sub


	''' <summary>
	''' Reads the boxes back into colParams just before each query; the text is trimmed.
	''' </summary>
	Private Sub CapturarParametros()

		If _oResProv.colParams Is Nothing Then Exit Sub

		Dim ctrTextBox As Control
		Dim colParamDef As New ColParamDefStruct
		Dim i, j As Integer
		Dim sTextoFiltro As String = "%"
		Dim sTexto As String

		For i = 0 To _oResProv.colParams.Count - 1

			' Toma parametro
			colParamDef = CType(_oResProv.colParams(i), ColParamDefStruct)

			If colParamDef.Visible Then
				' Every parameter has its own box, at the same index i.
				ctrTextBox = CType(_colTexts(i), Control)
				colParamDef.value = ctrTextBox.Text.Trim
				j += 1
			End If

			' 27/12/2007. Archivo: frmAssistance.vb Bug #9994
			' FIX: Agregado de %
			If colParamDef.pType = "String" And Trim(colParamDef.value).Length > 0 Then
				sTexto = CType(colParamDef.value, String)
				' Disabled parameters keep their stored value unchanged.
				If colParamDef.Visible Then
					' Remueve apostrofes
					If sTexto.IndexOf("'") >= 0 Then
						colParamDef.value = sTexto.Replace("'", "")
						sTexto = CType(colParamDef.value, String)
					End If
					' Concatena %
					If sTexto.IndexOf(sTextoFiltro) < 0 Then
						colParamDef.value = _
						  sTextoFiltro & colParamDef.value & sTextoFiltro
					End If
				End If
			End If

			' Stores the edited entry back at its index so the provider reads the new value.
			_oResProv.colParams(i) = colParamDef

		Next

	End Sub


	Friend WithEvents TextoGrid As New Infragistics.Win.UltraWinEditors.UltraTextEditor
	Friend WithEvents ControlF8 As New Infragistics.Win.UltraWinEditors.UltraTextEditor
	Friend WithEvents Check As New Infragistics.Win.UltraWinEditors.UltraCheckEditor
	Private Grid As New GridInfra
	Private Sub RefreshDisplay(ByRef oDs As DataSet, Optional ByVal sLstFields As String = "", Optional ByVal sLstHeaders As String = "", Optional ByVal IsChecks As Boolean = False, Optional ByVal sSep As String = ";")

		Dim Checks As Boolean = False
		Dim Alineacion As System.Windows.Forms.HorizontalAlignment = HorizontalAlignment.Center

		' The helper is cleared before each load so columns from the previous result do not
		' remain.
		Grid.GridClear()
		' An empty result is bound directly, with no column setup.
		If oDs.Tables(0).Rows.Count = 0 Then
			GRLista.DataSource = oDs.Tables(0)
		Else
			Dim col As New ColParamDefStruct
			Dim sLst() As String
			sLstFields = _oResProv.GetLstFieldNames
			Dim index1 As Integer
			Dim cantColums As Integer
			'seteo la grilla segun corresponda
			sLst = Nothing
			With GRLista
				If Not _oResProv.colColumns Is Nothing Then
					If _oResProv.colColumns.Count > 0 Then
						Checks = True
						sLst = Split(sLstFields, sSep)
					Else
						cantColums = 0
					End If
				End If
				index1 = 0
				' In SE a boolean check column is inserted at position 0, which is why every
				' selection handler reads Cells(0).
				If Tipo = "SE" Then
					Grid.PropiedadesGrid(Me.GRLista, index1, " ", " ", Check, GetType(Boolean), 10, False, "Center", False)
					index1 = index1 + 1
				End If
				If Checks Then
					For Each obj As Object In _oResProv.colColumns
						col = CType(obj, ColParamDefStruct)
						' Disabled columns get width 0 and keep the full source name.
						If Not col.Visible Then
							Grid.PropiedadesGrid(Me.GRLista, index1, col.name, col.sourceColumn, Me.TextoGrid, GetType(System.String), 0, col.key, col.Alignment, True)
							index1 += 1
							cantColums = cantColums + 1

						Else
							' Visible columns drop the prefix up to the first dot: "t.codigo"
							' gives InStr 2 and Mid from 3, which is "codigo"; a name without a
							' dot is kept whole.
							Grid.PropiedadesGrid(Me.GRLista, index1, col.name, Mid(col.sourceColumn, InStr(col.sourceColumn, ".") + 1, col.sourceColumn.Length - InStr(col.sourceColumn, ".") + 1), Me.TextoGrid, GetType(System.String), col.length, col.key, col.Alignment, True)
							index1 += 1
							cantColums = cantColums + 1
						End If
					Next

				End If
				Grid.GridAddDatatable(oDs.Tables(0), Tipo)
				' The grid is bound to the table the helper builds, not to the provider's table
				' itself.
				Me.GRLista.DataSource = Grid.TypesTableADD(Me.GRLista)
			End With
		End If

	End Sub

	Private Sub OpcionesBotonSecundario()

		Dim miMenu As System.Windows.Forms.MenuItem()
		ReDim miMenu(2)
		Dim miMenuSeleccionar As System.Windows.Forms.MenuItem
		Dim miMenuDeselecionar As System.Windows.Forms.MenuItem
		Dim miMenuEliminar As System.Windows.Forms.MenuItem

		miMenuSeleccionar = New System.Windows.Forms.MenuItem("Seleccionar", AddressOf OpSelection)
		miMenuDeselecionar = New System.Windows.Forms.MenuItem("Seleccionar Todo", AddressOf SelectAll)
		miMenuEliminar = New System.Windows.Forms.MenuItem("Limpiar Todo", AddressOf CleanAll)
		miMenu(0) = miMenuSeleccionar
		miMenu(1) = miMenuDeselecionar
		miMenu(2) = miMenuEliminar

		Dim menuContextual As New System.Windows.Forms.ContextMenu(miMenu)
		Me.GRLista.ContextMenu = menuContextual

	End Sub
	Private Sub SelectAll(ByVal sender As Object, ByVal e As System.EventArgs)

		' Each menu action resets the returned table to an empty copy of the result's columns, so
		' a selection captured earlier is discarded.
		Me._oRowSelEspecifica = New DataTable
		Me._oRowSelEspecifica = Me._oDs.Tables(0).Clone

		Me._oRowSelEspecifica.Rows.Clear()

		' Recorre las filas de la grilla preguntando si esta chequeada y marco las que no lo estan
		Dim oRow As UltraGridRow
		For Each oRow In Me.GRLista.Rows

			' The check value is compared as text, so a cell holding "False" counts as unchecked.
			If oRow.Cells(0).Value.ToString = "False" Then
				oRow.Cells(0).Value = True
				' Update commits the changed cell to the bound data before the next row.
				oRow.Update()
			End If

		Next

	End Sub
	Private Sub CleanAll(ByVal sender As Object, ByVal e As System.EventArgs)

		Me._oRowSelEspecifica = New DataTable
		Me._oRowSelEspecifica = Me._oDs.Tables(0).Clone

		Me._oRowSelEspecifica.Rows.Clear()

		' Recorre las filas de la grilla preguntando si esta chequeada y desmarco las que lo estan
		Dim oRow As UltraGridRow
		For Each oRow In Me.GRLista.Rows

			If oRow.Cells(0).Value.ToString = "True" Then
				oRow.Cells(0).Value = False
				oRow.Update()
			End If

		Next

	End Sub
	Private Sub OpSelection(ByVal sender As Object, ByVal e As System.EventArgs)

		Me._oRowSelEspecifica = New DataTable
		Me._oRowSelEspecifica = Me._oDs.Tables(0).Clone

		Me._oRowSelEspecifica.Rows.Clear()

		' Recorre las filas de la grilla preguntando si esta chequeada y marco las seleccionadas que no lo estan
		Dim oRow As UltraGridRow
		For Each oRow In Me.GRLista.Rows

			' Only rows that are both unchecked and highlighted change.
			If oRow.Cells(0).Value.ToString = "False" And oRow.Selected Then
				oRow.Cells(0).Value = True
				oRow.Update()
			End If

		Next

	End Sub

	''' <summary>
	''' Toggles each highlighted row; any value other than "False" becomes False.
	''' </summary>
	Private Sub SpaceSelection()
		'Si se apreta espcio marco o desmarco lo que esta seleccioando
		Me._oRowSelEspecifica = New DataTable
		Me._oRowSelEspecifica = Me._oDs.Tables(0).Clone

		Me._oRowSelEspecifica.Rows.Clear()

		Dim oRow As UltraGridRow
		For Each oRow In Me.GRLista.Rows
			If oRow.Selected Then
				If oRow.Cells(0).Value.ToString = "False" Then
					oRow.Cells(0).Value = True
				Else
					oRow.Cells(0).Value = False
				End If
				oRow.Update()
			End If
		Next
	End Sub

	Private Sub CaptureSelection()

		Dim iIndex As Integer

		Select Case _Tipo
			Case "F8"
				_RowSelIndex = -1
				' The helper returns the chosen row from the grid.
				_oRowSel = Grid.seleccion(GRLista)

			Case "BF8"
				_RowSelIndex = -1
				If Not IsNothing(_oDs) Then
					' When the result is empty, _oRowSel keeps whatever it held before.
					If _oDs.Tables(0).Rows.Count <> 0 Then _oRowSel = _oDs.Tables(0).Rows(0)
				End If

			Case "SE"
				' Setea elementos de la grilla que esten marcados con espacio
				iIndex = 0

				' Genera estructura de retorno
				Me._oRowSelEspecifica = New DataTable
				' Starts from an empty table with the result's columns; the helper then adds the
				' checked rows.
				Me._oRowSelEspecifica = Me._oDs.Tables(0).Clone
				Me._oRowSelEspecifica.Rows.Clear()

				' Levanta las filas seleccionadas
				Grid.seleccionData(GRLista, Me._oRowSelEspecifica)


		End Select

	End Sub

	''' <summary>
	''' Only a call with Cancel sets IsCancel; the Escape handlers call without it, so for them
	''' IsCancel stays False.
	''' </summary>
	Private Sub Salir(Optional ByVal Cancel As Boolean = False)
		If Cancel Then
			_RowSelIndex = 0
			_IsCancel = True
		End If
		Me.Close()
	End Sub
	Private Sub SeleccionarItem()
		' With an empty grid nothing is captured and the earlier selection values remain.
		If GRLista.Rows.Count = 0 Then
			Exit Sub
		Else
			CaptureSelection()
		End If

	End Sub
	Private Sub cmdConsultar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConsultar.Click
		Consultar()
	End Sub
	Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
		Dim bconSeleccion As Boolean
		SeleccionarItem()
		' The form closes only for F8 with a row, or for SE with at least one checked row;
		' otherwise it stays open.
		bconSeleccion = _Tipo = "F8" And (Not IsNothing(_oRowSel))
		If bconSeleccion Then
			Salir()
		End If
		bconSeleccion = _Tipo = "SE" And (Not IsNothing(_oRowSelEspecifica))
		If bconSeleccion Then
			If _oRowSelEspecifica.Rows.Count <> 0 Then
				Salir()
			End If
		End If
	End Sub

	Private Sub lstLista_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		SeleccionarItem()
	End Sub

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

	Private Sub txtField_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtField.KeyPress

		' Enter resets paging to the first page before querying; Escape closes without the cancel
		' flag.
		If Asc(e.KeyChar) = 13 Then
			_ClaveAnterior = "''"
			Consultar()
		ElseIf Asc(e.KeyChar) = 27 Then
			Salir()
		End If
	End Sub

	Private Sub frmAssistance_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		If e.KeyCode = Keys.Escape Then
			Salir()
		End If
	End Sub

	Private Sub frmAssistance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		cmdAvanzar.Visible = _Paginar > 0
		Me.Consultar()
		Me.GRLista.Focus()
	End Sub

	''' <summary>
	''' txtField is always the box of the first parameter, so only index 0 is updated while the user
	''' types.
	''' </summary>
	Private Sub txtField_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtField.TextChanged
		' Does nothing unless colParams has at least one entry. SetDisplayParams sets txtField.Text, which also
		' fires this.
		If _oResProv.colParams Is Nothing OrElse _oResProv.colParams.Count = 0 Then Exit Sub
		Dim col As ColParamDefStruct = CType(_oResProv.colParams(0), ColParamDefStruct)
		col.value = txtField.Text
		_oResProv.colParams(0) = col
	End Sub

	''' <summary>
	''' In F8 a double-click acts like the accept button.
	''' </summary>
	Private Sub GRLista_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles GRLista.DoubleClickRow
		If _Tipo = "F8" Then Me.cmdSalir_Click(sender, e)
	End Sub


	Private Sub GRLista_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles GRLista.InitializeLayout
		' SC-34383
		If _EstiloGrilla = "CLARO" Then
			Me.GRLista.DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.Beige
			Me.GRLista.DisplayLayout.Override.ActiveRowAppearance.ForeColor = Color.Black

			Me.GRLista.DisplayLayout.Override.SelectedCellAppearance.BackColor = Color.Beige
			Me.GRLista.DisplayLayout.Override.SelectedCellAppearance.ForeColor = Color.Black
		End If
	End Sub

	Public Sub HabilitaSortGrid()
		' Header clicks then sort, and several columns can be combined.
		GRLista.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti
	End Sub


	Private Sub GRLista_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GRLista.KeyDown

		Select Case e.KeyCode

			Case Keys.Space
				If _Tipo = "SE" Then SpaceSelection()

			Case Keys.Delete
				' Delete is swallowed so the grid cannot remove rows from the keyboard.
				e.SuppressKeyPress = True

			Case Keys.Enter
				If _Tipo = "F8" Then Me.cmdSalir_Click(sender, e)

			Case Keys.Escape
				Salir()
			Case Keys.Tab
				' Tab goes straight to the accept button instead of moving between cells.
				e.SuppressKeyPress = True
				Me.cmdSalir.Focus()

			Case Keys.PageDown
				'Funcion de paginacion media. 
				'Solo funciona si la grilla esta paginada.
				If Not IsNothing(Me.GRLista.ActiveRow) Then
					' PageDown on the last row loads the next page, but only while paging is on
					' and Avanzar is enabled.
					If Me.GRLista.ActiveRow.Index = Me.GRLista.Rows.Count - 1 AndAlso _Paginar > 0 AndAlso cmdAvanzar.Enabled Then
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

	Private Sub cmdAvanzar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAvanzar.Click
		With Me.GRLista
			If .Rows.Count > 0 Then
				' The key is the text of the ClavePagina cell in the last grid row, with
				' apostrophes doubled and wrapped in quotes: O'Neil gives 'O''Neil'.
				_ClaveAnterior = "'" & Replace(.Rows(.Rows.Count - 1).Cells(Trim(Me.ClavePagina)).Text, "'", "''") & "'"
				Me.Consultar()
				Me.GRLista.Focus()
			End If
		End With
	End Sub

	Private Sub panParametros_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles panParametros.Click

	End Sub

	Private Sub cmdIniciar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdIniciar.Click
		With Me.GRLista
			If .Rows.Count > 0 Then
				' Resets to the first-page marker; Consultar then disables this button.
				_ClaveAnterior = "''"
				Me.Consultar()
				Me.GRLista.Focus()
			End If
		End With
	End Sub
End Class
End Namespace
