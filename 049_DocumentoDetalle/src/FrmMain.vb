' Drives a report-selection window. It logs the user on, opens the database connection, lists the
' available report formats, and lets the user set date, period, product, product-type and
' warehouse filters before previewing or printing the chosen report. Every filter control writes
' into the shared DBTable object, which loads each report's settings through Leer_Rpt, tells the
' form through its Eti* flags which filters apply, and builds the report in CR_ProcessReport. Load
' must run first: System_Initialize opens oConexion and calls DBInitialize, and only then does
' Program_Initialize fill the format list, whose first selection makes PrendeFiltros enable,
' prefill and lock controls. Lookup buttons, and F8 in the matching text boxes, open query
' dialogs, and the picked value goes to both the box and DBTable.
Option Strict Off
Option Explicit On

Imports SYSADEX.Framework

Public Class FrmMain

    ''' <summary>
    ''' Holds all filter state, the report list and the built report; every handler below reads or
    ''' writes this one instance, and frmAvanzado is handed the same object.
    ''' </summary>
    Public DBTable As New DBTable
    ''' <summary>
    ''' Filled from the executing assembly during System_Initialize and used to build StrVersSistema
    ''' and StrVersAplicacion, so it is Nothing until the form has loaded.
    ''' </summary>
    Public Version As System.Version

    ''' <summary>
    ''' Binds the ANSI HtmlHelp entry point in hhctrl.ocx; wCommand selects the action and dwData
    ''' carries the command's argument, such as a context number.
    ''' </summary>
    Private Declare Function HTMLHelp_BaseCall Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer
    Private Shared oCambioFacing As cambioFacingCore
    ''' <summary>
    ''' Shared, so the skin is applied on the first Paint of any FrmMain instance and skipped on
    ''' every later paint, including paints of other instances.
    ''' </summary>
    Private Shared bCambiarSkin As Boolean = True

    Private Sub IniciarSkin()
        ' Must run before InitializeComponent, as the constructor arranges, so the skin object is
        ' bound to the form before its controls exist.
        oCambioFacing = New cambioFacingCore
        oCambioFacing.Init(Me)
    End Sub

    Private Sub CambioSkin()
        ' Paint fires often, so the shared flag is cleared before the skin call and the call runs
        ' at most once per process.
        If Not bCambiarSkin Then Exit Sub
        bCambiarSkin = False
        Dim colorLayer As String = ""
        oCambioFacing.setFacingWinForm(System.Drawing.Color.White, colorLayer, Nothing)
    End Sub

    Public Sub New()
        MyBase.New()
        ' The skin framework's global settings get their license before IniciarSkin creates and
        ' initializes the skin object.
        Dim obj As New XtremeSkinFramework.SkinFrameworkGlobalSettingsClass
        obj.License = "<skin-framework-license>"

        IniciarSkin()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FrmMain_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        CambioSkin()
    End Sub

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' All start-up work runs on Load rather than in the constructor, so the designer controls
        ' such as StatusBar1 and DD_Format already exist.
        System_Initialize()

    End Sub

    Private Sub System_Initialize()

        ' Only used to obtain a token for the audit object below.
        Dim oCtrlFlex As New CtrlFlex.CtrlFlexControl

        Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
        ' Panel 0 carries progress messages and panel 1 the company name; panel 1 sizes to its
        ' contents so panel 0's width can be derived from it.
        StatusBar1.Panels.Add("ficha1")
        StatusBar1.Panels.Add("ficha2").AutoSize = StatusBarPanelAutoSize.Contents

        With MyAudit

            .MiApp = New App(System.Windows.Forms.Application.ExecutablePath)
            .token = oCtrlFlex.GetToken()

            ' A True result from Logon ends the process at once, before the connection, DBTable or
            ' the filter controls are set up.
            If .Logon(conODBC, "COMERCIAL", "StockProductoNET", "7.12.0.2") Then

                End

            End If

            StatusBar1.Panels(0).Text = "Inicializando aplicación ..."

        End With

        StatusBar1.Panels(1).Text = MyAudit.NombreEmpresa
        ' Panel 0 takes whatever is left of 540 after the auto-sized company panel; a company name
        ' wider than 540 makes this width negative.
        StatusBar1.Panels(0).Width = 540 - StatusBar1.Panels(1).Width
        ' StrVersSistema keeps only Major.Minor, while StrVersAplicacion keeps all four parts and
        ' is what the About dialog later receives.
        StrVersSistema = Version.Major & "." & Version.Minor
        StrVersAplicacion = Version.Major & "." & Version.Minor & "." & Version.MajorRevision & "." & Version.MinorRevision
        StrAplicacion = "Stock Producto NET"
        ' HelpContextID and HelpFile are read by the Help menu handlers; HelpFile is looked up in
        ' the folder of the executable.
        HelpContextID = 159
        HelpFile = "COMERCIAL.CHM"
        StrAplicacionExe = "StockProductoNET"

        Dim cxnString As String

        ' oConexion is built from the ODBC connection's own connect string, so both connections
        ' point at the same source; the Llena_* lookups use oConexion, while the FlexQuery dialogs
        ' use conODBC.
        cxnString = ConstruyeConexNet(conODBC.Connect)
        oConexion.ConnectionString = cxnString
        oConexion.Open()

        ' A False result from DBInitialize ends the process, so Program_Initialize always runs
        ' against an initialized DBTable.
        If Not DBTable.DBInitialize() Then
            End
        End If

        Program_Initialize()

        StatusBar1.Panels(0).Text = ""

    End Sub

    Private Sub Program_Initialize()

        ' Rebuilds the format list from DBTable's report files; the index goes from 0 to
        ' ReportsCount - 1, so a count of zero leaves the list empty.
        DD_Format.Items.Clear()

        Dim iz As Integer

        For iz = 0 To DBTable.ReportsCount - 1

            DD_Format.Items.Add(DBTable.pReportsFile(iz))

        Next iz

        If DD_Format.Items.Count > 0 Then

            ' Selecting index 0 raises SelectedIndexChanged, which loads that report's settings
            ' and runs PrendeFiltros before the default dates and periods below are written.
            DD_Format.SelectedIndex = 0

        End If

        DBTable.OrdenProducto = True

        ' The start date defaults to January first of the current year and the end date to today;
        ' DBTable gets the picker values right after, overriding what ValueChanged wrote from the
        ' pickers' text.
        TxtFechaIni.Value = Format("01/01/" & Trim(CStr(Year(Now))), "Short date")
        DBTable.FechaIni = TxtFechaIni.Value
        TxtFechaFin.Value = Format(Now(), "Short date")
        DBTable.FechaFin = TxtFechaFin.Value

        Dim FirstDay As String
        Dim LastDay As String

        ' Builds a year-and-month code: the year followed by the month padded to two digits, so
        ' month 7 gives "07" through Right("07", 2), and month 11 gives "11" through Right("011",
        ' 2).
        FirstDay = Trim(Year(Now)) & Strings.Right("0" & Trim(Month(TxtFechaIni.Value)), 2)
        LastDay = Trim(Year(Now)) & Strings.Right("0" & Trim(Month(Now)), 2)
        DBTable.Periodo = FirstDay
        DBTable.Periodof = LastDay
        ' Because these run after the first report's PrendeFiltros, they replace any period value
        ' that the report's settings had placed in the two boxes.
        txtPeriodo.Text = DBTable.Periodo
        txtPeriodoF.Text = DBTable.Periodof
        ' Check1 starts checked, and its handler keeps IncFiltros in step with it from then on.
        DBTable.IncFiltros = True
        Check1.Checked = True

    End Sub


    Private Sub TxtFechaIni_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        DBTable.FechaIni = Format(TxtFechaIni.Value.Date, "dd/MM/yyyy")
    End Sub
    Private Sub TxtFechaFin_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        DBTable.FechaFin = Format(TxtFechaFin.Value.Date, "dd/MM/yyyy")
    End Sub

    Private Sub F8TipoProd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8TipoProd.Click


        Dim Consulta As New Evtazo.FlexQuery

        Dim Fields As String
        ' Lists each product type of the current company once; the empty second column is only
        ' there to fill the dialog's second column definition.
        Fields = "select distinct(tipoproducto) tipoproducto,'' tipoproducto1 from tipodocumentoprod Where Empresa = '$EMPRESA$' order by Tipoproducto"
        ' The company code is spliced into the SQL text by replacing the $EMPRESA$ token.
        Fields = Replace(Fields, "$EMPRESA$", MyAudit.empresa)

        Consulta = CreateObject("Evtazo.FlexQuery")
        With Consulta
            .Conexion = conODBC
            .Titulo = "Consulta de tipo producto"
            .SelectSQL = Fields
            .Columna(1) = "Tipo Producto#30#tipoProducto#LIKE"
            .Columna(2) = "#0#tipoproducto1#"
            ' Muestra shows the lookup; an empty ValorColumna(1) means nothing was picked, so the
            ' current text box and DBTable value stay as they were.
            .Muestra()
            If Not .ValorColumna(1) = "" Then
                txtTipoProd.Text = .ValorColumna(1)
                DBTable.TipoProd = .ValorColumna(1)
            End If
        End With
        Consulta = Nothing

    End Sub

    Private Sub F8ProdIni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8ProdIni.Click

        Dim Ok As Boolean
        Dim dv(10) As String

        ' With a product type already chosen, the "ProductoTipoN" query gets the company and the
        ' type joined by "#", such as the company code, "#", then the type; otherwise "ProductoSK"
        ' gets the company alone.
        If DBTable.TipoProd <> "" Then
            Ok = Call_ConsF8("ProductoTipoN", "Comercial.qry", MyAudit.empresa & "#" & DBTable.TipoProd, dv)
        Else
            Ok = Call_ConsF8("ProductoSK", "Comercial.qry", MyAudit.empresa, dv)
        End If

        ' A non-empty dv(2) is taken as the sign that a row was chosen; the product code is in
        ' dv(1). With no choice, focus goes back to the box for manual entry.
        If dv(2) <> "" Then
            txtProdIni.Text = dv(1)
            DBTable.ProdIni = dv(1)
        Else
            txtProdIni.Focus()
        End If

    End Sub

    Private Sub F8ProdFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8ProdFin.Click

        Dim Ok As Boolean
        Dim dv(10) As String

        ' Same lookup as F8ProdIni_Click, but the result goes to the upper product bound.
        If DBTable.TipoProd <> "" Then
            Ok = Call_ConsF8("ProductoTipoN", "Comercial.qry", MyAudit.empresa & "#" & DBTable.TipoProd, dv)
        Else
            Ok = Call_ConsF8("ProductoSK", "Comercial.qry", MyAudit.empresa, dv)
        End If

        If dv(2) <> "" Then
            txtProdFin.Text = dv(1)
            DBTable.ProdFin = dv(1)
        Else
            txtProdFin.Focus()
        End If

    End Sub

    Private Sub DD_Format_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DD_Format.SelectedIndexChanged
        ' Leer_Rpt must run before PrendeFiltros, since PrendeFiltros reads the Eti* flags and
        ' texts that the newly selected report sets in DBTable.
        DBTable.Leer_Rpt(DD_Format.Text)
        DBTable.reportName = DD_Format.Text
        PrendeFiltros(sender, e)
    End Sub

    ''' <summary>
    ''' Sets up the filter controls for the current report from DBTable's flags: EtiX says whether
    ''' filter X applies, and EtiXTxt holds a default value whose last character can be "-" (fill
    ''' and lock) or "+" (fill and leave editable). It returns no value; callers use it for its
    ''' effects.
    ''' </summary>
    Function PrendeFiltros(ByVal sender As System.Object, ByVal e As System.EventArgs)

        txtProdIni.Enabled = DBTable.EtiProducto
        F8ProdIni.Enabled = DBTable.EtiProducto
        txtProdFin.Enabled = DBTable.EtiProducto
        F8ProdFin.Enabled = DBTable.EtiProducto
        RdPeriodo.Enabled = DBTable.EtiPeriodo
        RdFecha.Enabled = DBTable.EtiFecha
        RdPeriodo.Checked = DBTable.EtiPeriodo
        RdFecha.Checked = DBTable.EtiFecha
        GroupPeriodo.Visible = DBTable.EtiPeriodo
        GroupFechas.Visible = DBTable.EtiFecha
        GroupFechas.Enabled = DBTable.EtiFecha

        ' When a report has neither a period nor a date filter, the date group is still shown, but
        ' disabled, so the user sees the dates without changing them.
        If DBTable.EtiPeriodo = False And DBTable.EtiFecha = False Then

            RdFecha.Checked = True
            GroupFechas.Visible = True
            GroupFechas.Enabled = False

        End If

        ' A period filter takes priority: the date pickers are disabled even if the report also
        ' sets EtiFecha.
        If DBTable.EtiPeriodo Then

            TxtFechaIni.Enabled = False
            TxtFechaFin.Enabled = False

        Else

            TxtFechaIni.Enabled = DBTable.EtiFecha
            TxtFechaFin.Enabled = DBTable.EtiFecha

        End If


        ' InStr returns a position, and Or treats any non-zero value as True, so the report name
        ' only has to contain one of these texts within its first 27 or 28 characters, not start
        ' with it.
        If InStr(Mid(DBTable.reportName, 1, 27), "Productos bajo Stock Minimo") Or _
               InStr(Mid(DBTable.reportName, 1, 28), "Productos Sobre Stock Maximo") Then

            F8Periodo.Enabled = DBTable.EtiPeriodo
            F8PeriodoF.Enabled = DBTable.EtiPeriodo
            txtPeriodo.Enabled = DBTable.EtiPeriodo
            txtPeriodoF.Enabled = DBTable.EtiPeriodo
            GroupPeriodo.Visible = DBTable.EtiPeriodo

        Else

            ' For other reports the date choice is the opposite of the period flag: with
            ' EtiPeriodo True the date radio button is disabled and the date group hidden, and
            ' with it False both are shown.
            F8Periodo.Enabled = DBTable.EtiPeriodo
            F8PeriodoF.Enabled = DBTable.EtiPeriodo
            txtPeriodo.Enabled = DBTable.EtiPeriodo
            txtPeriodoF.Enabled = DBTable.EtiPeriodo

            GroupPeriodo.Visible = DBTable.EtiPeriodo
            RdFecha.Enabled = IIf(DBTable.EtiPeriodo, False, True)
            GroupFechas.Visible = IIf(DBTable.EtiPeriodo, False, True)

        End If

        ' AsignaVal fills an empty box with the report's default period; the LostFocus handler is
        ' called directly so the value reaches DBTable even though the box never had focus.
        If AsignaVal(DBTable.EtiPeriodo, DBTable.EtiPeriodoTxt, txtPeriodo) Then
            TxtPeriodo_LostFocus(sender, e)
        End If

        If AsignaVal(DBTable.EtiPeriodo, DBTable.EtiPeriodoTxt, txtPeriodoF) Then
            TxtPeriodoF_LostFocus(sender, e)
        End If

        ' Product type is off unless the report uses a product filter, and the two product blocks
        ' below turn it back on.
        F8TipoProd.Enabled = False
        txtTipoProd.Enabled = False

        If AsignaVal(DBTable.EtiProducto, DBTable.EtiProductoTxt, txtProdIni) Then
            ' Replaces the box text with the product code as stored in the Producto table when a
            ' row matches the report's default text.
            Llena_VarProducto("Producto", DBTable.EtiProductoTxt, txtProdIni)
            F8TipoProd.Enabled = True
            txtTipoProd.Enabled = True
            ' Pushes the prefilled product into DBTable now; Control2Table skips disabled
            ' controls, so this must happen before Sombrea_Ctrl below can disable a locked ("-")
            ' box.
            txtProdIni_LostFocus(sender, e)
        End If

        If AsignaVal(DBTable.EtiProducto, DBTable.EtiProductoTxt, txtProdFin) Then
            Llena_VarProducto("Producto", DBTable.EtiProductoTxt, txtProdFin)
            F8TipoProd.Enabled = True
            txtTipoProd.Enabled = True
            txtProdFin_LostFocus(sender, e)
        End If

        ' The "without movement / sales / purchases" check box is only offered for these three
        ' report families; any other report clears it and its DBTable flag and resets the stock
        ' radio buttons to the all-products choice.
        If InStr(Mid(DBTable.reportName, 1, 31), "Stock x Producto Sin Movimiento") Or _
           InStr(Mid(DBTable.reportName, 1, 31), "Stock x Producto Sin Ventas") Or _
           InStr(Mid(DBTable.reportName, 1, 31), "Stock x Producto Sin Compras") Then

            ChkSinMovto.Enabled = True

        Else


            ChkSinMovto.Enabled = False
            ChkSinMovto.Checked = False
            DBTable.ProdSinMovto = False
            RadioButton1.Enabled = True
            RadioButton3.Enabled = True
            RadioButton2.Checked = True

        End If

        ' Reports whose name starts with "Stock x Producto_LoteSerie" disable the stock choice
        ' group; all others enable it and reset it to RadioButton2.
        If InStr(Mid(DBTable.reportName, 1, 27), "Stock x Producto_LoteSerie") = 1 Then
            GroupBox3.Enabled = False
        Else
            GroupBox3.Enabled = True
            RadioButton2.Checked = True
        End If

        ' Runs last so that the locked state wins: a default such as "P1-" leaves the filled box
        ' disabled, "P1+" leaves it enabled, and a filter the report does not use is disabled
        ' whatever its text.
        Sombrea_Ctrl(DBTable.EtiPeriodo, DBTable.EtiPeriodoTxt, F8Periodo)
        Sombrea_Ctrl(DBTable.EtiPeriodo, DBTable.EtiPeriodoTxt, txtPeriodo)
        Sombrea_Ctrl(DBTable.EtiProducto, DBTable.EtiProductoTxt, txtProdIni)
        Sombrea_Ctrl(DBTable.EtiProducto, DBTable.EtiProductoTxt, txtProdFin)
        Sombrea_Ctrl(DBTable.EtiProducto, DBTable.EtiProductoTxt, F8ProdIni)
        Sombrea_Ctrl(DBTable.EtiProducto, DBTable.EtiProductoTxt, F8ProdFin)

    End Function

    ''' <summary>
    ''' Looks up a current-account code of type Concepto for the current company and, on a match,
    ''' writes the stored code into Ctrl.Text; with no match the control keeps its text.
    ''' </summary>
    Public Function Llena_VarCtacte(ByVal Concepto As String, ByVal Valor As String, ByVal Ctrl As Object)

        Dim cmdTemporal As New SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim STR As String

        STR = "Select Ctacte From Ctacte where " & _
              " Tipoctacte = @Concepto" & _
              " And Empresa = @Empresa and " & _
              " ctacte = @Valor"

        cmdTemporal.CommandText = STR
        cmdTemporal.Parameters.AddWithValue("@Concepto", If(Concepto, ""))
        cmdTemporal.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        ' The last character of Valor is dropped before the match, so a default such as "C1-" is
        ' looked up as "C1". Valor needs at least one character, since Strings.Left raises an
        ' error for a negative length.
        cmdTemporal.Parameters.AddWithValue("@Valor", Strings.Left(Valor, Len(Valor) - 1))
        cmdTemporal.Connection = oConexion
        ' A timeout of 0 lets the command wait with no time limit.
        cmdTemporal.CommandTimeout = 0

        ' Uses the shared oConexion opened in System_Initialize, so this may only run after the
        ' form has loaded.
        dr = cmdTemporal.ExecuteReader

        If dr.Read Then

            Ctrl.Text = Sql2Vb(dr!Ctacte, 8)

        End If

        dr.Close()
        cmdTemporal.Dispose()

    End Function


    ''' <summary>
    ''' Same pattern as Llena_VarCtacte, for products: Valor is matched as given, with no suffix
    ''' removed, and a match overwrites Ctrl.Text with the stored product code.
    ''' </summary>
    Public Function Llena_VarProducto(ByVal Concepto As String, ByVal Valor As String, ByVal Ctrl As Object)

        Dim cmdTemporal As New SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim STR As String

        STR = "Select Producto From Producto where " & _
              " Empresa = @Empresa and " & _
              " Producto = @Valor"

        cmdTemporal.CommandText = STR
        cmdTemporal.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        cmdTemporal.Parameters.AddWithValue("@Valor", If(Valor, ""))
        cmdTemporal.Connection = oConexion
        cmdTemporal.CommandTimeout = 0

        dr = cmdTemporal.ExecuteReader

        If dr.Read Then

            Ctrl.Text = Sql2Vb(dr!Producto, 8)

        End If

        dr.Close()
        cmdTemporal.Dispose()

    End Function

    ''' <summary>
    ''' Enables a control only when its filter applies and its default text does not end in "-"; an
    ''' empty EtiquetaTxt with Etiqueta True leaves the control enabled. It returns no value.
    ''' </summary>
    Public Function Sombrea_Ctrl(ByVal Etiqueta As Boolean, ByVal EtiquetaTxt As String, ByVal Ctrl As Windows.Forms.Control)

        If Etiqueta Then
            Ctrl.Enabled = IIf(Strings.Right(EtiquetaTxt, 1) = "-", False, True)
        Else
            Ctrl.Enabled = False
        End If

    End Function

    ''' <summary>
    ''' Resolves which code table to search through the CONFIG.TABDOC row whose code is Concepto,
    ''' whose Texto names the table type, then checks that Valor exists in that table for the
    ''' company. On a match Ctrl.Text gets the stored code.
    ''' </summary>
    Public Function Llena_Var(ByVal Concepto As String, ByVal Valor As String, ByVal Ctrl As Object)

        Dim cmdTemporal As New SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim STR As String

        STR = "Select Codigo From Gen_tabcod where " & _
            " Tipo = (select Texto from gen_tabcod where tipo = 'CONFIG.TABDOC' and Codigo = @Concepto" & _
            " And Empresa = @Empresa) and Empresa = @Empresa and codigo = @Valor"

        cmdTemporal.CommandText = STR
        cmdTemporal.Parameters.AddWithValue("@Concepto", If(Concepto, ""))
        cmdTemporal.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        cmdTemporal.Parameters.AddWithValue("@Valor", If(Valor, ""))
        cmdTemporal.Connection = oConexion
        cmdTemporal.CommandTimeout = 0

        dr = cmdTemporal.ExecuteReader


        If dr.Read Then

            Ctrl.Text = Sql2Vb(dr!Codigo, 8)

        End If

        dr.Close()
        cmdTemporal.Dispose()

    End Function
    ''' <summary>
    ''' Prefills one filter control from the report's default text and returns Etiqueta, so callers
    ''' know whether the filter applies. A trailing "-" or "+" is dropped first, so "B01+" fills
    ''' "B01".
    ''' </summary>
    Function AsignaVal(ByVal Etiqueta As Boolean, ByVal EtiquetaTxt As String, ByVal Ctrl As Windows.Forms.Control) As Boolean

        Dim xx As New ComboBox
        Dim ny As Integer
        Dim MyCtrl As Windows.Forms.Control
        Dim TxtType As String


        If Etiqueta Then

            MyCtrl = Ctrl
            TxtType = TypeName(Ctrl)

            ' TypeName is compared case-sensitively here with "Combobox"; in that branch the list
            ' item whose upper-case text equals the default is selected, otherwise the selection
            ' stays at -1.
            If TxtType = "Combobox" Then

                xx = Ctrl
                xx.SelectedIndex = -1

                If Strings.Right(EtiquetaTxt, 1) = "-" Or Strings.Right(EtiquetaTxt, 1) = "+" Then
                    EtiquetaTxt = Strings.Left(EtiquetaTxt, Len(EtiquetaTxt) - 1)
                End If

                For ny = 0 To xx.Items.Count - 1
                    If EtiquetaTxt = UCase(xx.Items.Item(ny)) Then
                        xx.SelectedIndex = ny
                        Exit For
                    End If
                Next

            Else

                If TxtType = "TextBox" Then

                    If Strings.Right(EtiquetaTxt, 1) = "-" Or Strings.Right(EtiquetaTxt, 1) = "+" Then
                        EtiquetaTxt = Strings.Left(EtiquetaTxt, Len(EtiquetaTxt) - 1)
                    End If
                    ' An existing entry is never overwritten; only an empty text box receives the
                    ' default.
                    If MyCtrl.Text = "" Then MyCtrl.Text = EtiquetaTxt

                End If

            End If

            MyCtrl = Nothing

        End If

        AsignaVal = Etiqueta

    End Function

    ''' <summary>
    ''' Called directly by PrendeFiltros after AsignaVal fills the box; the Handles-bound
    ''' txtPeriodo_LostFocus1 does the same copy for real focus changes.
    ''' </summary>
    Private Sub TxtPeriodo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        '#########################
        Const fhc_Periodo As Integer = 2
        Const fhc_Periodof As Integer = 3
        '#########################

        DBTable.Periodo = txtPeriodo.Text

    End Sub
    ''' <summary>
    ''' The upper-bound counterpart of TxtPeriodo_LostFocus, called from PrendeFiltros in the same
    ''' way.
    ''' </summary>
    Private Sub TxtPeriodoF_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        '#########################
        Const fhc_Periodo As Integer = 2
        Const fhc_Periodof As Integer = 3
        '#########################

        DBTable.Periodof = txtPeriodoF.Text

    End Sub

    ''' <summary>
    ''' Column 5 of DBTable receives the lower product bound through Control2Table.
    ''' </summary>
    Private Sub txtProdIni_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProdIni.LostFocus
        '#########################
        Const fhc_txtPIni As Integer = 5
        '#########################
        Control2Table(fhc_txtPIni, txtProdIni)
    End Sub

    ''' <summary>
    ''' Column 6 of DBTable receives the upper product bound through Control2Table.
    ''' </summary>
    Private Sub txtProdFin_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProdFin.LostFocus
        '#########################
        Const fhc_txtPFin As Integer = 6
        '#########################
        Control2Table(fhc_txtPFin, txtProdFin)
    End Sub


    ''' <summary>
    ''' Copies a control's value into DBTable.Item(Column) and shows back whatever DBTable stored,
    ''' so any change DBTable makes on assignment appears in the control. Disabled controls are
    ''' skipped, so a locked filter keeps its DBTable value.
    ''' </summary>
    Private Sub Control2Table(ByVal Column As DBTable.fhc_Columns, ByRef Ctrl As Windows.Forms.Control)

        If Not Ctrl.Enabled Then Exit Sub

        Dim vTemp As String
        Dim Txt2Table As String
        Dim TxtType As String
        Dim MyCkBox As CheckBox
        Dim MyCombo As ComboBox
        Dim MyText As TextBox

        TxtType = TypeName(Ctrl)
        If TxtType = "ComboBox" Then
            MyCombo = Ctrl
            DBTable.Item(Column) = MyCombo.Text
            vTemp = DBTable.Item(Column)
            ' StrComp returns 0 when equal, so a non-zero result, meaning DBTable changed the
            ' text, counts as True and the stored value is pushed back into the combo.
            If StrComp(MyCombo.Text, vTemp) Then
                ListBox_Set(MyCombo, vTemp)
            End If
        Else
            If TxtType = "CheckBox" Then
                MyCkBox = Ctrl
                ' Check boxes are stored as "S" or "N" and the box is re-checked from the stored
                ' value.
                DBTable.Item(Column) = IIf(MyCkBox.Checked, "S", "N")
                MyCkBox.Checked = IIf(DBTable.Item(Column) = "S", True, False)
            Else
                MyText = Ctrl
                DBTable.Item(Column) = MyText.Text
                vTemp = DBTable.Item(Column)
                If StrComp(MyText.Text, vTemp) Then
                    MyText.Text = vTemp
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts Value into a combo through late binding. An exact text match succeeds at once; an
    ''' editable style (not 2) takes any text; a drop-down list searches its items
    ''' case-insensitively (StrComp mode 1).
    ''' </summary>
    Function ListBox_Set(ByVal cbo As Object, ByVal Value As String, Optional ByVal ShowError As Boolean = True) As Boolean

        Dim xy As Integer

        'Check Exists
        If cbo.Text = Value Then

            ListBox_Set = True

            'Add Code If Not Exists
        ElseIf cbo.style <> 2 Then  '<> fmStyleDropDownList Then

            cbo.Text = Value
            ListBox_Set = True

            'Select if Exists.
        Else

            For xy = 0 To (cbo.ListCount - 1)

                If StrComp(cbo.List(xy), Value, 1) = 0 Then

                    cbo.ListIndex = xy
                    ListBox_Set = True

                    Exit Function

                End If

            Next xy

            ' With no item matching, the selection is cleared; the result is True only for an
            ' empty Value, and a non-empty one shows an error unless ShowError is False.
            cbo.ListIndex = -1
            ListBox_Set = (Len(Value) = 0)

            If ShowError And Len(Value) > 0 Then MsgBox("Valor '" & Value & "' inválido para seleccionar lista en formulario", vbCritical)

        End If

    End Function

    Private Sub CmdPreView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPreView.Click

        Exec_Report_Preview()

    End Sub

    ''' <summary>
    ''' CR_ProcessReport returns 0 when the report is ready to show, -1 for an outcome that gets no
    ''' message, and any other value as an error code that is shown to the user.
    ''' </summary>
    Private Sub Exec_Report_Preview()

        ' The "current products only" check box is read here, at run time, rather than in its own
        ' event handlers, which are empty.
        If chksolovigentes.Checked = True Then
            DBTable.SoloProdVigente = True

        Else
            DBTable.SoloProdVigente = False

        End If

        Dim Ret As Long
        Dim Vista As FormView

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The report name is taken again from the list so that DBTable builds the report currently
        ' selected.
        DBTable.reportName = DD_Format.Text

        Ret = DBTable.CR_ProcessReport()

        If Ret = 0 Then

            Vista = New FormView

            With Vista

                .View.ReportSource = DBTable.Report
                .ShowDialog()
                .Close()
                .Dispose()

            End With

            ' The report is closed and disposed once the preview dialog returns, so each preview
            ' relies on CR_ProcessReport to build a new one.
            DBTable.Report.Close()
            DBTable.Report.Dispose()

        ElseIf Ret <> -1 Then

            MsgBox("Error al ejecutar ProcessReport (" & Ret & ")", vbCritical)

        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click

        Dim ObjetoVersion As New ObtieneVersion
        Dim ObjetoVersion_ As New ObtieneVersion

        Dim strAssemblyFile As String = ""


        Try

            strAssemblyFile = System.Reflection.Assembly.GetExecutingAssembly.Location()

            With ObjetoVersion

                ' The version dialog opens only when Get_ParametrosHelp returns True; any
                ' exception ends the handler with no message.
                If .Get_ParametrosHelp(StrAplicacion, strAssemblyFile, "Comercial", StrVersAplicacion) Then
                    ObjetoVersion.ShowDialog()
                End If

            End With


        Catch ex As Exception

        End Try

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

        Dim Avanzado As New frmAvanzado

        ' The advanced dialog gets this form's DBTable before AvanzadoStart runs, so its settings
        ' apply to the next preview or print.
        Avanzado.dbtable = DBTable
        With Avanzado

            .AvanzadoStart()
            .ShowDialog()

        End With

    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Me.Dispose()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Choosing the period option shows only the period group; choosing dates shows only the date
    ''' group.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RdPeriodo.CheckedChanged
        GroupPeriodo.Visible = True
        GroupFechas.Visible = False
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RdFecha.CheckedChanged
        GroupPeriodo.Visible = False
        GroupFechas.Visible = True
    End Sub

    Private Sub txtPeriodo_LostFocus1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPeriodo.LostFocus
        DBTable.Periodo = txtPeriodo.Text
    End Sub

    Private Sub txtPeriodoF_LostFocus1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPeriodoF.LostFocus
        DBTable.Periodof = txtPeriodoF.Text
    End Sub

    Private Sub TxtFechaIni_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        DBTable.FechaIni = TxtFechaIni.Text
    End Sub

    Private Sub TxtFechaFin_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        DBTable.FechaFin = TxtFechaFin.Text
    End Sub

    ''' <summary>
    ''' RdProducto and RdDescripcion each keep OrdenProducto in step: product checked gives True,
    ''' description checked gives False.
    ''' </summary>
    Private Sub RdProducto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdProducto.CheckedChanged

        If RdProducto.Checked Then
            DBTable.OrdenProducto = True
        Else
            DBTable.OrdenProducto = False
        End If

    End Sub

    Private Sub RdDescripcion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdDescripcion.CheckedChanged

        If RdDescripcion.Checked Then
            DBTable.OrdenProducto = False
        Else
            DBTable.OrdenProducto = True
        End If

    End Sub

    Private Sub txtTipoProd_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTipoProd.LostFocus
        '#########################
        Const fhc_txtTProd As Integer = 4
        '#########################
        Control2Table(fhc_txtTProd, txtTipoProd)

    End Sub

    ''' <summary>
    ''' Column 9 of DBTable receives the lower warehouse bound; txtBodFin below feeds column 10.
    ''' </summary>
    Private Sub txtBodIni_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBodIni.LostFocus
        '#########################
        Const fhc_txtBodIni As Integer = 9
        '#########################
        Control2Table(fhc_txtBodIni, txtBodIni)
    End Sub

    Private Sub txtBodFin_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBodFin.LostFocus
        '#########################
        Const fhc_txtBodFin As Integer = 10
        '#########################
        Control2Table(fhc_txtBodFin, txtBodFin)
    End Sub

    Private Sub CmdImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdImprimir.Click

        Exec_Report_Printer()


    End Sub

    ''' <summary>
    ''' Same report build as Exec_Report_Preview, but a ready report goes to the printer chosen in
    ''' PrintDialog1; cancelling the dialog prints nothing.
    ''' </summary>
    Private Sub Exec_Report_Printer()

        Dim MyPrinterSettings As New Drawing.Printing.PrinterSettings

        If chksolovigentes.Checked = True Then
            DBTable.SoloProdVigente = True

        Else
            DBTable.SoloProdVigente = False

        End If

        Dim Ret As Long

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        DBTable.reportName = DD_Format.Text

        Ret = DBTable.CR_ProcessReport()

        If Ret = 0 Then

            ' The dialog starts from a new PrinterSettings, which defaults to the system's default
            ' printer, and only the chosen printer name is copied to the report.
            PrintDialog1.PrinterSettings = MyPrinterSettings

            If PrintDialog1.ShowDialog() = DialogResult.OK Then

                MyPrinterSettings = PrintDialog1.PrinterSettings
                DBTable.Report.PrintOptions.PrinterName = MyPrinterSettings.PrinterName

                ' Prints one collated copy of the report.
                DBTable.Report.PrintToPrinter(1, True, 0, 0)

            End If

        Else

            If Ret <> -1 Then
                MsgBox("Error al ejecutar ProcessReport (" & Ret & ")", vbCritical)
            End If

        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Opens the help file at the topic for HelpContextID; &amp;HF is the HtmlHelp context command,
    ''' and Val turns the stored ID into a number.
    ''' </summary>
    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click

        Dim lContext As Long
        Dim strHelpFile As String
        Dim nRet As Long
        Const HH_HELP_CONTEXT As Integer = &HF

        lContext = Val(HelpContextID)

        ' Cuts the executable's file name from the assembly path to get its folder: with
        ' StrAplicacionExe "StockProductoNET" (16 characters), 16 + 5 = 21 characters go, which is
        ' exactly "\StockProductoNET.exe", and the backslash is added back before HelpFile.
        strHelpFile = Strings.Left(System.Reflection.Assembly.GetExecutingAssembly.Location, Len(System.Reflection.Assembly.GetExecutingAssembly.Location) - (Len(StrAplicacionExe) + 5))

        nRet = HTMLHelp_BaseCall(0, strHelpFile & "\" & HelpFile, HH_HELP_CONTEXT, lContext)

    End Sub

    ''' <summary>
    ''' Opens the help file's search page (HtmlHelp command 2) with a zero argument.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click

        Dim strHelpFile As String

        strHelpFile = Strings.Left(System.Reflection.Assembly.GetExecutingAssembly.Location, Len(System.Reflection.Assembly.GetExecutingAssembly.Location) - (Len(StrAplicacionExe) + 5))

        Dim nRet As Long
        Dim lContext As Long
        Const HH_HELP_SEARCH As Integer = &H2
        lContext = Val(0)
        nRet = HTMLHelp_BaseCall(0, strHelpFile & "\" & HelpFile, HH_HELP_SEARCH, lContext)

    End Sub

    ''' <summary>
    ''' Opens the help file's default topic (HtmlHelp command 0).
    ''' </summary>
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click

        Dim strHelpFile As String

        strHelpFile = Strings.Left(System.Reflection.Assembly.GetExecutingAssembly.Location, Len(System.Reflection.Assembly.GetExecutingAssembly.Location) - (Len(StrAplicacionExe) + 5))

        Dim nRet As Long
        Dim lContext As Long
        Const HH_DISPLAY_TOPIC As Integer = &H0
        lContext = Val(0)
        nRet = HTMLHelp_BaseCall(0, strHelpFile & "\" & HelpFile, HH_DISPLAY_TOPIC, lContext)

    End Sub

    Private Sub F8BodIni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8BodIni.Click


        Dim Consulta As New Evtazo.FlexQuery
        Dim Fields As String

        ' Lists warehouse codes from the code table named by the CONFIG.TABDOC row whose code is
        ' BODEGA, for the current company.
        Fields = "Select Codigo,'' codigo1 " & _
                 "From Gen_tabcod " & _
                 "where Tipo = (select Texto from gen_tabcod where tipo = 'CONFIG.TABDOC' and Codigo = 'BODEGA'" & _
                 " And Empresa = '$EMPRESA$') and Empresa = '$EMPRESA$' "
        Fields = Replace(Fields, "$EMPRESA$", MyAudit.empresa)

        Consulta = CreateObject("Evtazo.FlexQuery")

        With Consulta
            .Conexion = conODBC
            .Titulo = "Consulta de bodegas"
            .SelectSQL = Fields
            .Columna(1) = "Codigo#30#Codigo#LIKE"
            .Columna(2) = "#0#codigo1#"
            .Muestra()
            If Not .ValorColumna(1) = "" Then
                txtBodIni.Text = .ValorColumna(1)
                DBTable.BodIni = .ValorColumna(1)
            End If
        End With
        Consulta = Nothing
    End Sub

    ''' <summary>
    ''' Same warehouse lookup as F8BodIni_Click, filling the upper warehouse bound.
    ''' </summary>
    Private Sub F8BodFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8BodFin.Click

        Dim Consulta As New Evtazo.FlexQuery
        Dim Fields As String

        Fields = "Select Codigo,'' codigo1 " & _
                 "From Gen_tabcod " & _
                 "where Tipo = (select Texto from gen_tabcod where tipo = 'CONFIG.TABDOC' and Codigo = 'BODEGA'" & _
                 " And Empresa = '$EMPRESA$') and Empresa = '$EMPRESA$' "
        Fields = Replace(Fields, "$EMPRESA$", MyAudit.empresa)


        Consulta = CreateObject("Evtazo.FlexQuery")

        With Consulta
            .Conexion = conODBC
            .Titulo = "Consulta de bodegas"
            .SelectSQL = Fields
            .Columna(1) = "Codigo#30#Codigo#LIKE"
            .Columna(2) = "#0#codigo1#"
            .Muestra()
            If Not .ValorColumna(1) = "" Then
                txtBodFin.Text = .ValorColumna(1)
                DBTable.BodFin = .ValorColumna(1)
            End If
        End With
        Consulta = Nothing

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged

        If Check1.Checked = True Then
            DBTable.IncFiltros = True
        Else
            DBTable.IncFiltros = False
        End If


    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

        Exec_Report_Preview()


    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click

        Exec_Report_Printer()

    End Sub

    ''' <summary>
    ''' F8 in each lookup text box runs the same handler as the box's F8 button.
    ''' </summary>
    Private Sub txtTipoProd_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTipoProd.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8TipoProd_Click(sender, e)
        End If
    End Sub

    Private Sub txtProdIni_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProdIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ProdIni_Click(sender, e)
        End If
    End Sub

    Private Sub txtProdFin_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProdFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ProdFin_Click(sender, e)
        End If
    End Sub

    Private Sub txtBodIni_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBodIni.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8BodIni_Click(sender, e)
        End If
    End Sub

    Private Sub txtBodFin_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBodFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8BodFin_Click(sender, e)
        End If
    End Sub

    Private Sub F8Periodo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8Periodo.Click

        Dim Consulta As New Evtazo.FlexQuery
        Dim Fields As String

        ' Lists period codes of the company, skipping any whose flag is 'N': the flag is the
        ' second character of texto1, or texto when texto1 is empty or null. A texto1 of "SN" is
        ' excluded, and "SS" is kept.
        Fields = "Select distinct(Codigo) codigo,'' codigo1 from gen_tabcod " & _
                 "where tipo = 'CONFIG.PERIODO'" & _
                 " And Empresa = '$EMPRESA$'" & _
                 "and (case coalesce(texto1,'') when '' then texto else Substring(Texto1,2,1) END) <> 'N'"
        Fields = Replace(Fields, "$EMPRESA$", MyAudit.empresa)


        Consulta = CreateObject("Evtazo.FlexQuery")

        With Consulta
            .Conexion = conODBC
            .Titulo = "Consulta de Periodos"
            .SelectSQL = Fields
            .Columna(1) = "Periodos#15#codigo#LIKE"
            .Columna(2) = "#0#codigo1#"
            .Muestra()

            If Not .ValorColumna(1) = "" Then
                txtPeriodo.Text = .ValorColumna(1)
                DBTable.Periodo = .ValorColumna(1)
            End If
        End With
        Consulta = Nothing
    End Sub

    Private Sub F8PeriodoF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8PeriodoF.Click

        Dim Consulta As New Evtazo.FlexQuery
        Dim Fields As String

        Fields = "Select distinct(Codigo) codigo,'' codigo1 from gen_tabcod " & _
                 "where tipo = 'CONFIG.PERIODO'" & _
                 " And Empresa = '$EMPRESA$'" & _
                 "and (case coalesce(texto1,'') when '' then texto else Substring(Texto1,2,1) END) <> 'N'"
        Fields = Replace(Fields, "$EMPRESA$", MyAudit.empresa)

        Consulta = CreateObject("Evtazo.FlexQuery")

        With Consulta
            .Conexion = conODBC
            .Titulo = "Consulta de Periodos"
            .SelectSQL = Fields
            .Columna(1) = "Periodos#15#codigo#LIKE"
            .Columna(2) = "#0#codigo1#"
            .Muestra()
            If Not .ValorColumna(1) = "" Then
                txtPeriodoF.Text = .ValorColumna(1)
                DBTable.Periodof = .ValorColumna(1)
            End If
        End With
        Consulta = Nothing

    End Sub

    ''' <summary>
    ''' The pickers' display text, not their Date value, is what DBTable receives on each change.
    ''' </summary>
    Private Sub TxtFechaIni_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtFechaIni.ValueChanged
        DBTable.FechaIni = TxtFechaIni.Text
    End Sub

    Private Sub TxtFechaFin_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtFechaFin.ValueChanged
        DBTable.FechaFin = TxtFechaFin.Text
    End Sub

    Private Sub txtPeriodoF_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPeriodoF.TextChanged

    End Sub

    Private Sub ChkSinMovto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSinMovto.CheckedChanged

        ' Takes effect only for reports whose names start with one of the three texts; checking it
        ' then sets ProdSinMovto and disables the with-stock and without-stock choices, while any
        ' other state clears the flag and re-enables them.
        If ChkSinMovto.Checked And (InStr(Mid(DBTable.reportName, 1, 31), "Stock x Producto Sin Movimiento") = 1 Or _
        InStr(Mid(DBTable.reportName, 1, 27), "Stock x Producto Sin Ventas") = 1 Or _
        InStr(Mid(DBTable.reportName, 1, 28), "Stock x Producto Sin Compras") = 1) Then

            DBTable.ProdSinMovto = True
            RadioButton1.Enabled = False
            RadioButton3.Enabled = False
        Else
            DBTable.ProdSinMovto = False
            RadioButton1.Enabled = True
            RadioButton3.Enabled = True

        End If


    End Sub

    ''' <summary>
    ''' RadioButton1 means products with stock, RadioButton3 products without stock, and
    ''' RadioButton2 neither flag. Since unchecking one button and checking another each raise a
    ''' change event, the two flags end as set by whichever handler runs last.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged

        If RadioButton1.Checked = True Then

            DBTable.ProdStock = True
            DBTable.ProdSinStock = False

        Else

            DBTable.ProdStock = False
            DBTable.ProdSinStock = False

        End If

    End Sub

    Private Sub ChkSinMovto_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSinMovto.CheckedChanged

    End Sub

    Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged

    End Sub

    Private Sub RdProducto_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub RdDescripcion_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then

            DBTable.ProdStock = False
            DBTable.ProdSinStock = False

        Else

            DBTable.ProdStock = True
            DBTable.ProdSinStock = True

        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked = True Then

            DBTable.ProdSinStock = True
            DBTable.ProdStock = False

        Else

            DBTable.ProdSinStock = False
            DBTable.ProdStock = False

        End If


    End Sub

    Private Sub GroupBox4_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox4.Enter

    End Sub

    Private Sub GroupBox3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox3.Enter

    End Sub

    Private Sub chksolovigentes_CheckedChanged(sender As Object, e As EventArgs) Handles chksolovigentes.CheckedChanged

    End Sub

    Private Sub chksolovigentes_LostFocus(sender As Object, e As EventArgs) Handles chksolovigentes.LostFocus

    End Sub


End Class
