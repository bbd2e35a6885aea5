' Provides an editor form for the export mapping rows held by a cATRepositorioDb, each mapping an
' SQL expression for a company and area to a target field and table. SetForm must run first: it
' fills the company and area combos, stores the repository and loads every row into lvFilas.
' Selecting a list row copies its columns into the edit controls. Grabar and Eliminar send those
' controls to the repository and then reload the list, so the list always shows stored data rather
' than local edits. Cerrar releases references before closing.
Imports flGenExporta
Imports welreLix.valsaVik

Public Class frmEdtATCodigos

    Private oEmpresaInicial As Empresa
    ''' <summary>
    ''' Holds only the company passed to SetForm, keyed by its Codigo, and serves as the company
    ''' combo's data source.
    ''' </summary>
    Private oCollEmpresas As New Collection
    ''' <summary>
    ''' The fixed area list built by ObtenerAreas; it is the area combo's data source, so it must be
    ''' filled before CargarComboAreas binds it.
    ''' </summary>
    Private oColAreas As New ArrayList

    Private oEmpresaSel As flGenExporta.Empresa
    Private oAreaSel As cCodDesc
    Private oATRepositorio As cATRepositorioDb

    ''' <summary>
    ''' Index of the list row last selected, reset to -1 when the selection is empty.
    ''' </summary>
    Dim iFilaActual As Integer = -1


    ''' <summary>
    ''' Shared, so every instance replaces this with its own skin object, while the flag below makes
    ''' the skin apply only once per process.
    ''' </summary>
    Private Shared oCambioFacing As SYSADEX.Framework.cambioFacingCore
    Private Shared bCambiarSkin As Boolean = True


    Private Sub frmEdtATCodigos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub


    ''' <summary>
    ''' The repository is stored before CargarListaFilas because that call reads from it; the areas
    ''' must exist before the area combo is bound.
    ''' </summary>
    Public Sub SetForm(ByVal objEmpresa As Empresa, ByVal objATRepositorio As cATRepositorioDb)
        oEmpresaInicial = objEmpresa
        ObtenerAreas()
        CargarComboEmpresas()
        CargarComboAreas()
        oATRepositorio = objATRepositorio
        CargarListaFilas()
    End Sub

    ''' <summary>
    ''' oCollEmpresas becomes Nothing, so SetForm cannot be called again on this instance after
    ''' release.
    ''' </summary>
    Public Sub LiberarRecursos()
        oEmpresaInicial = Nothing
        oCollEmpresas.Clear()
        oCollEmpresas = Nothing
        If Not oColAreas Is Nothing Then
            oColAreas.Clear()
        End If
        oEmpresaSel = Nothing
        oAreaSel = Nothing
        oATRepositorio = Nothing
    End Sub

#Region "Skins"

    Private Sub IniciarSkin()
        'Skins
        oCambioFacing = New SYSADEX.Framework.cambioFacingCore

        oCambioFacing.Init(Me)

    End Sub
    ''' <summary>
    ''' Runs on each Paint, but the shared flag lets only the first paint of any instance in the
    ''' process apply the skin.
    ''' </summary>
    Private Sub CambioSkin()

        If Not bCambiarSkin Then Exit Sub 'si ya lo hizo ya no vuelve a hacerlo

        bCambiarSkin = False

        Dim sPathSkin As String = ""

        ' An empty skin path is passed, with white as the colour.
        oCambioFacing.setFacingWinForm(Color.White, sPathSkin, Nothing)

    End Sub

#End Region

    ''' <summary>
    ''' Sub-item positions 1 to 8 follow the column order built in CargarListaFilas: company, area,
    ''' tag, table, SQL expression, target field, target table, enabled flag.
    ''' </summary>
    Private Sub SeleccionarFila()

        iFilaActual = -1

        If lvFilas.Items.Count = 0 Then Exit Sub

        Dim oFila As ListViewItem

        With Me
            If .lvFilas.SelectedItems.Count > 0 Then
                oFila = .lvFilas.SelectedItems.Item(0)
                iFilaActual = oFila.Index
                If oFila.SubItems.Count > 0 Then

                    ClearControlesFilaActual()

                    With Me
                        .txtLinea.Text = oFila.Text
                        SelEmpresa(oFila.SubItems(1).Text)
                        SelArea(oFila.SubItems(2).Text)
                        .txtTag.Text = oFila.SubItems(3).Text
                        .txtTablaDocumentos.Text = oFila.SubItems(4).Text
                        .txtDatoSQL.Text = oFila.SubItems(5).Text
                        .txtCampoDestino.Text = oFila.SubItems(6).Text
                        .txtTablaDestino.Text = oFila.SubItems(7).Text
                        ' Only the text "1" counts as enabled; any other value leaves the box
                        ' cleared.
                        .chkHabilitado.Checked = False
                        If oFila.SubItems(8).Text = "1" Then
                            .chkHabilitado.Checked = True
                        End If
                        ' The mandatory flag is not one of the listed columns, so it is always
                        ' shown as checked for a selected row.
                        .chkObligatorio.Checked = True

                    End With
                End If
            End If
        End With

    End Sub
    ''' <summary>
    ''' Reads every control first and validates afterwards, so an empty company or expression stops
    ''' the save before the repository is touched.
    ''' </summary>
    Private Sub GrabarFilaActual()

        Dim sCodEmpresa As String
        Dim sCodArea As String
        Dim sTag As String
        Dim sTablaDocumentos As String
        Dim sCampoOrigen As String
        Dim sCampoDestino As String
        Dim sTablaDestino As String
        Dim sObligatorio As String
        Dim iHabilitado As Integer
        Dim iLinea As Integer

        With Me
            sCodEmpresa = GetCodSelCmb(.cmbEmpresa)
            sCodArea = GetCodSelCmb(.cmbArea)
            sTag = .txtTag.Text.Trim
            sTablaDocumentos = .txtTablaDocumentos.Text.Trim
            ' Line breaks in the SQL expression become spaces, so a two-line "A +" / "B" is stored
            ' as "A + B".
            sCampoOrigen = .txtDatoSQL.Text.Replace(vbCrLf, " ").Trim

            sCampoDestino = .txtCampoDestino.Text.Trim
            sTablaDestino = .txtTablaDestino.Text.Trim
            sObligatorio = IIf(.chkObligatorio.Checked, "S", "N")
            iHabilitado = IIf(.chkHabilitado.Checked, 1, 0)

            ' -1 is sent when the line box is empty or not numeric, as after Nuevo clears the
            ' controls.
            iLinea = -1
            If IsNumeric(.txtLinea.Text) Then iLinea = Integer.Parse(.txtLinea.Text)

        End With

        ' An empty document table falls back to "documento"; the area, by contrast, may be saved
        ' as an empty string.
        If sTablaDocumentos.Trim.Length = 0 Then sTablaDocumentos = "documento"

        If sCodEmpresa = "" Then
            MessageBox.Show("Debe especificar la Empresa", "GenExporta", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If sCampoOrigen = "" Then
            MessageBox.Show("Debe especificar la Expresión de Exportación", "GenExporta", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim bOk As Boolean = False
        Dim sMsj As String
        Cursor.Current = Cursors.WaitCursor
        ' The cursor is reset only after the call returns; on failure the repository's Status text
        ' is shown.
        bOk = oATRepositorio.SaveATDataMap(iLinea, sCodEmpresa, sCodArea, sTag, sTablaDocumentos, _
                    sCampoOrigen, sObligatorio, sCampoDestino, sTablaDestino, iHabilitado)
        Cursor.Current = Cursors.Default

        If Not bOk Then
            sMsj = "No pudo grabarse la fila actual: " & iLinea & ": " & vbCrLf & oATRepositorio.Status
            MessageBox.Show(sMsj, "GenExporta", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The list is reloaded from the repository so the saved row appears as stored.
        CargarListaFilas()

        MessageBox.Show("Fila Grabada", "GenExporta", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub
    Private Sub EliminarFilaActual()

        Dim iLinea As Integer = 0

        If IsNumeric(txtLinea.Text) Then iLinea = Integer.Parse(txtLinea.Text)

        If iLinea = 0 Then Exit Sub

        Dim oRes As DialogResult
        oRes = MessageBox.Show("¿Esta realmente seguro(a) que quiere eliminar la fila: " & iLinea, "GenExporta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If oRes = Windows.Forms.DialogResult.No Then Exit Sub

        Dim bOk As Boolean
        Dim sMsj As String
        Cursor.Current = Cursors.WaitCursor
        ' Only the line number identifies the row; every other filter is passed as an empty
        ' string.
        bOk = oATRepositorio.DeleteATDataMap(iLinea, "", "", "", "", "", "")
        Cursor.Current = Cursors.Default

        If Not bOk Then
            sMsj = "No pudo eliminarse la fila actual: " & iLinea & ": " & vbCrLf & oATRepositorio.Status
            MessageBox.Show(sMsj, "GenExporta", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Controls are cleared before the reload so they do not keep showing the deleted row.
        ClearControlesFilaActual()

        CargarListaFilas()

        MessageBox.Show("Fila Eliminada", "GenExporta", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Returns "" when nothing is selected; otherwise reads Codigo by late binding, which works for
    ''' both Empresa and cCodDesc items.
    ''' </summary>
    Private Function GetCodSelCmb(ByVal oCmb As ComboBox) As String
        Dim sCod As String = ""

        If oCmb.SelectedIndex = -1 Then Return sCod
        Dim oItm As Object
        oItm = oCmb.SelectedItem
        If Not oItm Is Nothing Then
            sCod = oItm.Codigo
        End If
        Return sCod
    End Function

    Private Sub SelEmpresa(ByVal sCodEmpresa As String)

        Dim iSel As Integer = -1
        Dim oColEmpresas As Collection
        oColEmpresas = cmbEmpresa.DataSource

        If Not oColEmpresas Is Nothing Then
            iSel = elvavelUtils.GetIndexInCollection(oColEmpresas, sCodEmpresa)
            If iSel >= 0 Then
                ' The position from GetIndexInCollection is lowered by one before use, so a
                ' returned 1 selects combo item 0; a negative result stays -1 and clears the
                ' selection.
                iSel -= 1
            End If
        End If

        cmbEmpresa.SelectedIndex = iSel

    End Sub

    ''' <summary>
    ''' Same conversion as SelEmpresa, applied to the area list.
    ''' </summary>
    Private Sub SelArea(ByVal sCodArea As String)
        Dim iSel As Integer = -1
        Dim oColAreas As ArrayList = cmbArea.DataSource
        If Not oColAreas Is Nothing Then
            iSel = elvavelUtils.GetIndexInCollection(oColAreas, sCodArea)
            If iSel >= 0 Then
                iSel -= 1
            End If
        End If
        cmbArea.SelectedIndex = iSel
    End Sub
    Private Sub CargarListaFilas()
        ' Una columna por campo de ATCodigos, en el orden en que SeleccionarFila los lee.
        Dim sCampos() As String = {"Linea", "Empresa", "Area", "Tag", "Tabla", "DatoSql", "Campo_Destino", "Tabla_Destino", "Habilitado"}
        Dim oDs As DataSet
        Dim oDr As DataRow
        Dim oFila As ListViewItem
        Dim i As Integer

        ' The field list is joined as "Linea, Empresa, ..." and the result columns are later read
        ' by position, so the query must return them in this order.
        oDs = oATRepositorio.GetDCDataMap("", , , , , String.Join(", ", sCampos), True)
        ' On failure the method exits before clearing, so the list keeps its previous rows.
        If oDs Is Nothing Then
            MessageBox.Show("No pudo cargarse la especificación: " & oATRepositorio.Status, "GenExporta", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        With lvFilas
            .BeginUpdate()
            .Items.Clear()
            ' Columns are created only on the first load; later reloads clear just the items.
            If .Columns.Count = 0 Then
                .View = View.Details
                .FullRowSelect = True
                .MultiSelect = False
                For i = 0 To sCampos.Length - 1
                    ' The SQL expression column is 240 wide, every other column 80.
                    .Columns.Add(sCampos(i), IIf(sCampos(i) = "DatoSql", 240, 80))
                Next
            End If
            For Each oDr In oDs.Tables(0).Rows
                ' Column 0 becomes the item text and columns 1 to 8 its sub-items, with each value
                ' converted through GetDbVal to a string.
                oFila = .Items.Add(CStr(elvavelUtils.GetDbVal(oDr(0), "String")))
                For i = 1 To sCampos.Length - 1
                    oFila.SubItems.Add(CStr(elvavelUtils.GetDbVal(oDr(i), "String")))
                Next
            Next
            .EndUpdate()
        End With
    End Sub
    ''' <summary>
    ''' Only text boxes and check boxes are cleared; the company and area combos keep their
    ''' selection.
    ''' </summary>
    Private Sub ClearControlesFilaActual()
        With Me
            .txtLinea.Text = ""
            .txtTablaDestino.Text = ""
            .txtTablaDocumentos.Text = ""
            .txtTag.Text = ""
            .txtDatoSQL.Text = ""
            .txtCampoDestino.Text = ""
            .chkHabilitado.Checked = False
            .chkObligatorio.Checked = False
        End With
    End Sub

    ''' <summary>
    ''' Builds four fixed areas whose code and description are the same text.
    ''' </summary>
    Private Sub ObtenerAreas()
        Dim oArea As cCodDesc
        Dim sAreas As String

        sAreas = "COMPRAS"
        oArea = New cCodDesc(sAreas, sAreas, Nothing)
        oColAreas.Add(oArea)

        sAreas = "VENTAS"
        oArea = New cCodDesc(sAreas, sAreas, Nothing)
        oColAreas.Add(oArea)

        sAreas = "IMPORTACIONES"
        oArea = New cCodDesc(sAreas, sAreas, Nothing)
        oColAreas.Add(oArea)

        sAreas = "EXPORTACIONES"
        oArea = New cCodDesc(sAreas, sAreas, Nothing)
        oColAreas.Add(oArea)

    End Sub
    Private Sub ControlsToObjects()

        With Me
        End With
    End Sub
    ''' <summary>
    ''' Only the initial company is offered, so every saved row uses it unless SelEmpresa fails to
    ''' match and clears the selection.
    ''' </summary>
    Private Sub CargarComboEmpresas()

        oCollEmpresas.Clear()
        oCollEmpresas.Add(oEmpresaInicial, oEmpresaInicial.Codigo)

        With cmbEmpresa
            .Items.Clear()
            .DataSource = oCollEmpresas
            .ValueMember = "Codigo"
            .DisplayMember = "RazonSocial"
        End With

    End Sub

    Private Sub CargarComboAreas()

        With cmbArea
            .DataSource = oColAreas
            .ValueMember = "Codigo"
            .DisplayMember = "Descripcion"
        End With

    End Sub

    ''' <summary>
    ''' References are released before Close so the closing form no longer holds the repository or
    ''' the company.
    ''' </summary>
    Private Sub Cerrar()
        LiberarRecursos()
        Close()
    End Sub

    Private Sub btnCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrar.Click
        Cerrar()
    End Sub

    Private Sub lvFilas_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvFilas.SelectedIndexChanged
        SeleccionarFila()
    End Sub

    Private Sub btnGrabar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGrabar.Click
        GrabarFilaActual()
    End Sub

    Private Sub btnNuevo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNuevo.Click
        ClearControlesFilaActual()
    End Sub

    Private Sub btnEliminar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEliminar.Click
        EliminarFilaActual()
    End Sub

    Public Sub New()
        ' The skin framework's global settings receive their licence text before the skin object
        ' is created.
        Dim oSkin As New XtremeSkinFramework.SkinFrameworkGlobalSettingsClass()
        oSkin.License = "Skin Framework Control Copyright (c) 2003-2016 Codejock Software" & vbCrLf & _
            "PRODUCT-ID: Codejock.SkinFramework.ActiveX.v17.0" & vbCrLf & _
            "VALIDATE-CODE: XXX-XXX-XXX-XXX"

        ' The skin object is initialised before InitializeComponent creates the controls.
        IniciarSkin()

        InitializeComponent()

    End Sub

    Private Sub frmEdtATCodigos_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        CambioSkin()
    End Sub
End Class
