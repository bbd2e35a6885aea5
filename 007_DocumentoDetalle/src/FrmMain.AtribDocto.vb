' Fills in the report filters on the main form. The F8 key and the F8 buttons open FlexQuery
' lookups for the start and end period. The date pickers, combo box and check box copy their
' values into DBTable as the user changes them. Busca_Atrib_docto reads the flags of the chosen
' document type and then calls PrendeFiltros_tdocto, which turns each filter group on or off from
' those flags. CmdComentario_Click opens the comment dialog, reloads the report settings, and then
' sets controls by matching words in the report name.
Imports ADODB
Imports System.Data.SqlClient
Imports Evtazo
Imports CrystalDecisions.CrystalReports.Engine
Imports Application = System.Windows.Forms.Application

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pressing F8 in the end-zone box runs the same lookup as its F8 button, passing the key event
    ''' through as the EventArgs.
    ''' </summary>
    Private Sub TxtZonaFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtZonaFin.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8ZonaFin_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Lists the distinct period codes for the current company, leaving out any code whose marker
    ''' is 'N'. That marker is the second character of texto1, or texto when texto1 is null or
    ''' empty. The chosen code goes to both the start-period box and DBTable.
    ''' </summary>
    Private Sub F8Periodo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F8Periodo.Click
        Dim QFecha As New FlexQuery
        Dim SQl$
        SQl = "Select distinct(Codigo) codigo,'' codigo1 from gen_tabcod where tipo = 'CONFIG.PERIODO' And Empresa = '$EMPRESA$'" + _
              "and (case coalesce(texto1,'') when '' then texto else Substring(Texto1,2,1) END) <> 'N'"
        ' The company code is pasted into the SQL text in place of the $EMPRESA$ placeholder, not
        ' passed as a parameter.
        SQl = Replace(SQl, "$EMPRESA$", MyAudit.empresa)
        Dim qp As FlexQuery
        qp = CreateObject("Evtazo.FlexQuery")
        With qp
            .Conexion = conODBC
            .Titulo = "Consulta de Periodos"
            .SelectSQL = SQl
            .Columna(1) = "Periodos#30#codigo#LIKE"
            .Columna(2) = "#0#codigo1#"
            .Muestra()
            ' An empty first-column value means nothing was picked, so the text box and DBTable
            ' keep their previous period.
            If .ValorColumna(1) <> "" Then
                TxtPeriodo.Text = .ValorColumna(1)
                DBTable.Periodo = .ValorColumna(1)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same lookup as F8Periodo_Click, except that the result goes to the end-period box and
    ''' DBTable.Periodof.
    ''' </summary>
    Private Sub F8PeriodoF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F8PeriodoF.Click
        Dim QFecha As New FlexQuery
        Dim SQl$
        SQl = "Select distinct(Codigo) codigo,'' codigo1 from gen_tabcod where tipo = 'CONFIG.PERIODO' And Empresa = '$EMPRESA$'" + _
              "and (case coalesce(texto1,'') when '' then texto else Substring(Texto1,2,1) END) <> 'N'"
        SQl = Replace(SQl, "$EMPRESA$", MyAudit.empresa)
        Dim qp As FlexQuery
        qp = CreateObject("Evtazo.FlexQuery")
        With qp
            .Conexion = conODBC
            .Titulo = "Consulta de Periodos"
            .SelectSQL = SQl
            .Columna(1) = "Periodos#30#codigo#LIKE"
            .Columna(2) = "#0#codigo1#"
            .Muestra()
            If .ValorColumna(1) <> "" Then
                TxtPeriodoF.Text = .ValorColumna(1)
                DBTable.Periodof = .ValorColumna(1)
            End If
        End With
    End Sub

    ''' <summary>
    ''' F8 in the start-period box opens the same lookup as its button.
    ''' </summary>
    Private Sub TxtPeriodo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtPeriodo.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8Periodo_Click(sender, e)
        End If
    End Sub

    Private Sub TxtPeriodoF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtPeriodoF.KeyDown
        If e.KeyCode = Keys.F8 Then
            F8PeriodoF_Click(sender, e)
        End If
    End Sub

    Private Sub TxtFechaIni_ValueChanged(sender As Object, e As EventArgs) Handles TxtFechaIni.ValueChanged
        ' Value.Date drops the time part; the value is then turned into dd/MM/yyyy text and parsed
        ' back with CDate, which relies on the current culture reading that order.
        DBTable.FechaIni = CDate(Format(Me.TxtFechaIni.Value.Date, "dd/MM/yyyy"))
    End Sub
    Private Sub TxtFechaFin_ValueChanged(sender As Object, e As EventArgs) Handles TxtFechaFin.ValueChanged
        DBTable.FechaFin = CDate(Format(Me.TxtFechaFin.Value.Date, "dd/MM/yyyy"))
    End Sub
    Private Sub TxtCtacteIni_TextChanged(sender As Object, e As EventArgs) Handles TxtCtacteIni.TextChanged

    End Sub

    Private Sub TxtCtacteFin_TextChanged(sender As Object, e As EventArgs) Handles TxtCtacteFin.TextChanged

    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub

    Private Sub CboClasiaux_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboClasiaux.SelectedIndexChanged

    End Sub

    Private Sub CboEstado_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboEstado.SelectedIndexChanged
        ' Copies the chosen state into the Vigencia column.
        Control2Table(DBTable.fhc_Columns.fhc_Vigencia, CboEstado)
    End Sub

    Private Sub GroupBox4_Enter(sender As Object, e As EventArgs) Handles GroupBox4.Enter

    End Sub

    Private Sub TabPage1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub TxtFechaEntregaIni_ValueChanged(sender As Object, e As EventArgs) Handles TxtFechaEntregaIni.ValueChanged
        ' Unlike FechaIni and FechaFin, the delivery dates are stored as dd/MM/yyyy text, not as
        ' Date values.
        DBTable.FechaEntregaIni = (Format(Me.TxtFechaEntregaIni.Value.Date, "dd/MM/yyyy"))
    End Sub

    Private Sub TxtFechaEntregaFin_ValueChanged(sender As Object, e As EventArgs) Handles TxtFechaEntregaFin.ValueChanged
        DBTable.FechaEntregaFin = (Format(Me.TxtFechaEntregaFin.Value.Date, "dd/MM/yyyy"))
    End Sub

    Private Sub LblFechaEntregaIni_Click(sender As Object, e As EventArgs) Handles LblFechaEntregaIni.Click

    End Sub

    Private Sub ChkAgrCliente_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAgrCliente.CheckedChanged
        ' Copies the check box state into DBTable.ChkAgrCliente, whether checked or unchecked.
        DBTable.ChkAgrCliente = ChkAgrCliente.Checked
    End Sub

    ''' <summary>
    ''' Loads the first Tipodocumento row matching the company and DBTable.TipoDocto. It sets the
    ''' Eti* flags, DoctoPropio, and the raw Cliente and Proveedor codes, then the filter states and
    ''' the customer/supplier label. If no row matches, DBTable and the label are left as they were.
    ''' </summary>
    Public Function Busca_Atrib_docto()
        'Declaracion de Variablaes
        Dim Sqlstmt As New SqlCommand
        Dim SQl$
        Dim Reader As SqlDataReader
        SQl = "Select * from Tipodocumento " + _
              "Where Empresa = @Empresa " + _
              " And tipodocto = @Tipodocto "
        ' A Nothing value is replaced by an empty string, so the parameter always carries a string
        ' value.
        Sqlstmt.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        Sqlstmt.Parameters.AddWithValue("@Tipodocto", If(DBTable.TipoDocto, ""))
        Sqlstmt.CommandText = SQl
        Sqlstmt.Connection = oConexion
        ' A timeout of 0 lets the query wait with no time limit.
        Sqlstmt.CommandTimeout = 0
        Reader = Sqlstmt.ExecuteReader()
        If Reader.Read Then
            ' A flag is True only when the column holds exactly "S"; any other value gives False.
            DBTable.EtiCliente = IIf(Reader.Item("Cliente") = "S", True, False)
            DBTable.EtiProveedor = IIf(Reader.Item("Proveedor") = "S", True, False)
            ' The cost-centre filter is on when either CentroCosto or ProdCentroCosto is "S".
            DBTable.EtiCentroCosto = IIf(Reader.Item("CentroCosto") = "S" Or Reader.Item("ProdCentroCosto") = "S", True, False)
            DBTable.EtiVendedor = IIf(Reader.Item("Vendedor") = "S", True, False)
            DBTable.EtiComprador = IIf(Reader.Item("Comprador") = "S", True, False)
            DBTable.EtiLocal = IIf(Reader.Item("Local") = "S", True, False)
            DBTable.ETizona = IIf(Reader.Item("Zona") = "S", True, False)
            ' This test is inverted: only "N" means not an own document, so any other value, empty
            ' included, gives True.
            DBTable.DoctoPropio = IIf(Reader.Item("DoctoPropio") = "N", False, True)
            ' The raw codes are kept because PrendeFiltros_tdocto and the label logic below
            ' compare them with "S".
            DBTable.Cliente = Reader.Item("Cliente")
            DBTable.Proveedor = Reader.Item("Proveedor")
            ' Must run after all the flags above are set, because PrendeFiltros_tdocto reads them.
            PrendeFiltros_tdocto()
            ' Customer plus supplier, or neither, shows "CtaCte"; only one of them shows that one.
            If DBTable.Cliente = "S" Then
                If DBTable.Proveedor = "S" Then
                    LblCliProv.Text = "CtaCte"
                Else
                    LblCliProv.Text = "Cliente"
                End If
            Else
                If DBTable.Proveedor = "S" Then
                    LblCliProv.Text = "Proveedor"
                Else
                    LblCliProv.Text = "CtaCte"
                End If
            End If
        End If
        Reader.Close()
    End Function

    ''' <summary>
    ''' Each filter group has a start box, an end box, their F8 buttons and two labels. All six
    ''' controls are enabled or disabled together by one DBTable flag, so the user can only fill in
    ''' a range for the dimensions the document type uses.
    ''' </summary>
    Public Function PrendeFiltros_tdocto()

        TxtCtacteIni.Enabled = DBTable.EtiCliente
        F8CtacteIni.Enabled = DBTable.EtiCliente
        TxtCtacteFin.Enabled = DBTable.EtiCliente
        F8CtacteFin.Enabled = DBTable.EtiCliente
        LblCtacteini.Enabled = DBTable.EtiCliente
        LblCtacteFin.Enabled = DBTable.EtiCliente

        TxtProvIni.Enabled = DBTable.EtiProveedor
        F8ProvIni.Enabled = DBTable.EtiProveedor
        TxtProvFin.Enabled = DBTable.EtiProveedor
        F8ProvFin.Enabled = DBTable.EtiProveedor
        LblProvIni.Enabled = DBTable.EtiProveedor
        LblProvFin.Enabled = DBTable.EtiProveedor

        TxtCentroCini.Enabled = DBTable.EtiCentroCosto
        F8CentroCini.Enabled = DBTable.EtiCentroCosto
        TxtCentroCFin.Enabled = DBTable.EtiCentroCosto
        F8CentroCFin.Enabled = DBTable.EtiCentroCosto
        LblCentroCini.Enabled = DBTable.EtiCentroCosto
        LblCentroCFin.Enabled = DBTable.EtiCentroCosto

        TxtVendIni.Enabled = DBTable.EtiVendedor
        F8VendIni.Enabled = DBTable.EtiVendedor
        TxtVendFin.Enabled = DBTable.EtiVendedor
        F8VendFin.Enabled = DBTable.EtiVendedor
        LblVendedorini.Enabled = DBTable.EtiVendedor
        LblVendedorFin.Enabled = DBTable.EtiVendedor

        TxtCompraIni.Enabled = DBTable.EtiComprador
        F8CompraIni.Enabled = DBTable.EtiComprador
        TxtCompraFin.Enabled = DBTable.EtiComprador
        F8CompraFin.Enabled = DBTable.EtiComprador
        LblCompraIni.Enabled = DBTable.EtiComprador
        LblCompraFin.Enabled = DBTable.EtiComprador

        TxtLocalIni.Enabled = DBTable.EtiLocal
        F8LocalIni.Enabled = DBTable.EtiLocal
        TxtLocalFin.Enabled = DBTable.EtiLocal
        F8LocalFin.Enabled = DBTable.EtiLocal
        LblLocalini.Enabled = DBTable.EtiLocal
        LblLocalFin.Enabled = DBTable.EtiLocal

        TxtZonaIni.Enabled = DBTable.ETizona
        F8ZonaIni.Enabled = DBTable.ETizona
        TxtZonaFin.Enabled = DBTable.ETizona
        F8ZonaFin.Enabled = DBTable.ETizona
        LblZonaini.Enabled = DBTable.ETizona
        LblZonaFin.Enabled = DBTable.ETizona

        ' The customer/supplier filter needs three things: EtiTipoDocto is set, the document is
        ' not an own document, and the type uses customers or suppliers.
        LblCliProv.Enabled = DBTable.EtiTipoDocto And Not DBTable.DoctoPropio And (DBTable.Cliente = "S" Or DBTable.Proveedor = "S")
        txtCliProv.Enabled = DBTable.EtiTipoDocto And Not DBTable.DoctoPropio And (DBTable.Cliente = "S" Or DBTable.Proveedor = "S")
        ' Clearing the box when it is disabled means no value typed earlier stays behind in a
        ' filter the user can no longer see or edit.
        If txtCliProv.Enabled = False Then txtCliProv.Text = ""
        F8Cliprov.Enabled = DBTable.EtiTipoDocto And Not DBTable.DoctoPropio And (DBTable.Cliente = "S" Or DBTable.Proveedor = "S")

    End Function

    Private Sub UltraButton1_Click(sender As Object, e As EventArgs)
        Exec_Report_Preview()
    End Sub

    ''' <summary>
    ''' The comment dialog is modal, so DBTable.Leer_Rpt runs only after it closes. Leer_Rpt reloads
    ''' the settings for the selected format, and each block below then sets controls from those
    ''' settings and from words found in the report name.
    ''' </summary>
    Private Sub CmdComentario_Click(sender As Object, e As EventArgs) Handles CmdComentario.Click
        Dim Comentario As New frmComentario
        With Comentario
            .NombreReporte = DD_Format.SelectedItem.ToString
            .ShowDialog()
        End With
        DBTable.Leer_Rpt(DD_Format.Text)
        ' With EtiOrden set, the classification is reset only when the list has items and
        ' something is selected. Without it, the classification is always reset.
        If DBTable.EtiOrden Then
            If CboClasi.Items.Count > 0 Then
                If Not CboClasi.Text = "" Then
                    CboClasi.SelectedIndex = -1
                    ' The handler is called directly, so it runs even when the index was already
                    ' -1 and setting it raises no change event.
                    CboClasi_SelectedIndexChanged(sender, e)
                End If
            End If
        Else
            CboClasi.SelectedIndex = -1
            CboClasi_SelectedIndexChanged(sender, e)
        End If
        ' InStr returns the position of the word, and any value other than zero counts as True. A
        ' name containing "Inventario" locks the state filter.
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

        ' Delivery dates are sent only for reports whose name contains "Compra". Any other report
        ' gets empty strings, so the dates picked earlier are not used.
        If InStr(DD_Format.Text, "Compra") Then
            DBTable.FechaEntregaIni = (Format(Me.TxtFechaEntregaIni.Value.Date, "dd/MM/yyyy"))
            DBTable.FechaEntregaFin = (Format(Me.TxtFechaEntregaFin.Value.Date, "dd/MM/yyyy"))
        Else
            DBTable.FechaEntregaIni = ""
            DBTable.FechaEntregaFin = ""
        End If


        ' The group-by-customer check box is shown and usable only for "Consumos" reports.
        If InStr(DD_Format.Text, "Consumos") Then
            ChkAgrCliente.Enabled = True
            ChkAgrCliente.Visible = True
        Else
            ChkAgrCliente.Enabled = False
            ChkAgrCliente.Visible = False
        End If
        ' The report-format combo is passed as the sender, just as if its own event had raised the
        ' call.
        PrendeFiltros(DD_Format, New System.EventArgs)

        ' ToUpper makes "Kit", "kit" and "KIT" all match. Such reports force the "Producto"
        ' classification and lock the combo box, after the other filters have been set.
        If InStr(DD_Format.Text.ToUpper, "KIT") Then
            CboClasi.Text = "Producto"
            CboClasi.Enabled = False
        Else
            CboClasi.Enabled = True
        End If
    End Sub

End Class
