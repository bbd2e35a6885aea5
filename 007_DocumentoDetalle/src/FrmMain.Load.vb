' Startup and filter-selection logic for a report form over commercial documents. On load,
' System_Initialize logs on twice through MyAudit, derives and opens two SQL Server connections
' and initializes DBTable, then hands off to Program_Initialize to fill the report list and
' default dates, periods and states. The remaining handlers run lookup dialogs, either
' Evtazo.FlexQuery or Call_ConsF8, and copy the picked value into both a textbox and the matching
' DBTable property. DBTable is the shared state: choices made earlier, such as Producto,
' ClaseDocto, TipoDocto and TipoProd, narrow the queries of later lookups. Changing the report
' format re-reads its definition and turns dependent controls on or off.
Imports Evtazo
Imports System.Data.SqlClient
Imports System.ComponentModel
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All setup runs from this single call, so the form is usable only after System_Initialize
        ' finishes without ending the process.
        System_Initialize()
    End Sub

    'INICIA RUTINAS DE SOPORTE DE CONFIGURACION DE ESTA APLICACION
    Private Sub System_Initialize()

        ' Used only to obtain the token passed to MyAudit before the first logon.
        Dim ctrlFlex1 As New CtrlFlex.CtrlFlexControl
        Dim strConx As String
        Dim strConxSeg As String

        ' Asociacion a estructuras
        StatusBar1.Panels.Add("ficha1")
        ' Panel 1 sizes itself to its text, so its width is known only after the company name is
        ' written into it further down.
        StatusBar1.Panels.Add("ficha2").AutoSize = StatusBarPanelAutoSize.Contents

        ' Read once here and split into two strings below.
        Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version

        ' Iniciar la Auditoria
        With MyAudit
            .MiApp = New Flex32.App(Application.ExecutablePath)
            .token = ctrlFlex1.GetToken
            ' A nonzero result from the application logon terminates the whole process with End,
            ' not just this method.
            If .Logon(conODBC, "COMERCIAL", "DOCUMENTODETALLENET", "7.12.0.2") <> 0 Then
                End
            End If
            StatusBar1.Panels(0).Text = "Inicializando aplicación ..."
        End With

        ' A nonzero result from the second logon, on segODBC, leaves this method early, so neither
        ' connection is opened and Program_Initialize does not run.
        If MyAudit.Logon(segODBC, "*", "*", "7.12.0.5") <> 0 Then Exit Sub

        ' Panel 0 takes the rest of a 580 pixel bar: if the company name makes panel 1 180 wide,
        ' panel 0 becomes 400.
        StatusBar1.Panels(1).Text = MyAudit.NombreEmpresa

        ' Dimensiones de los "mensajes" y "botones"
        StatusBar1.Panels(0).Width = 580 - StatusBar1.Panels(1).Width

        ' Lee la version de la app
        StrVersSistema = Version.Major & "." & Version.Minor
        StrVersAplicacion = Version.Major & "." & Version.Minor & "." & Version.MajorRevision & "." & Version.MinorRevision

        StrAplicacion = "Documento Detalle NET"
        StrAplicacionExe = "DocumentoDetalleNET"
        HelpFile = "COMERCIAL.CHM"
        HelpContextID = 158

        'Crea la conexion NET 
        strConx = ConstruyeConexNet(conODBC.Connect)
        ' The ADO.NET connection string is derived from the ODBC object's Connect string, so both
        ' access the same database.
        oConexion.ConnectionString = strConx
        oConexion.Open()

        'Crea la conexion NET-Seguridad 
        strConxSeg = ConstruyeConexNet(segODBC.Connect)
        ' The security connection is built the same way from segODBC, which was logged on just
        ' above.
        oConexionSeg.ConnectionString = strConxSeg
        oConexionSeg.Open()

        ' Runs only after both connections are open; if it fails, the process ends.
        If Not DBTable.DBInitialize Then
            End
        End If

        ' Runs before the status text is cleared, so "Inicializando aplicación ..." stays visible
        ' while the defaults load.
        Program_Initialize()

        StatusBar1.Panels(0).Text = ""

    End Sub


    ''' <summary>
    ''' Sets the form's default filters and mirrors each one into DBTable, so a report can run
    ''' without the user touching any control.
    ''' </summary>
    Private Sub Program_Initialize()
        Dim i As Integer

        ' Iniciar Reportes Disponibles
        DD_Format.Items.Clear()
        For i = 0 To DBTable.ReportsCount - 1
            ' Each report file known to DBTable becomes one entry, in DBTable's order.
            DD_Format.Items.Add(DBTable.pReportsFile(i))
        Next

        If DD_Format.Items.Count > 0 Then
            ' Setting the index from -1 to 0 raises SelectedIndexChanged, so the DD_Format handler
            ' already runs here, before the product, date and period defaults below are assigned.
            DD_Format.SelectedIndex = 0
        End If


        DBTable.Producto = "Todos"
        DBTable.CliProv = ""

        ' Iniciar caja de fecha inicial y final en DBTable
        TxtFechaIni.Value = Format("01/01/" & Trim(Year(Now)), "Short date")
        ' The start date defaults to January 1 of the current year, and the end date to today.
        DBTable.FechaIni = TxtFechaIni.Value
        TxtFechaFin.Value = Format(Now, "Short date")
        DBTable.FechaFin = TxtFechaFin.Value

        'Iniciar Periodos de Contabilizacion en DBTable
        Dim PeriodoIni As String
        Dim PeriodoFin As String

        ' Periods have the form year plus two-digit month: Right("0" & "3", 2) gives "03" and
        ' Right("0" & "11", 2) gives "11", so a March run yields "202x01" to "202x03".
        PeriodoIni = Trim(Year(Now)) & Strings.Right("0" & Trim(Month(TxtFechaIni.Value)), 2)
        PeriodoFin = Trim(Year(Now)) & Strings.Right("0" & Trim(Month(Now)), 2)

        DBTable.Periodo = PeriodoIni
        DBTable.Periodof = PeriodoFin

        TxtPeriodo.Text = DBTable.Periodo
        TxtPeriodoF.Text = DBTable.Periodof

        'Busca Agregar filtros
        DBTable.IncFiltros = True
        ' Keeps the checkbox consistent with the IncFiltros value set just above.
        Check1.Checked = True

        'Estados Ventas
        Dim arr_Vigencos() As String

        ' The state list comes from the distinct values DBTable reports for its Vigencia column
        ' and is loaded into CboEstado.
        arr_Vigencos = DBTable.ListValue(DBTable.fhc_Columns.fhc_Vigencia)

        ' Only the delivery start date gets a default here; DBTable.FechaEntregaIni is filled from
        ' it only when a "Compra" format is selected.
        TxtFechaEntregaIni.Value = Format("01/01/" & Trim(Year(Now)), "Short date")
        ListBox_Load(CboEstado, arr_Vigencos)

    End Sub


    ''' <summary>
    ''' The five product menu items behave like radio buttons: each handler sets DBTable.Producto
    ''' and checks only its own item.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        'Todos
        DBTable.Producto = "Todos"
        MenuItem9.Checked = True
        MenuItem10.Checked = False
        MenuItem11.Checked = False
        MenuItem12.Checked = False
        MenuItem13.Checked = False
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        'compras
        DBTable.Producto = "Compras"
        MenuItem10.Checked = True
        MenuItem9.Checked = False
        MenuItem11.Checked = False
        MenuItem12.Checked = False
        MenuItem13.Checked = False

    End Sub

    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        'Ventas
        DBTable.Producto = "Ventas"
        MenuItem11.Checked = True
        MenuItem9.Checked = False
        MenuItem10.Checked = False
        MenuItem12.Checked = False
        MenuItem13.Checked = False

    End Sub

    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        'Inventario
        DBTable.Producto = "Inventario"
        MenuItem12.Checked = True
        MenuItem9.Checked = False
        MenuItem10.Checked = False
        MenuItem11.Checked = False
        MenuItem13.Checked = False

    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        'Produccion
        DBTable.Producto = "Produccion"
        MenuItem13.Checked = True
        MenuItem9.Checked = False
        MenuItem10.Checked = False
        MenuItem11.Checked = False
        MenuItem12.Checked = False

    End Sub

    Private Sub TxtFechaIni_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub


    Private Sub TxtFechaFin_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

    ''' <summary>
    ''' Lists the document classes the logged-on user may read, meaning rows whose permission field
    ''' contains R for that user or for "*", within the current company.
    ''' </summary>
    Private Sub F8ClaseDocto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8ClaseDocto.Click
        'Llama al consultas flexibles y a la seleccion de la clase de documento
        Dim qfTmp As Evtazo.FlexQuery
        Dim Cola As String
        qfTmp = New Evtazo.FlexQuery

        If DBTable.Producto = "" Or DBTable.Producto = "Todos" Then
            Cola = _
            "SELECT DISTINCT(upper(B.CLASE)) CLASE,'' clase1 " & _
            "FROM TIPODOCUMENTOSEG A, TIPODOCUMENTO B " & _
            "WHERE A.EMPRESA='$EMPRESA$' " & _
            "AND B.EMPRESA = A.EMPRESA AND B.TIPODOCTO = A.TIPODOCTO " & _
            "AND (A.USR = '$USER$' OR A.USR = '*') and  a.permisos like '%R%' "
        Else
            Cola = _
            "SELECT DISTINCT(upper(B.CLASE)) CLASE,'' clase1 " & _
            " FROM TIPODOCUMENTOSEG A, TIPODOCUMENTO B " & _
            "WHERE A.EMPRESA='$EMPRESA$' " & _
            "AND B.EMPRESA = A.EMPRESA AND B.TIPODOCTO = A.TIPODOCTO " & _
            "AND (A.USR = '$USER$' OR A.USR = '*') AND a.permisos like '%R%' and B.Sistema = '$Producto$' "

            ' $Producto$ is replaced only inside this branch, because only this query text
            ' contains it.
            Cola = Replace(Cola, "$Producto$", DBTable.Producto)

        End If


        ' The company and user placeholders are filled after the branch, so both query variants
        ' get them.
        Cola = Replace(Cola, "$EMPRESA$", MyAudit.empresa)
        Cola = Replace(Cola, "$USER$", MyAudit.Usuario)

        qfTmp = CreateObject("Evtazo.FlexQuery")

        With qfTmp
            .Conexion = conODBC
            .Titulo = "Consulta de clase de documentos"
            .SelectSQL = Cola
            .Param(1) = "CLASE DOCUMENTO#30#CLASE#LIKE"
            .Param(2) = "#0#clase1#"
            .Muestra()
            ' An empty first column means the dialog closed without a choice, and the previous
            ' class stays in effect.
            If .ValorColumna(1) <> "" Then
                TxtClaseDocto.Text = .ValorColumna(1)
                DBTable.ClaseDocto = .ValorColumna(1)
            End If
        End With

        qfTmp = Nothing


    End Sub

    ''' <summary>
    ''' Same permission filter as the class lookup, narrowed further by DBTable.ClaseDocto when a
    ''' class has already been chosen.
    ''' </summary>
    Private Sub F8TipoDocto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8TipoDocto.Click
        'Llama al consultas flexibles y a la seleccion de el Tipo de Documento
        Dim qfTmp As Evtazo.FlexQuery
        Dim Cola As String
        qfTmp = New Evtazo.FlexQuery

        If DBTable.Producto = "" Or DBTable.Producto = "Todos" Then
            Cola = " SELECT DISTINCT(upper(TIPODOCTO)) TIPODOCTO,'' tipodocto1" & _
                  " FROM tipodocumento  " & _
                  " WHERE EMPRESA = '$EMPRESA$' " & _
                  " and tipodocto in (select tipodocto from tipodocumentoseg " & _
                   " where empresa='$EMPRESA$' AND PERMISOS LIKE '%R%' and (USR = '$USER$' OR USR = '*')) " & _
                   " "

            ' The condition is appended before the placeholders are replaced, so $ClaseDocto$ is
            ' filled in by the shared Replace calls below.
            If DBTable.ClaseDocto <> "" Then
                Cola = Cola & " And Clase = '$ClaseDocto$' "
            End If


        Else
            Cola = "SELECT DISTINCT(upper(TIPODOCTO)) TIPODOCTO,'' tipodocto1" & _
                   " FROM TIPODOCUMENTO  " & _
                   "WHERE EMPRESA = '$EMPRESA$' " & _
                    " and tipodocto in (select tipodocto from tipodocumentoseg " & _
                    " where empresa='$EMPRESA$' AND PERMISOS LIKE '%R%' and (USR = '$USER$' OR USR = '*'))  " & _
                    " and SISTEMA ='$Producto$' "

            If DBTable.ClaseDocto <> "" Then
                Cola = Cola & " And Clase = '$ClaseDocto$' "
            End If

            Cola = Replace(Cola, "$Producto$", DBTable.Producto)

        End If

        Cola = Replace(Cola, "$EMPRESA$", MyAudit.empresa)
        Cola = Replace(Cola, "$USER$", MyAudit.Usuario)
        ' Single quotes in the class are doubled, so a class such as A'B becomes 'A''B' in the SQL
        ' text.
        Cola = Replace(Cola, "$ClaseDocto$", Replace(DBTable.ClaseDocto, "'", "''"))


        qfTmp = CreateObject("Evtazo.FlexQuery")

        With qfTmp
            .Conexion = conODBC
            .Titulo = "Consulta de tipo documentos"
            .SelectSQL = Cola
            .Param(1) = "TIPO DOCUMENTO#30#TIPODOCTO#LIKE"
            .Param(2) = "#0#tipodocto1#"
            .Muestra()
            If .ValorColumna(1) <> "" Then
                TxtTipoDocto.Text = .ValorColumna(1)
                DBTable.TipoDocto = .ValorColumna(1)
            End If
        End With

        qfTmp = Nothing

        'busca si atributos

        Busca_Atrib_docto()


    End Sub


    ''' <summary>
    ''' Reads the Cliente and Proveedor flags of the selected document type to decide which kind of
    ''' account lookup to open.
    ''' </summary>
    Private Sub F8Cliprov_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8Cliprov.Click
        Dim bOk As Boolean
        Dim sCampoRet(10) As String
        Dim CmdEnc As SqlCommand
        Dim qrySeek As SqlDataReader
        Dim SQL_enc As String

        'Quien lo habilito
        CmdEnc = New SqlCommand
        SQL_enc = "Select Cliente,proveedor From Tipodocumento where Tipodocto = @TipoDocto and Empresa = @Empresa "

        ' If returns "" when the value is Nothing, so the parameters are never null.
        CmdEnc.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        CmdEnc.Parameters.AddWithValue("@TipoDocto", If(DBTable.TipoDocto, ""))

        CmdEnc.CommandText = SQL_enc
        CmdEnc.Connection = oConexion
        ' A timeout of 0 lets the command wait with no time limit.
        CmdEnc.CommandTimeout = 0
        qrySeek = CmdEnc.ExecuteReader


        ' With no matching type row, no lookup opens and sCampoRet(1) stays Nothing, which VB
        ' compares as equal to "", so the current value is kept.
        If qrySeek.Read Then
            'llama a F8
            bOk = Call_ConsF8(IIf(qrySeek("Cliente") = "S" And qrySeek("Proveedor") = "S", "CliProv", IIf(qrySeek("Proveedor") = "S", "Proveedor", "Cliente")), "Comercial.qry", MyAudit.empresa, sCampoRet)
        End If
        ' The reader is closed on the shared oConexion before its results are used.
        qrySeek.Close()

        If sCampoRet(1) <> "" Then
            txtCliProv.Text = sCampoRet(1)
            DBTable.CliProv = sCampoRet(1)
        End If

    End Sub

    ''' <summary>
    ''' Lists foliation classes of COMPRAS document types only; the button is enabled only for
    ''' formats whose name contains "ClaseFoliacion".
    ''' </summary>
    Private Sub F8ClaseFol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8ClaseFol.Click
        'Llama al consultas flexibles y a la seleccion de la clase de Foliacion de revision
        Dim qfTmp As Evtazo.FlexQuery
        Dim Cola As String
        qfTmp = New Evtazo.FlexQuery

        Cola = "select distinct(upper(folioclase)) folioclase,'' folioclase1 from tipodocumento" & _
                " where empresa = '$EMPRESA$' and sistema = 'COMPRAS' "

        Cola = Replace(Cola, "$EMPRESA$", MyAudit.empresa)
        qfTmp = CreateObject("Evtazo.FlexQuery")

        With qfTmp
            .Conexion = conODBC
            .Titulo = "Consulta de tipo documentos"
            .SelectSQL = Cola
            .Param(1) = "CLASE FOLIACIÓN#30#folioclase#LIKE"
            .Param(2) = "#0#folioclase1#"
            .Muestra()
            If .ValorColumna(1) <> "" Then
                TxtClaseFol.Text = .ValorColumna(1)
                DBTable.ClaseFol = .ValorColumna(1)
            End If
        End With

        qfTmp = Nothing


    End Sub



    Private Sub F8NroDoctoIni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8NroDoctoIni.Click
        Dim bOk As Boolean
        Dim sCampoRet(10) As String

        ' Habilita la consulta para el programa 
        bOk = Call_ConsF8("Documentos-Tipo-Op", "Comercial.qry", MyAudit.empresa & "#" & DBTable.TipoDocto & "#" & Format(DBTable.FechaIni, "dd/MM/yyyy") & "#" & Format(DBTable.FechaFin, "dd/MM/yyyy") & IIf(DBTable.CliProv <> "", "#And d.idctacte='" & Replace(DBTable.CliProv, "'", "''") & "'", "# "), sCampoRet)
        ' Element 2 of the result holds the document number.
        If sCampoRet(2) <> "" Then 'Retorno correcto, evaluando que no se pulso <esc>
            TxtNroDoctoIni.Text = sCampoRet(2)
            ' Runs the same processing as a number typed in by hand.
            Call TxtNroDoctoIni_LostFocus(sender, e)
        Else
            TxtNroDoctoIni.Focus()
        End If
    End Sub



    Private Sub F8NroDoctoFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8NroDoctoFin.Click
        Dim bOk As Boolean
        Dim sCampoRet(10) As String

        ' Habilita la consulta para el programa 
        bOk = Call_ConsF8("Documentos-Tipo-Op", "Comercial.qry", MyAudit.empresa & "#" & DBTable.TipoDocto & "#" & Format(DBTable.FechaIni, "dd/MM/yyyy") & "#" & Format(DBTable.FechaFin, "dd/MM/yyyy") & IIf(DBTable.CliProv <> "", "#And d.idctacte='" & Replace(DBTable.CliProv, "'", "''") & "'", "# "), sCampoRet)
        ' Same lookup and the same argument as the start number, filling the end number instead.
        If sCampoRet(2) <> "" Then 'Retorno correcto, evaluando que no se pulso <esc>
            TxtNroDoctoFin.Text = sCampoRet(2)
            Call TxtNroDoctoFin_LostFocus(sender, e)
        Else
            TxtNroDoctoFin.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Lists the distinct product types of the current company, sorted by type.
    ''' </summary>
    Private Sub F8TipoProd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8TipoProd.Click
        'llama a las consultas flexibles
        Dim qfTmp As Evtazo.FlexQuery
        Dim Cola As String
        qfTmp = New Evtazo.FlexQuery

        Cola = "select distinct(tipoproducto) tipoproducto,'' tipoproducto1 from tipodocumentoprod Where Empresa = '$EMPRESA$' order by Tipoproducto"

        Cola = Replace(Cola, "$EMPRESA$", MyAudit.empresa)


        qfTmp = CreateObject("Evtazo.FlexQuery")

        With qfTmp
            .Conexion = conODBC
            .Titulo = "Consulta de tipo documentos"
            .SelectSQL = Cola
            .Param(1) = "Tipo Producto#30#tipoProducto#LIKE"
            .Param(2) = "#0#tipoproducto1#"
            .Muestra()
            If .ValorColumna(1) <> "" Then
                TxtTipoProd.Text = .ValorColumna(1)
                DBTable.TipoProd = .ValorColumna(1)
            End If
        End With

        qfTmp = Nothing


    End Sub

    Private Sub F8ProdIni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8ProdIni.Click
        Dim bOk As Boolean
        Dim sCampoRet(10) As String

        ' A chosen product type switches to the "ProductoTipo" lookup and appends the type after
        ' '#'.
        If DBTable.TipoProd <> "" Then
            bOk = Call_ConsF8("ProductoTipo", "Comercial.qry", MyAudit.empresa & "#" & DBTable.TipoProd, sCampoRet)
        Else
            bOk = Call_ConsF8("Producto", "Comercial.qry", MyAudit.empresa, sCampoRet)
        End If

        ' Success is judged by element 2, but the product code stored is element 1.
        If sCampoRet(2) <> "" Then
            txtProdIni.Text = sCampoRet(1)
            DBTable.ProdIni = sCampoRet(1)
        Else
            txtProdIni.Focus()
        End If

    End Sub


    ''' <summary>
    ''' Mirrors F8ProdIni for the upper product bound, with the same type-dependent lookup.
    ''' </summary>
    Private Sub F8ProdFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8ProdFin.Click
        Dim bOk As Boolean
        Dim sCampoRet(10) As String

        If DBTable.TipoProd <> "" Then
            bOk = Call_ConsF8("ProductoTipo", "Comercial.qry", MyAudit.empresa & "#" & DBTable.TipoProd, sCampoRet)
        Else
            bOk = Call_ConsF8("Producto", "Comercial.qry", MyAudit.empresa, sCampoRet)
        End If

        If sCampoRet(2) <> "" Then
            txtProdFin.Text = sCampoRet(1)
            DBTable.ProdFin = sCampoRet(1)
        Else
            txtProdFin.Focus()
        End If


    End Sub


    Private Sub DD_Format_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DD_Format.SelectedIndexChanged
        ' Loads the newly selected report definition into DBTable first, because the EtiOrden
        ' check below depends on it.
        DBTable.Leer_Rpt(DD_Format.Text)

        ' When EtiOrden is true, the classification is cleared only if one is currently chosen;
        ' otherwise it is always cleared and its handler re-run.
        If DBTable.EtiOrden Then
            If CboClasi.Items.Count > 0 Then
                If CboClasi.Text <> "" Then
                    CboClasi.SelectedIndex = -1
                    Call CboClasi_SelectedIndexChanged(sender, e)
                End If
            End If
        Else

            CboClasi.SelectedIndex = -1
            Call CboClasi_SelectedIndexChanged(sender, e)

        End If

        ' InStr returns the match position, and any nonzero position counts as True, so these
        ' checks test whether the format name contains the text.
        If InStr(DD_Format.Text, "Inventario") Then
            CboEstado.Enabled = False
            Label4.Enabled = False
        Else
            CboEstado.Enabled = True
            Label4.Enabled = True
        End If

        If InStr(DD_Format.Text, "ClaseFoliacion") Then
            F8ClaseFol.Enabled = True
            TxtClaseFol.Enabled = True
            LblClaseFol.Enabled = True

        Else
            F8ClaseFol.Enabled = False
            TxtClaseFol.Enabled = False
            LblClaseFol.Enabled = False


        End If

        ' Delivery dates are passed as dd/MM/yyyy strings only for formats containing "Compra";
        ' every other format clears them.
        If InStr(DD_Format.Text, "Compra") Then

            DBTable.FechaEntregaIni = Format(TxtFechaEntregaIni.Value.Date, "dd/MM/yyyy")
            DBTable.FechaEntregaFin = Format(TxtFechaEntregaFin.Value.Date, "dd/MM/yyyy")
        Else
            DBTable.FechaEntregaIni = ""
            DBTable.FechaEntregaFin = ""


        End If

        If InStr(DD_Format.Text, "Consumos") Then
            ChkAgrCliente.Enabled = True
            ChkAgrCliente.Visible = True


        Else
            ChkAgrCliente.Enabled = False
            ChkAgrCliente.Visible = False

        End If


        ' PrendeFiltros runs before the KIT check, so the forced "Producto" classification is
        ' applied last.
        PrendeFiltros(sender, e)
        ' The name is upper-cased first, so "Kit" and "kit" also match.
        If InStr(DD_Format.Text.ToUpper, "KIT") Then
            CboClasi.Text = "Producto"
            CboClasi.Enabled = False
        Else
            CboClasi.Enabled = True
        End If
    End Sub
End Class
