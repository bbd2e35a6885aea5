' Starts the integration form and loads pending documents. The load handler runs security and
' connection setup, then general parameters, then control defaults, in that order. Inicializacion
' creates the shared objects DocumentoMG, ParamgeneralMG, TipoDocumentosMG and the globals
' ConexionGL and EmpresaGL that every later method reads. The origin combo lists document types
' for the current system. BtnLeer_Click fills the destination combo from the types that follow the
' chosen origin. ConsultarDoctos queries pending documents with the date, number and account
' filters and binds them read-only to GrdDoctosWZ.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabs
Imports Infragistics.Win.UltraWinStatusBar
Imports welreLix
Imports welreLix.elvavelBLPOSCore
Imports System.Math
Partial Public Class frmWIntegracion
    Inherits System.Windows.Forms.Form

    Private Shared bCambiarSkin As Boolean = True

    ''' <summary>
    ''' With any command-line argument the form stays hidden and, after the same setup,
    ''' GeneraDoctoSiguientePanel runs. The setup must finish first because that call uses the
    ''' objects it creates.
    ''' </summary>
    Private Sub frmWIntegracion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If System.Environment.GetCommandLineArgs().Length > 1 Then
            Me.Visible = False
        End If

        Call Inicializacion()
        Call AsignarParametrosGeneralesObjetos()
        Call AsignarParametrosGenerales()

        IniciarObjetos()

        If System.Environment.GetCommandLineArgs().Length > 1 Then
            Call GeneraDoctoSiguientePanel()
        End If

    End Sub

    Private Sub Inicializacion()

        Dim ParamSeguridad As ElvavelParametrosERP
        Dim docfuente As Integer
        Dim docfuentefin As Integer
        Dim columns As ColumnsCollection
        Dim ParamConfigEmpresa As New elvavelParamConfigEmpresa()

        ParamSeguridad = New ElvavelParametrosERP()


        ParamSeguridadERP.ApComponente = "INGDOCTO"
        ParamSeguridadERP.ApVersion = "7.12.0.2"
        ParamSeguridadERP.ApSistema = "COMERCIAL"

        Dim cad As String

        ' End terminates the whole application, so a failed security load stops the program before
        ' any object is built. ParamSeguridadERP is both the receiver and the argument of
        ' CargarSeguridad.
        If ParamSeguridadERP.CargarSeguridad(ParamSeguridadERP) = False Then End

        UsuarioSeg = ParamSeguridadERP.BdUsuarioSeg

        ConexionGL = ParamSeguridadERP.BdConexionNet

        If IsNothing(ConexionGL) Then End
        ' A Nothing connection string becomes "" here, so both a missing and an empty string end
        ' the program.
        If IIf(IsNothing(ConexionGL.ConnectionString), "", ConexionGL.ConnectionString) = "" Then
            End
        End If

        PERMISOSAP = ParamSeguridadERP.PermisosAp
        PARAMETROSAP = PERMISOSAP.Parametros

        EmpresaGL = ParamSeguridadERP.ApEmpresa
        Usuario = ParamSeguridadERP.ApUsuario
        StrConexionReport = ParamSeguridadERP.BdStrConexionODBC

        DocumentoMG = New elvavelBLPOSCore.elvavelDocumento()
        DocumentoMG.Empresa = EmpresaGL
        DocumentoMG.Usuario = Usuario
        DocumentoMG.ConexionGL = ConexionGL
        DocumentoMG.NombreAPP = "Ingreso de movimientos de Venta"
        ' Permission flags are plain substring tests on ApPermisosParam, so "DSL" or "super"
        ' anywhere in the text sets them.
        DocumentoMG.PermisoDSL = IIf(InStr(ParamSeguridadERP.ApPermisosParam, "DSL") = 0, False, True)
        DocumentoMG.PermisoSUPER = IIf(InStr(ParamSeguridadERP.ApPermisosParam, "super") = 0, False, True)
        ' This reads the number that follows the first "DSL", up to the next comma. Example:
        ' "super,DSL15,X" finds DSL at 7, Mid from 10 gives "15,X", the comma is at 3, and "15" is
        ' stored. Without a comma the whole rest is used, and a non-numeric part gives 0.
        docfuente = InStr(ParamSeguridadERP.ApPermisosParam, "DSL")
        If docfuente <> 0 Then
            cad = Mid(ParamSeguridadERP.ApPermisosParam, docfuente + 3)
            docfuentefin = InStr(cad, ",")
            If docfuentefin = 0 Then
                DocumentoMG.PermisoDSLDesc = IIf(IsNumeric(Mid(cad, 1, Len(cad))), Mid(cad, 1, Len(cad)), 0)
            Else
                DocumentoMG.PermisoDSLDesc = IIf(IsNumeric(Mid(cad, 1, docfuentefin - 1)), Mid(cad, 1, docfuentefin - 1), 0)
            End If
        End If
        ParamgeneralMG = New elvavelBLPOSCore.ElvavelParamGenerales
        ParamgeneralMG.Empresa = EmpresaGL
        ParamgeneralMG.ConexionGL = ConexionGL

        ParamComercialMG = New elvavelComercial
        ParamComercialMG.Empresa = EmpresaGL
        ParamComercialMG.ConexionGL = ConexionGL

        DBcalcMG = New DBCAlc

        TipoDocumentosMG = New ElvavelTipoDocumento
        TipoDocumentosMG.ConexionGL = ConexionGL
        TipoDocumentosMG.Empresa = EmpresaGL

        ' Empresa, Usuario and ConexionGL are assigned above so they are set before
        ' InicializaClasesExternas runs.
        DocumentoMG.InicializaClasesExternas()

        ' The globals are read back from ParamgeneralMG, so later code uses the values held by
        ' that object.
        ConexionGL = ParamgeneralMG.ConexionGL
        EmpresaGL = ParamgeneralMG.Empresa

        ProductosMG = New elvavelBLPOSCore.elvavelDocumentoD

        DocumentoMG.FCtacte = New elvavelBLPOSCore.ElvavelCtaCte
        DocumentoMG.FCtacte.Empresa = DocumentoMG.Empresa
        DocumentoMG.FCtacte.ConexionGL = DocumentoMG.ConexionGL

        DocumentoMG.IdMovCaja = DocumentoMG.CurCajaPOS.IdMov

        DocumentoMG.EsSap = ParamgeneralMG.ConexionSap
        DocumentoMG.EmpresaSap = ParamgeneralMG.EmpresaSap

        ' Both columns must exist before binding, because the band 0 layout below addresses them
        ' by name.
        DTCTACTE.Columns.Add("CtaCte")
        DTCTACTE.Columns.Add("RazonSocial")

        gridCtaCte.DataSource = DTCTACTE

        tsSistemaTodos.Checked = True
        tSistema = "(TODOS)"

        sbBarra.Panels(0).Text = "Sistema: " & "(TODOS)"
        sbBarra.Panels(1).Text = "Usuario: " & ParamSeguridadERP.ApUsuario
        sbBarra.Panels(2).Text = "Empresa: " & ParamSeguridadERP.ApNombreEmpresa

        columns = gridCtaCte.DisplayLayout.Bands(0).Columns
        columns("CtaCte").Width = 80
        columns("CtaCte").CellAppearance.TextHAlign = HAlign.Left
        columns("CtaCte").CellClickAction = CellClickAction.EditAndSelectText
        columns("RazonSocial").Width = 100
        columns("RazonSocial").CellAppearance.TextHAlign = HAlign.Left
        columns("RazonSocial").CellClickAction = CellClickAction.EditAndSelectText
        columns("RazonSocial").Header.Caption = "RazónSocial"

    End Sub

    Private Sub AsignarParametrosGeneralesObjetos()
        Call DocumentoMG.LeerCondicionPagoAutomatica()
        Call DocumentoMG.LeerProductoXCtaCte()

    End Sub

    ''' <summary>
    ''' ParamgeneralMG is initialized before IniciaLizacionDatos and before the copies of
    ''' ParidadBimoneda and Tabcod, so DocumentoMG receives loaded values.
    ''' </summary>
    Private Sub AsignarParametrosGenerales()
        ParamgeneralMG.Empresa = EmpresaGL
        ParamgeneralMG.usuario = Usuario
        ParamgeneralMG.NomSeg = UsuarioSeg
        ParamgeneralMG.InicializacionParametrosComercial()

        DocumentoMG.ParamG = ParamgeneralMG
        With DocumentoMG
            .IniciaLizacionDatos()
            .ParidadBimoneda = ParamgeneralMG.ParidadBimoneda
            .ParamComercial.Tabcod = ParamgeneralMG.Tabcod
        End With
        TipoDocumentosMG.ParamGeneral = ParamgeneralMG
        TipoDocumentosMG.LeerTipoDoctosSistema(TipoDocumentosMG, Usuario, tSistema)

        Call SetearConfiguracionRD()

        Dim bAuxCtable As Boolean

        DocumentoMG.SysAllowMontosCliente = True

        ' Each document type is assigned in turn to DocumentoMG.DbTipoDocto. SysAllowMontosCliente
        ' starts True and turns False if any client type has a positive
        ' FactorMonto+FactorMontoProyectado while SegEnabled is off. Example: factors 1 and 0 give
        ' 1 > 0.
        For Each DocumentoMG.DbTipoDocto In DocumentoMG.DbTipoDocto.DBTipoDoctos
            If (DocumentoMG.DbTipoDocto.FactorMonto + DocumentoMG.DbTipoDocto.FactorMontoProyectado > 0 And Not DocumentoMG.DbTipoDocto.SegEnabled) Then
                If DocumentoMG.DbTipoDocto.Cliente Then DocumentoMG.SysAllowMontosCliente = False
            End If

            If DocumentoMG.DbTipoDocto.IsAuxContab Then bAuxCtable = True
        Next

        ' If no type is an accounting auxiliary, FechaContab is set to 1900-01-01. Day and month
        ' are both 01, so the parse gives the same date in any culture.
        If bAuxCtable = False Then
            ParamgeneralMG.FechaContab = CDate("01/01/1900")
        End If

    End Sub

    ''' <summary>
    ''' Destination, account, number and date filters start disabled and the receipt filter group
    ''' hidden. Only the origin selection is usable at first.
    ''' </summary>
    Private Sub IniciarObjetos()

        CmbDoctoDestino.Enabled = False
        grdCtaCte.Enabled = False
        TxtCtaCte.Enabled = False
        gridCtaCte.Enabled = False
        grdNumeros.Enabled = False
        txtNroDesde.Enabled = False
        txtNroHasta.Enabled = False
        grdFDocto.Enabled = False
        dtpFDoctoDesde.Enabled = False
        dtpFDoctoHasta.Enabled = False

        MantenerAtribCtaCteToolStripMenuItem.Checked = True

        inicializacionGrilla()

        grpFiltrosRec.Visible = False

    End Sub

    Private Sub SetearConfiguracionRD()

        Dim i As Integer

        CmbDoctoOrigen.Items.Clear()

        ' DBTipoDoctos is walked from 1 to Count. A type is listed when vigente and its sistema
        ' matches tSistema ignoring case, or when tSistema is the wildcard. An empty collection
        ' leaves the combo empty.
        For i = 1 To TipoDocumentosMG.DBTipoDoctos.Count
            If TipoDocumentosMG.DBTipoDoctos(i).vigente Then
                If UCase(CType(TipoDocumentosMG.DBTipoDoctos(i), elvavelBLPOSCore.ElvavelTipoDocumento).sistema) = UCase(tSistema) Or tSistema = "(TODOS)" Then
                    Me.CmbDoctoOrigen.Items.Add(TipoDocumentosMG.DBTipoDoctos(i).Tipodocto)
                End If
            End If
        Next

    End Sub

    Private Sub SetearTipoDoctosPost()

        Dim i As Integer

        CmbDoctoDestino.Items.Clear()

        ' Only vigente types from DBTipoDoctosPost are listed. The collection is the one filled by
        ' LeerTipoDoctosPosterior in BtnLeer_Click.
        For i = 1 To TipoDocumentosMG.DBTipoDoctosPost.Count
            If TipoDocumentosMG.DBTipoDoctosPost(i).vigente Then
                Me.CmbDoctoDestino.Items.Add(TipoDocumentosMG.DBTipoDoctosPost(i).Tipodocto)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The destination list depends on the origin text at click time, so it must be refreshed after
    ''' each origin change.
    ''' </summary>
    Private Sub BtnLeer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DocumentoMG.DbTipoDocto = TipoDocumentosMG
        TipoDocumentosMG.LeerTipoDoctosPosterior(TipoDocumentosMG, CmbDoctoOrigen.Text, Usuario)
        Call SetearTipoDoctosPost()
    End Sub

    Private Sub ConsultarDoctos()

        Dim FechaDocDesd As String
        Dim FechaDocHasta As String
        Dim TipoDocumento As String
        Dim Clientes As String
        Dim contador As Integer
        Dim NroDoctoDesde As String
        Dim NroDoctoHasta As String

        ' The dates become strings by implicit conversion with the current culture and reach
        ' LeerDocumentosPendientes as text.
        FechaDocDesd = dtpFDoctoDesde.Value.Date
        FechaDocHasta = dtpFDoctoHasta.Value.Date

        TipoDocumento = Me.CmbDoctoOrigen.Text

        Doctos = New elvavelComercial
        Doctos.ConexionGL = ConexionGL
        Doctos.Empresa = EmpresaGL
        ' DBTipoDoctoActual(1) requires at least one current type to be loaded.
        Doctos.DSimple = TipoDocumentosMG.DBTipoDoctoActual(1).detallesimple
        Doctos.DtGrDoctos = New DataTable

        Doctos.EsSap = False

        Clientes = ""

        ' Builds a quoted, comma-separated account list with single quotes doubled. Example: rows
        ' A1 and O'B give "'A1','O''B'" once the trailing comma is cut. After the loop contador
        ' equals Count, so the trim runs. An empty grid leaves Clientes as "".
        If gridCtaCte.Rows.Count <> 0 Then
            For contador = 0 To gridCtaCte.Rows.Count - 1
                Clientes = Clientes & "'" & Replace(gridCtaCte.Rows(contador).Cells(0).Text, "'", "''") & "',"

            Next
            If contador = gridCtaCte.Rows.Count Then
                Clientes = Microsoft.VisualBasic.Left(Clientes, Clientes.Length - 1)

            End If

        End If

        NroDoctoDesde = txtNroDesde.Text
        NroDoctoHasta = txtNroHasta.Text

        Doctos.LeerDocumentosPendientes(Usuario, Doctos, TipoDocumento, FechaDocDesd, FechaDocHasta, Clientes, NroDoctoDesde, NroDoctoHasta)

        ' The result columns are set read-only so the bound grid cannot edit them. Every listed
        ' name must be present in the returned table.
        If Doctos.DtGrDoctos.Rows.Count <> 0 Then

            Doctos.DtGrDoctos.Columns("Tipo").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Numero").ReadOnly = True
            Doctos.DtGrDoctos.Columns("IdCuentaCte").ReadOnly = True
            Doctos.DtGrDoctos.Columns("CodigoLegal").ReadOnly = True
            Doctos.DtGrDoctos.Columns("RazonSocial").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Fecha").ReadOnly = True
            Doctos.DtGrDoctos.Columns("FechaVcto").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Total").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Aprobacion").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Vigencia").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Emitido").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Centralizado").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Costeado").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Periodo").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Correlativo").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Bodega").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Local").ReadOnly = True
            Doctos.DtGrDoctos.Columns("CentroCosto").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Comprador").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Vendedor").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Moneda").ReadOnly = True
            Doctos.DtGrDoctos.Columns("Observaciones").ReadOnly = True
            Doctos.DtGrDoctos.Columns("TotalIngreso").ReadOnly = True
            Doctos.DtGrDoctos.Columns("AgruparDoctoSig").ReadOnly = True

            Doctos.DtGrDoctos.Columns("RefTipoDocto").ReadOnly = True
            Doctos.DtGrDoctos.Columns("RefCorrelativo").ReadOnly = True
            Doctos.DtGrDoctos.Columns("RefNumero").ReadOnly = True

            GrdDoctosWZ.DataSource = Doctos.DtGrDoctos
            Call inicializacionGrilla()
        Else
            ' The message is skipped when BDeGenerar is set. The table is still cleared and
            ' rebound so the grid shows no stale rows.
            If Not BDeGenerar Then MsgBox("No existen datos de documentos", MsgBoxStyle.Information, "Consulta de Documentos")
            Doctos.DtGrDoctos.Rows.Clear()
            GrdDoctosWZ.DataSource = Doctos.DtGrDoctos
            Call inicializacionGrilla()
        End If

    End Sub

End Class
