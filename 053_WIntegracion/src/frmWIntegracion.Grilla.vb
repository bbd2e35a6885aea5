' Sets up the document grid and drives the filter controls used to pick documents for integration.
' Choosing a system from the menu records `tSistema`, reloads document types and reapplies
' configuration. Choosing an origin document type loads the types that can follow it and enables
' the account, number and date filters. The account lookup fills `DTCTACTE`, `gridCtaCte` and the
' quoted list in `GrupoCtaCte`. The two number lookups then build their account filter from the
' rows of `gridCtaCte`, and `btnLeer` runs `ConsultarDoctos` and preselects the first result.
' `TipoDocumentosMG` is state shared across these steps: its current-type list is set when the
' origin changes and read later by the account lookup.
Imports System.Data.SqlClient
Imports elvavelBLPOSCore


Partial Public Class frmWIntegracion
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared `WithEvents` so the `Handles GrdDoctosWZ...` clauses below bind to it; its band 0
    ''' must hold the 27 column keys created in `inicializacionGrilla`, because the layout code
    ''' indexes them by name.
    ''' </summary>
    Private WithEvents GrdDoctosWZ As Infragistics.Win.UltraWinGrid.UltraGrid
    ''' <summary>
    ''' Lists the accounts picked in the account lookup; the number lookups read the first cell of
    ''' each of its rows to build their account filter.
    ''' </summary>
    Private WithEvents gridCtaCte As Infragistics.Win.UltraWinGrid.UltraGrid


    ''' <summary>
    ''' Gives the document grid its 27 read-only columns when the grid has no data source or has no
    ''' rows. After that it always applies widths, alignment and row-select clicking. A grid that
    ''' already holds rows keeps its data; only its layout is reapplied.
    ''' </summary>
    Private Sub inicializacionGrilla()


        ' `Columns.Add(name)` with no type creates `String` columns, so every value, including
        ' totals and dates, is held and shown as text.
        If IsNothing(GrdDoctosWZ.DataSource) Then
            Dim TblDatos As New DataTable
            TblDatos.Columns.Add("Tipo")
            TblDatos.Columns("Tipo").ReadOnly = True
            TblDatos.Columns.Add("Numero")
            TblDatos.Columns("Numero").ReadOnly = True
            TblDatos.Columns.Add("IdCuentaCte")
            TblDatos.Columns("IdCuentaCte").ReadOnly = True
            TblDatos.Columns.Add("CodigoLegal")
            TblDatos.Columns("CodigoLegal").ReadOnly = True
            TblDatos.Columns.Add("RazonSocial")
            TblDatos.Columns("RazonSocial").ReadOnly = True
            TblDatos.Columns.Add("Fecha")
            TblDatos.Columns("Fecha").ReadOnly = True
            TblDatos.Columns.Add("FechaVcto")
            TblDatos.Columns("FechaVcto").ReadOnly = True
            TblDatos.Columns.Add("Total")
            TblDatos.Columns("Total").ReadOnly = True
            TblDatos.Columns.Add("Aprobacion")
            TblDatos.Columns("Aprobacion").ReadOnly = True
            TblDatos.Columns.Add("Vigencia")
            TblDatos.Columns("Vigencia").ReadOnly = True
            TblDatos.Columns.Add("Emitido")
            TblDatos.Columns("Emitido").ReadOnly = True
            TblDatos.Columns.Add("Centralizado")
            TblDatos.Columns("Centralizado").ReadOnly = True
            TblDatos.Columns.Add("Costeado")
            TblDatos.Columns("Costeado").ReadOnly = True
            TblDatos.Columns.Add("Periodo")
            TblDatos.Columns("Periodo").ReadOnly = True
            TblDatos.Columns.Add("Correlativo")
            TblDatos.Columns("Correlativo").ReadOnly = True
            TblDatos.Columns.Add("Bodega")
            TblDatos.Columns("Bodega").ReadOnly = True
            TblDatos.Columns.Add("Local")
            TblDatos.Columns("Local").ReadOnly = True
            TblDatos.Columns.Add("CentroCosto")
            TblDatos.Columns("CentroCosto").ReadOnly = True
            TblDatos.Columns.Add("Comprador")
            TblDatos.Columns("Comprador").ReadOnly = True
            TblDatos.Columns.Add("Vendedor")
            TblDatos.Columns("Vendedor").ReadOnly = True
            TblDatos.Columns.Add("Moneda")
            TblDatos.Columns("Moneda").ReadOnly = True
            TblDatos.Columns.Add("Observaciones")
            TblDatos.Columns("Observaciones").ReadOnly = True
            TblDatos.Columns.Add("TotalIngreso")
            TblDatos.Columns("TotalIngreso").ReadOnly = True
            TblDatos.Columns.Add("AgruparDoctoSig")
            TblDatos.Columns("AgruparDoctoSig").ReadOnly = True
            TblDatos.Columns.Add("RefTipoDocto")
            TblDatos.Columns("RefTipoDocto").ReadOnly = True
            TblDatos.Columns.Add("RefCorrelativo")
            TblDatos.Columns("RefCorrelativo").ReadOnly = True
            TblDatos.Columns.Add("RefNumero")
            TblDatos.Columns("RefNumero").ReadOnly = True


            ' Binding the new table is what creates the band 0 columns that the `With` block below
            ' addresses by key.
            GrdDoctosWZ.DataSource = TblDatos
        ElseIf GrdDoctosWZ.Rows.Count = 0 Then
            Dim TblDatos As New DataTable
            TblDatos.Columns.Add("Tipo")
            TblDatos.Columns("Tipo").ReadOnly = True
            TblDatos.Columns.Add("Numero")
            TblDatos.Columns("Numero").ReadOnly = True
            TblDatos.Columns.Add("IdCuentaCte")
            TblDatos.Columns("IdCuentaCte").ReadOnly = True
            TblDatos.Columns.Add("CodigoLegal")
            TblDatos.Columns("CodigoLegal").ReadOnly = True
            TblDatos.Columns.Add("RazonSocial")
            TblDatos.Columns("RazonSocial").ReadOnly = True
            TblDatos.Columns.Add("Fecha")
            TblDatos.Columns("Fecha").ReadOnly = True
            TblDatos.Columns.Add("FechaVcto")
            TblDatos.Columns("FechaVcto").ReadOnly = True
            TblDatos.Columns.Add("Total")
            TblDatos.Columns("Total").ReadOnly = True
            TblDatos.Columns.Add("Aprobacion")
            TblDatos.Columns("Aprobacion").ReadOnly = True
            TblDatos.Columns.Add("Vigencia")
            TblDatos.Columns("Vigencia").ReadOnly = True
            TblDatos.Columns.Add("Emitido")
            TblDatos.Columns("Emitido").ReadOnly = True
            TblDatos.Columns.Add("Centralizado")
            TblDatos.Columns("Centralizado").ReadOnly = True
            TblDatos.Columns.Add("Costeado")
            TblDatos.Columns("Costeado").ReadOnly = True
            TblDatos.Columns.Add("Periodo")
            TblDatos.Columns("Periodo").ReadOnly = True
            TblDatos.Columns.Add("Correlativo")
            TblDatos.Columns("Correlativo").ReadOnly = True
            TblDatos.Columns.Add("Bodega")
            TblDatos.Columns("Bodega").ReadOnly = True
            TblDatos.Columns.Add("Local")
            TblDatos.Columns("Local").ReadOnly = True
            TblDatos.Columns.Add("CentroCosto")
            TblDatos.Columns("CentroCosto").ReadOnly = True
            TblDatos.Columns.Add("Comprador")
            TblDatos.Columns("Comprador").ReadOnly = True
            TblDatos.Columns.Add("Vendedor")
            TblDatos.Columns("Vendedor").ReadOnly = True
            TblDatos.Columns.Add("Moneda")
            TblDatos.Columns("Moneda").ReadOnly = True
            TblDatos.Columns.Add("Observaciones")
            TblDatos.Columns("Observaciones").ReadOnly = True
            TblDatos.Columns.Add("TotalIngreso")
            TblDatos.Columns("TotalIngreso").ReadOnly = True
            TblDatos.Columns.Add("AgruparDoctoSig")
            TblDatos.Columns("AgruparDoctoSig").ReadOnly = True
            TblDatos.Columns.Add("RefTipoDocto")
            TblDatos.Columns("RefTipoDocto").ReadOnly = True
            TblDatos.Columns.Add("RefCorrelativo")
            TblDatos.Columns("RefCorrelativo").ReadOnly = True
            TblDatos.Columns.Add("RefNumero")
            TblDatos.Columns("RefNumero").ReadOnly = True

            GrdDoctosWZ.DataSource = TblDatos
        End If


        ' This runs on every call, whichever branch ran above. Every column uses `RowSelect`, so a
        ' click anywhere selects the whole row, and `GrdDoctosWZ_AfterSelectChange` counts those
        ' selected rows.
        With GrdDoctosWZ.DisplayLayout.Bands(0).Columns
            'ColU0
            .Item("Tipo").Width = 150
            .Item("Tipo").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Tipo").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu1
            .Item("Numero").Width = 100
            .Item("Numero").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Numero").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            ' Only some columns get an accented caption; the others show their key as the header.
            .Item("Numero").Header.Caption = "Número"
            'colu2
            .Item("IdCuentaCte").Width = 100
            .Item("IdCuentaCte").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("IdCuentaCte").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu3
            .Item("CodigoLegal").Width = 90
            .Item("CodigoLegal").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("CodigoLegal").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            .Item("CodigoLegal").Header.Caption = "CódigoLegal"
            'colu4
            .Item("RazonSocial").Width = 150

            .Item("RazonSocial").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("RazonSocial").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            .Item("RazonSocial").Header.Caption = "RazónSocial"
            'colu5
            .Item("Fecha").Width = 70
            .Item("Fecha").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Fecha").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu6
            .Item("FechaVcto").Width = 70
            .Item("FechaVcto").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("FechaVcto").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu7
            .Item("Total").Width = 120
            ' `Total`, `Correlativo`, `TotalIngreso`, `AgruparDoctoSig`, `RefCorrelativo` and
            ' `RefNumero` are right-aligned; all other columns are left-aligned.
            .Item("Total").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Item("Total").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu8
            .Item("Aprobacion").Width = 70
            .Item("Aprobacion").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Aprobacion").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            .Item("Aprobacion").Header.Caption = "Aprobación"
            'colu9
            .Item("Vigencia").Width = 70
            .Item("Vigencia").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Vigencia").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu10
            .Item("Emitido").Width = 70
            .Item("Emitido").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Emitido").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu11
            .Item("Centralizado").Width = 70
            .Item("Centralizado").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Centralizado").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu12
            .Item("Costeado").Width = 80
            .Item("Costeado").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Costeado").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu13
            .Item("Periodo").Width = 70
            .Item("Periodo").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Periodo").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu14
            .Item("Correlativo").Width = 70
            .Item("Correlativo").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Item("Correlativo").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu15
            .Item("Bodega").Width = 100
            .Item("Bodega").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Bodega").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu16
            .Item("Local").Width = 150
            .Item("Local").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Local").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu17
            .Item("CentroCosto").Width = 150
            .Item("CentroCosto").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("CentroCosto").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu18
            .Item("Comprador").Width = 120
            .Item("Comprador").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Comprador").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu19
            .Item("Vendedor").Width = 120
            .Item("Vendedor").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Vendedor").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu20
            .Item("Moneda").Width = 50
            .Item("Moneda").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Moneda").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu21
            .Item("Observaciones").Width = 150
            .Item("Observaciones").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("Observaciones").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu22
            .Item("TotalIngreso").Width = 120
            .Item("TotalIngreso").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Item("TotalIngreso").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu23
            .Item("AgruparDoctoSig").Width = 120
            .Item("AgruparDoctoSig").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Item("AgruparDoctoSig").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu24
            .Item("RefTipoDocto").Width = 120
            .Item("RefTipoDocto").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("RefTipoDocto").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu25
            .Item("RefCorrelativo").Width = 120
            .Item("RefCorrelativo").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Item("RefCorrelativo").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'colu26
            .Item("RefNumero").Width = 120
            .Item("RefNumero").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Item("RefNumero").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect


        End With
    End Sub


    Private Sub ContabilidadToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub MenuStrip2_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip2.ItemClicked
    End Sub

    Private Sub UltraExpandableGroupBox1_ExpandedStateChanging(sender As Object, e As System.ComponentModel.CancelEventArgs)

    End Sub

    ''' <summary>
    ''' Disposing the form closes it and releases its controls, so nothing on it can be used after
    ''' Cancel.
    ''' </summary>
    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Reloads the follow-on types and filters only when an origin is actually named;
    ''' `RevisaTDProv` runs even when the text is empty.
    ''' </summary>
    Private Sub CmbDoctoOrigen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbDoctoOrigen.SelectedIndexChanged

        If Not CmbDoctoOrigen.Text = "" Then SetearValoresPostDoctoOrigen()

        ' LIMPIAR GRID SI CAMBIA EL DESTINO
        RevisaTDProv()

    End Sub

    ''' <summary>
    ''' Prepares the form for a newly chosen origin document type. It empties the destination, makes
    ''' the origin the only current type, and shares that type set with `DocumentoMG`. It then loads
    ''' the types that may follow the origin for this user and fills their control through
    ''' `SetearTipoDoctosPost`. Last, it enables the three filter groups and sets a default date
    ''' range.
    ''' </summary>
    Sub SetearValoresPostDoctoOrigen()

        ' LIMPIAR DESTINO
        CmbDoctoDestino.Text = ""

        ' Clearing first keeps exactly one entry here, the origin type; `BtnCtaCte_Click` later
        ' reads `TipoCtaCte` from `Item(1)` of this collection.
        TipoDocumentosMG.DBTipoDoctoActual.Clear()
        ' `DBTipoDoctos` is indexed by the combo text, so the combo text must match a key of that
        ' collection.
        TipoDocumentosMG.DBTipoDoctoActual.Add(TipoDocumentosMG.DBTipoDoctos.Item(CmbDoctoOrigen.Text))
        DocumentoMG.DbTipoDocto = TipoDocumentosMG

        ' The loader receives `TipoDocumentosMG` itself as its first argument, along with the
        ' origin name and `Usuario`; `SetearTipoDoctosPost` runs afterwards so it sees the loaded
        ' result.
        TipoDocumentosMG.LeerTipoDoctosPosterior(TipoDocumentosMG, CmbDoctoOrigen.Text, Usuario)
        SetearTipoDoctosPost()

        ' CONTROLES
        CmbDoctoDestino.Enabled = True

        grdCtaCte.Enabled = True
        TxtCtaCte.Enabled = True
        gridCtaCte.Enabled = True

        grdNumeros.Enabled = True
        txtNroDesde.Enabled = True
        txtNroHasta.Enabled = True

        grdFDocto.Enabled = True
        dtpFDoctoDesde.Enabled = True
        dtpFDoctoHasta.Enabled = True

        ' `Now` keeps the time of day. For example, on the 15th at 10:30 the range runs from the
        ' 1st at 00:00 to the 15th at 10:30.
        dtpFDoctoHasta.Value = Now
        ' The start date is the first day of the current month.
        dtpFDoctoDesde.Value = New Date(Now.Year, Now.Month, 1)

    End Sub


    ''' <summary>
    ''' Each system menu item calls `menuSistema` with a fixed label; those labels must match the
    ''' `Case` strings there.
    ''' </summary>
    Private Sub tsSistemaTodos_Click(sender As Object, e As EventArgs) Handles tsSistemaTodos.Click
        menuSistema("(TODOS)")
    End Sub
    Private Sub tsSistemaCompras_Click(sender As Object, e As EventArgs) Handles tsSistemaCompras.Click
        menuSistema("Compras")
    End Sub
    Private Sub tsSistemaInventario_Click(sender As Object, e As EventArgs) Handles tsSistemaInventario.Click
        menuSistema("Inventario")
    End Sub
    Private Sub tsSistemaProduccion_Click(sender As Object, e As EventArgs) Handles tsSistemaProduccion.Click
        menuSistema("Produccion")
    End Sub
    Private Sub tsSistemaVentas_Click(sender As Object, e As EventArgs) Handles tsSistemaVentas.Click
        menuSistema("Ventas")
    End Sub
    Private Sub tsSistemaOtro_Click(sender As Object, e As EventArgs) Handles tsSistemaOtro.Click
        menuSistema("Otro")
    End Sub
    Private Sub menuSistema(ByVal SI As String)

        ' Unchecking all six first means that, after a match, exactly one item is checked.
        tsSistemaTodos.Checked = False
        tsSistemaCompras.Checked = False
        tsSistemaInventario.Checked = False
        tsSistemaProduccion.Checked = False
        tsSistemaVentas.Checked = False
        tsSistemaOtro.Checked = False

        tSistema = SI
        Select Case SI
            Case "(TODOS)"
                tsSistemaTodos.Checked = True
                sbBarra.Panels(0).Text = "Sistema: (TODOS)"
            Case "Compras"
                tsSistemaCompras.Checked = True
                sbBarra.Panels(0).Text = "Sistema: COMPRAS"
            Case "Inventario"
                tsSistemaInventario.Checked = True
                sbBarra.Panels(0).Text = "Sistema: INVENTARIO"
            Case "Produccion"
                tsSistemaProduccion.Checked = True
                sbBarra.Panels(0).Text = "Sistema: PRODUCCION"
            Case "Ventas"
                tsSistemaVentas.Checked = True
                sbBarra.Panels(0).Text = "Sistema: VENTAS"
            Case "Otro"
                tsSistemaOtro.Checked = True
                sbBarra.Panels(0).Text = "Sistema: OTRO"
        End Select

        ' `ParamGeneral` is assigned before the load call, and `SetearConfiguracionRD` runs after
        ' it, so both see the same parameters and the reloaded types.
        TipoDocumentosMG.ParamGeneral = ParamgeneralMG
        TipoDocumentosMG.LeerTipoDoctosSistema(TipoDocumentosMG, Usuario, "(TODOS)")
        SetearConfiguracionRD()

    End Sub


    ''' <summary>
    ''' After `ConsultarDoctos` refreshes the grid, the first row is selected when any rows came
    ''' back; an empty result leaves nothing selected.
    ''' </summary>
    Private Sub btnLeer_Click_1(sender As Object, e As EventArgs) Handles btnLeer.Click

        ConsultarDoctos()
        If Not GrdDoctosWZ.Rows.Count = 0 Then
            GrdDoctosWZ.Rows(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' The group caption shows the live selection count; for example, three selected rows give
    ''' "Documentos (Seleccionados: 3)".
    ''' </summary>
    Private Sub GrdDoctosWZ_AfterSelectChange(sender As Object, e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles GrdDoctosWZ.AfterSelectChange
        grDoctos.Text = "Documentos (Seleccionados: " & (GrdDoctosWZ.Selected.Rows.Count) & ")"
    End Sub

    Private Sub GrdDoctosWZ_InitializeLayout(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles GrdDoctosWZ.InitializeLayout

    End Sub

    ''' <summary>
    ''' Opens the account lookup filtered by company, by the account type of the current document
    ''' type, and by two validity codes. It then appends every account the user marked to `DTCTACTE`
    ''' and to the quoted list `GrupoCtaCte`. `GrupoCtaCte` is reset on each call but `DTCTACTE` is
    ''' not cleared, so the grid can accumulate accounts across several lookups.
    ''' </summary>
    Private Sub BtnCtaCte_Click(sender As Object, e As EventArgs)

        Dim oAyuda As New CtrlF8
        GrupoCtaCte = ""
        oAyuda.AddParametro("@EMPRESA", EmpresaGL)
        ' This depends on `SetearValoresPostDoctoOrigen` having filled `DBTipoDoctoActual` with
        ' the origin type.
        oAyuda.AddParametro("@TIPO", TipoDocumentosMG.DBTipoDoctoActual.Item(1).TipoCtaCte)
        oAyuda.AddParametro("@Vig1", "S")

        ' With blocked clients allowed, the second validity code is "B"; otherwise both codes are
        ' "S".
        If ParamgeneralMG.ClientesBloqueados Then
            oAyuda.AddParametro("@Vig2", "B")
        Else
            oAyuda.AddParametro("@Vig2", "S")
        End If


        oAyuda.sConexionGL = ConexionGL
        oAyuda.Tipo = "SE"
        oAyuda.iIcono = Icon

        Dim DRCtaCte As DataRow

        DRCtaCte = oAyuda.Mostrar("POS", "CTACTES")


        ' The multi-selection is read from `oRowSelEspecifica`, not from `DRCtaCte`; with no
        ' selection table, or an empty one, the grid binding and `GrupoCtaCte` stay as they are.
        If Not IsNothing(oAyuda.oRowSelEspecifica) Then
            If Not oAyuda.oRowSelEspecifica.Rows.Count = 0 Then
                For Each dr As DataRow In oAyuda.oRowSelEspecifica.Rows

                    ' Each account is appended followed by a quote, comma and quote. For accounts
                    ' A and B this gives `A','B','`.
                    GrupoCtaCte = GrupoCtaCte + (dr.Item("CTACTE").ToString & "','")
                    ' Account and name are joined with "####" and split again into a two-item
                    ' array for `Rows.Add`. A value that itself contains "####" would produce
                    ' extra items.
                    Dim Valores() As String = Split((dr.Item("CTACTE").ToString & "####" & dr.Item("RAZONSOCIAL").ToString), "####")
                    DTCTACTE.Rows.Add(Valores)

                Next
                ' Dropping the last two characters and prefixing a quote turns `A','B','` into
                ' `'A','B'`; a single account X becomes `'X'`.
                GrupoCtaCte = "'" & Mid(GrupoCtaCte, 1, Len(GrupoCtaCte) - 2)

                ' The binding is renewed only when something was selected.
                gridCtaCte.DataSource = DTCTACTE
            End If
        End If

        ' This layout runs even when nothing was selected, so `gridCtaCte` must already be bound
        ' to a source with `CtaCte` and `RazonSocial` columns.
        With gridCtaCte.DisplayLayout.Bands(0).Columns
            'ColU0
            .Item("CtaCte").Width = 80
            .Item("CtaCte").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("CtaCte").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            'Columna RazonSocial

            .Item("RazonSocial").Width = 100
            .Item("RazonSocial").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Item("RazonSocial").CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect


        End With
    End Sub

    ''' <summary>
    ''' Opens the document-number lookup for the origin type, restricted to the accounts listed in
    ''' `gridCtaCte`, and copies the chosen `NUMERO` into the lower bound `txtNroDesde`. The user
    ''' parameter is always sent as "ROOT".
    ''' </summary>
    Private Sub btnNumeroDesde_Click(sender As Object, e As EventArgs)
        Dim oAyuda As New CtrlF8

        oAyuda.AddParametro("@EMPRESA", EmpresaGL)
        oAyuda.AddParametro("@TIPODOCTO", CmbDoctoOrigen.Text)
        oAyuda.AddParametro("@USR", "ROOT")

        Dim i As Integer
        Dim Filtro As String = ""
        If gridCtaCte.Rows.Count <> 0 Then

            For i = 0 To gridCtaCte.Rows.Count - 1
                ' Single quotes inside an account are doubled before quoting. For example, rows
                ' `A` and `O'B` give `'A','O''B',` before the trailing comma is trimmed.
                Filtro = Filtro & "'" & Replace(gridCtaCte.Rows(i).Cells(0).Text, "'", "''") & "',"
            Next

            ' After a completed `For` loop, `i` equals `Rows.Count`, so this trims the trailing
            ' comma whenever the loop ran.
            If i = gridCtaCte.Rows.Count Then
                Filtro = Microsoft.VisualBasic.Left(Filtro, Filtro.Length - 1)
            End If
        End If

        ' This parameter carries an SQL clause fragment, not a plain value. With no accounts
        ' listed it is sent empty, so no account filter applies.
        oAyuda.AddParametro("@CTACTE", If(Filtro = "", "", "and C.ctacte in (" & Filtro & ")"))

        oAyuda.sConexionGL = ConexionGL
        oAyuda.iIcono = Icon

        Dim drOrden As DataRow

        drOrden = oAyuda.Mostrar("POS", "NRODOCTOS")

        ' The textbox changes only when the lookup returns a row; otherwise the previous lower
        ' bound stays.
        If Not IsNothing(drOrden) Then
            txtNroDesde.Text = drOrden.Item("NUMERO")
        End If
    End Sub

    ''' <summary>
    ''' Builds the same account filter and lookup as `btnNumeroDesde_Click`, but writes the chosen
    ''' number to the upper bound `txtNroHasta`; the two methods must stay in step for the range to
    ''' be consistent.
    ''' </summary>
    Private Sub btnNumeroHasta_Click(sender As Object, e As EventArgs)

        Dim oAyuda As New CtrlF8

        oAyuda.AddParametro("@EMPRESA", EmpresaGL)
        oAyuda.AddParametro("@TIPODOCTO", CmbDoctoOrigen.Text)
        oAyuda.AddParametro("@USR", "ROOT")

        Dim i As Integer
        Dim Filtro As String = ""
        If gridCtaCte.Rows.Count <> 0 Then

            For i = 0 To gridCtaCte.Rows.Count - 1
                Filtro = Filtro & "'" & Replace(gridCtaCte.Rows(i).Cells(0).Text, "'", "''") & "',"
            Next

            ' As in the lower-bound lookup, `i` ends equal to `Rows.Count`, so the trailing comma
            ' is removed.
            If i = gridCtaCte.Rows.Count Then
                Filtro = Microsoft.VisualBasic.Left(Filtro, Filtro.Length - 1)
            End If
        End If

        oAyuda.AddParametro("@CTACTE", If(Filtro = "", "", "and C.ctacte in (" & Filtro & ")"))

        oAyuda.sConexionGL = ConexionGL
        oAyuda.iIcono = Icon

        Dim drOrden As DataRow

        drOrden = oAyuda.Mostrar("POS", "NRODOCTOS")

        ' Without a returned row, the existing upper bound is left unchanged.
        If Not IsNothing(drOrden) Then
            txtNroHasta.Text = drOrden.Item("NUMERO")
        End If
    End Sub

End Class
