' Fills the classification combo pair, checks typed codes against the database, enables and
' presets filter controls from report labels, and stores filter text boxes into DBTable. CboClasi
' holds the captions and CboClasiaux the matching SQL column expressions, and the two are always
' filled in step so that one index means the same entry in both. Each LostFocus handler passes its
' text box to Control2Table with its own fhc_ column. Each F8 button opens a lookup through
' Call_ConsF8, writes the chosen code into its text box and then calls that box's LostFocus
' handler so the value is stored.
Imports System.Data.SqlClient

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds both combos from the DBTable Eti flags and the format name in DD_Format. Every Add
    ''' to CboClasi is paired with an Add to CboClasiaux, so anyone adding a caption must add its
    ''' column expression at the same point or later captions will point at the wrong column.
    ''' </summary>
    Public Function Llena_Clasifica()

        CboClasi.Items.Clear()
        CboClasiaux.Items.Clear()
        ' A format whose upper-cased name contains "MARGEN" gets a narrower set of entries. Centro
        ' Costo, Comprador, Local, Vendedor and Zona are only offered when that word is absent.
        If DBTable.EtiCentroCosto And InStr(UCase(DD_Format.Text), "MARGEN") = 0 Then
            CboClasi.Items.Add("Centro Costo")
            CboClasiaux.Items.Add("Dd.CentroCosto")
        End If
        If DBTable.EtiCliente Then
            CboClasi.Items.Add("Cliente")
            ' The Cliente caption maps to d.idctacte for margin formats and to p.ctacte otherwise,
            ' so the same caption points at a different column depending on the format.
            If InStr(UCase(DD_Format.Text), "MARGEN") > 0 Then
                CboClasiaux.Items.Add("d.idctacte")
            Else
                CboClasiaux.Items.Add("p.ctacte")
            End If
        End If
        If DBTable.EtiComprador And InStr(UCase(DD_Format.Text), "MARGEN") = 0 Then
            CboClasi.Items.Add("Comprador")
            CboClasiaux.Items.Add("D.Comprador")
        End If
        If DBTable.EtiLocal And InStr(UCase(DD_Format.Text), "MARGEN") = 0 Then
            CboClasi.Items.Add("Local")
            CboClasiaux.Items.Add("D.local")
        End If
        If DBTable.EtiProveedor And Not (InStr(UCase(DD_Format.Text), "MARGEN")) <> 0 Then
            CboClasi.Items.Add("Proveedor")
            CboClasiaux.Items.Add("p.ctacte")
        End If
        If DBTable.EtiVendedor And InStr(UCase(DD_Format.Text), "MARGEN") = 0 Then
            CboClasi.Items.Add("Vendedor")
            CboClasiaux.Items.Add("D.vendedor")
        End If
        If DBTable.ETizona And InStr(UCase(DD_Format.Text), "MARGEN") = 0 Then
            CboClasi.Items.Add("Zona")
            CboClasiaux.Items.Add("D.zona")
        End If
        ' InStr returns the 1-based match position, and any non-zero position converts to True
        ' here, so this fires whenever "MARGEN" appears anywhere in the name.
        If InStr(UCase(DD_Format.Text), "MARGEN") Then
            CboClasi.Items.Add("Codigo Legal")
            CboClasiaux.Items.Add("c.codLegal")
        End If

        If InStr(UCase(DD_Format.Text), "MARGEN") Then
            CboClasi.Items.Add("Producto")
            CboClasiaux.Items.Add("dd.Producto")
        End If

        ' A non-zero count converts to True, so the first entry is selected in both combos.
        ' Entries appended after this point do not move the selection.
        If CboClasi.Items.Count Then
            CboClasi.SelectedIndex = 0
            CboClasiaux.SelectedIndex = 0
        End If
        ' For example, "ANALISIS MARGEN POR CLIENTES" with EtiCliente set gives Cliente, Codigo
        ' Legal, Producto and then a blank pair, and Cliente stays selected at index 0. Other
        ' "ANALISIS MARGEN" formats append Vendedor instead of the blank pair.
        If InStr(UCase(DD_Format.Text), "ANALISIS MARGEN") > 0 Then
            If InStr(UCase(DD_Format.Text), "ANALISIS MARGEN POR CLIENTES") > 0 Then
                CboClasi.Items.Add("")
                CboClasiaux.Items.Add("")
            Else
                CboClasi.Items.Add("Vendedor")
                CboClasiaux.Items.Add("D.vendedor")
            End If
        End If

        If InStr(UCase(DD_Format.Text), "DOCUMENTOS VALORIZADO") > 0 Then

            CboClasi.Items.Add("Producto")
            CboClasiaux.Items.Add("Pr.Producto")
        End If
        ' The Or combines two InStr positions bitwise, which is non-zero whenever either phrase is
        ' found. These two purchase formats then throw away everything built above and use a fixed
        ' list of four entries, including a blank one. They also set DBTable(32) and reselect
        ' index 0.
        If InStr(UCase(DD_Format.Text), "COMPRAS POR ARTICULO") Or InStr(UCase(DD_Format.Text), "COMPRAS POR PROVEEDOR") Then

            CboClasi.Items.Clear()
            CboClasiaux.Items.Clear()
            CboClasi.Items.Add("Local")
            CboClasiaux.Items.Add("D.local")
            CboClasi.Items.Add("Comercial")
            CboClasiaux.Items.Add("p.comercialcat")
            CboClasi.Items.Add("Comprador")
            CboClasiaux.Items.Add("D.Comprador")
            CboClasi.Items.Add("")
            CboClasiaux.Items.Add("")
            ChkTipoDocto.Visible = True
            DBTable(32) = "N"
            CboClasi.SelectedIndex = 0
            CboClasiaux.SelectedIndex = 0
        Else
            ' ChkTipoDocto is only shown for the two purchase formats and is hidden for every
            ' other format.
            ChkTipoDocto.Visible = False
        End If

    End Function
    ''' <summary>
    ''' Looks up Valor as a current account of type Concepto for the current company. If a row is
    ''' found, its Ctacte passed through Sql2Vb is written to Ctrl.Text. Ctrl is late-bound, so any
    ''' object with a Text property is accepted.
    ''' </summary>
    Public Function Llena_VarCtacte(ByVal Concepto As String, ByVal Valor As String, ByVal Ctrl As Object)

        Dim oCmd As New SqlCommand
        Dim oDr As SqlDataReader
        Dim sCad As String

        sCad = "Select Ctacte From Ctacte where  Tipoctacte = @Concepto And Empresa = @Empresa and  ctacte = @Ctacte"

        oCmd.Parameters.AddWithValue("@Concepto", If(Concepto, ""))
        oCmd.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        ' The last character of Valor is dropped before the lookup, so "ABC1" is searched as
        ' "ABC". An empty Valor gives a length of -1, and Strings.Left then raises an
        ' ArgumentException.
        oCmd.Parameters.AddWithValue("@Ctacte", Strings.Left(Valor, Len(Valor) - 1))
        oCmd.CommandText = sCad
        ' oConexion is shared and never opened here, so it must already be open or ExecuteReader
        ' throws. A timeout of 0 lets the query wait without limit.
        oCmd.Connection = oConexion
        oCmd.CommandTimeout = 0
        oDr = oCmd.ExecuteReader
        ' When no row matches, Ctrl.Text is left exactly as it was, so a code that is not found is
        ' neither cleared nor flagged.
        If oDr.Read Then
            Ctrl.Text = Sql2Vb(oDr.Item("Ctacte"), 8)
        End If
        oDr.Close()

        oCmd.Dispose()

    End Function
    ''' <summary>
    ''' Works the same way as Llena_VarCtacte, but against Producto and using Valor whole, with no
    ''' character removed. A Nothing Valor is sent as an empty string.
    ''' </summary>
    Public Function Llena_VarProducto(ByVal Concepto As String, ByVal Valor As String, ByVal Ctrl As Object)

        Dim oCmd As New SqlCommand
        Dim oDr As SqlDataReader
        Dim sCad As String

        sCad = "Select Producto From Producto where  Empresa = @Empresa and  Producto = @Producto"

        oCmd.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        oCmd.Parameters.AddWithValue("@Producto", If(Valor, ""))
        oCmd.CommandText = sCad
        oCmd.Connection = oConexion
        oCmd.CommandTimeout = 0
        oDr = oCmd.ExecuteReader
        If oDr.Read Then
            Ctrl.Text = Sql2Vb(oDr.Item("Producto"), 8)
        End If
        oDr.Close()

        oCmd.Dispose()

    End Function
    ''' <summary>
    ''' Enables Ctrl only when Etiqueta is True and the label text does not end in "-". For example,
    ''' "Zona-" disables the control while "Zona" or "Zona+" enables it.
    ''' </summary>
    Public Function Sombrea_Ctrl(ByVal Etiqueta As Boolean, ByVal EtiquetaTxt As String, ByVal Ctrl As Control)
        If Etiqueta Then
            Ctrl.Enabled = IIf(Strings.Right(EtiquetaTxt, 1) = "-", False, True)
        Else
            Ctrl.Enabled = False
        End If
    End Function
    ''' <summary>
    ''' Checks a code against the Gen_tabcod table for Concepto. If it matches, the code passed
    ''' through Sql2Vb is copied into Ctrl.Text, otherwise Ctrl is left unchanged.
    ''' </summary>
    Public Function Llena_Var(ByVal Concepto As String, ByVal Valor As String, ByVal Ctrl As Object)

        Dim oCmd As New SqlCommand
        Dim oDr As SqlDataReader
        Dim sCad As String

        ' The inner select turns Concepto into a table type through the Gen_tabcod row of type
        ' CONFIG.TABDOC, and the outer select looks for Valor under that type. No config row gives
        ' a NULL Tipo and no match. More than one config row makes SQL Server reject the scalar
        ' subquery.
        sCad = "Select Codigo From Gen_tabcod where  Tipo = (select Texto from gen_tabcod where tipo = 'CONFIG.TABDOC' and Codigo = @Concepto And Empresa = @Empresa) and Empresa = @Empresa and codigo = @Codigo"
        oCmd.Parameters.AddWithValue("@Concepto", If(Concepto, ""))
        oCmd.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        oCmd.Parameters.AddWithValue("@Codigo", If(Valor, ""))

        oCmd.CommandText = sCad
        oCmd.Connection = oConexion
        oCmd.CommandTimeout = 0
        oDr = oCmd.ExecuteReader
        If oDr.Read Then
            Ctrl.Text = Sql2Vb(oDr.Item("Codigo"), 8)
        End If
        oDr.Close()

        oCmd.Dispose()

    End Function
    ''' <summary>
    ''' Presets Ctrl from a label text and returns Etiqueta unchanged. Only controls whose runtime
    ''' type name is exactly ComboBox or TextBox are touched, and any other control passes through
    ''' untouched.
    ''' </summary>
    Public Function AsignaVal(ByVal Etiqueta As Boolean, ByVal EtiquetaTxt As String, ByVal Ctrl As Control) As Boolean
        Dim I As Integer
        Dim X As New ComboBox

        If Etiqueta = True Then

            With Ctrl
                Select Case TypeName(Ctrl)
                    Case "ComboBox"
                        X = Ctrl
                        ' The selection is cleared first, so a label that matches no item leaves
                        ' the combo with nothing selected instead of keeping an old choice.
                        X.SelectedIndex = -1
                        ' A trailing "-" or "+" is a marker and not part of the item text, so
                        ' "Vendedor+" is matched as "Vendedor".
                        If Strings.Right(EtiquetaTxt, 1) = "-" Or Strings.Right(EtiquetaTxt, 1) = "+" Then
                            EtiquetaTxt = Strings.Left(EtiquetaTxt, Len(EtiquetaTxt) - 1)
                        End If
                        For I = 0 To X.Items.Count - 1
                            ' Both sides are upper-cased before comparing, since Leer_Rpt hands
                            ' the text back in lower case. The first match wins, and no match
                            ' leaves nothing selected.
                            If UCase(EtiquetaTxt) = UCase(X.Items.Item(I)) Then
                                X.SelectedIndex = I
                                Exit For
                            End If
                        Next I

                    Case "TextBox"
                        If Strings.Right(EtiquetaTxt, 1) = "-" Or Strings.Right(EtiquetaTxt, 1) = "+" Then
                            EtiquetaTxt = Strings.Left(EtiquetaTxt, Len(EtiquetaTxt) - 1)
                        End If
                        ' The label text is only copied into a text box that is empty, so anything
                        ' the user already typed is kept.
                        If .Text = "" Then
                            .Text = EtiquetaTxt
                        End If
                End Select
            End With
        Else
            ' With Etiqueta False, a combo loses its selection and a text box is emptied.
            Select Case TypeName(Ctrl)
                Case "ComboBox"
                    X = Ctrl
                    X.SelectedIndex = -1
                Case "TextBox"
                    Ctrl.Text = ""
            End Select

        End If
        AsignaVal = Etiqueta
    End Function

    ''' <summary>
    ''' Each handler stores one filter box into its own DBTable column when focus leaves it. The Ini
    ''' and Fin pairs give the lower and upper bounds of each range.
    ''' </summary>
    Private Sub TxtClaseDocto_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtClaseDocto.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ClaseDocto, TxtClaseDocto)
    End Sub
    Private Sub TxtTipoDocto_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtTipoDocto.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_TipoDocto, TxtTipoDocto)
    End Sub
    Private Sub TxtPeriodo_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtPeriodo.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_Periodo, TxtPeriodo)
    End Sub
    Private Sub TxtPeriodoF_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtPeriodoF.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_Periodof, TxtPeriodoF)
    End Sub
    Private Sub TxtCtacteIni_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtCtacteIni.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CliIni, TxtCtacteIni)
    End Sub
    Private Sub TxtCtacteFin_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtCtacteFin.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CliFin, TxtCtacteFin)
    End Sub
    Private Sub TxtClaseFol_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtClaseFol.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ClaseFol, TxtClaseFol)
    End Sub
    Private Sub TxtProvIni_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtProvIni.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ProvIni, TxtProvIni)
    End Sub
    Private Sub TxtProvFin_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtProvFin.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ProvFin, TxtProvFin)
    End Sub
    Private Sub txtProdIni_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtProdIni.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ProdIni, txtProdIni)
    End Sub
    Private Sub txtProdFin_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtProdFin.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ProdFin, txtProdFin)
    End Sub
    Private Sub TxtCentroCini_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtCentroCini.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CcostoIni, TxtCentroCini)
    End Sub
    Private Sub TxtCentroCFin_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtCentroCFin.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CcostoFin, TxtCentroCFin)
    End Sub
    Private Sub TxtVendIni_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtVendIni.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_VendIni, TxtVendIni)
    End Sub
    Private Sub TxtVendFin_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtVendFin.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_VendFin, TxtVendFin)
    End Sub
    Private Sub TxtCompraIni_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtCompraIni.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CompraIni, TxtCompraIni)
    End Sub
    Private Sub TxtCompraFin_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtCompraFin.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_CompraFin, TxtCompraFin)
    End Sub
    Private Sub TxtLocalIni_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtLocalIni.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_LocalIni, TxtLocalIni)
    End Sub
    Private Sub TxtLocalFin_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtLocalFin.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_LocalFin, TxtLocalFin)
    End Sub
    Private Sub TxtZonaIni_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtZonaIni.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ZonaIni, TxtZonaIni)
    End Sub
    Private Sub TxtZonaFin_LostFocus(sender As System.Object, e As System.EventArgs) Handles TxtZonaFin.LostFocus
        Control2Table(DBTable.fhc_Columns.fhc_ZonaFin, TxtZonaFin)
    End Sub

    ''' <summary>
    ''' Opens the client lookup for the current company. MyF8(10) declares elements 0 through 10,
    ''' and the chosen code comes back in element 1.
    ''' </summary>
    Private Sub F8CtacteIni_Click(sender As System.Object, e As System.EventArgs) Handles F8CtacteIni.Click
        Dim retorno As Boolean
        Dim MyF8(10) As String
        retorno = Call_ConsF8("Cliente", "Comercial.qry", MyAudit.empresa, MyF8)
        ' An empty element 1 is taken to mean nothing was chosen, so the text box keeps its old
        ' value.
        If MyF8(1) <> "" Then
            TxtCtacteIni.Text = MyF8(1)
            ' Setting Text from code does not move focus, so the LostFocus handler is called
            ' directly. Without this call, the picked code would never reach DBTable.
            TxtCtacteIni_LostFocus(sender, e)
        End If
    End Sub
    Private Sub F8CtacteFin_Click(sender As System.Object, e As System.EventArgs) Handles F8CtacteFin.Click
        Dim retorno As Boolean
        Dim MyF8(10) As String
        retorno = Call_ConsF8("Cliente", "Comercial.qry", MyAudit.empresa, MyF8)
        If MyF8(1) <> "" Then
            TxtCtacteFin.Text = MyF8(1)
            TxtCtacteFin_LostFocus(sender, e)
        End If
    End Sub
    Private Sub F8ProvIni_Click(sender As System.Object, e As System.EventArgs) Handles F8ProvIni.Click
        Dim retorno As Boolean
        Dim MyF8(10) As String
        retorno = Call_ConsF8("Proveedor", "Comercial.qry", MyAudit.empresa, MyF8)
        If MyF8(1) <> "" Then
            TxtProvIni.Text = MyF8(1)
            TxtProvIni_LostFocus(sender, e)
        End If
    End Sub
    Private Sub F8ProvFin_Click(sender As System.Object, e As System.EventArgs) Handles F8ProvFin.Click
        Dim retorno As Boolean
        Dim MyF8(10) As String
        retorno = Call_ConsF8("Proveedor", "Comercial.qry", MyAudit.empresa, MyF8)
        If MyF8(1) <> "" Then
            TxtProvFin.Text = MyF8(1)
            TxtProvFin_LostFocus(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' Before opening the lookup, reads the Gen_tabcod type that holds cost centres from the
    ''' CONFIG.TABDOC row with code CCosto. If that row is missing, no lookup opens.
    ''' </summary>
    Private Sub F8CentroCini_Click(sender As System.Object, e As System.EventArgs) Handles F8CentroCini.Click
        Dim retorno As Boolean
        Dim MyF8(10) As String

        Dim oCmd As New SqlCommand
        Dim oDr As SqlDataReader
        Dim sCad As String
        sCad = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And  Codigo = 'CCosto' "

        oCmd.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        oCmd.CommandText = sCad
        oCmd.Connection = oConexion
        oCmd.CommandTimeout = 0
        oDr = oCmd.ExecuteReader
        If oDr.Read Then
            ' The third argument joins the quoted company and the trimmed table type with "#". For
            ' example, company 01 and Texto " CC " give '01'#'CC'.
            retorno = Call_ConsF8("InGGen", "Comercial.qry", "'" & MyAudit.empresa & "'#'" & Trim(oDr.Item("Texto")) & "'", MyF8)
            If MyF8(1) <> "" Then
                TxtCentroCini.Text = MyF8(1)
                TxtCentroCini_LostFocus(sender, e)
            End If
        End If
        oDr.Close()

    End Sub
    ''' <summary>
    ''' Same flow as F8CentroCini_Click, but the chosen cost centre goes into the upper bound
    ''' TxtCentroCFin.
    ''' </summary>
    Private Sub F8CentroCFin_Click(sender As System.Object, e As System.EventArgs) Handles F8CentroCFin.Click
        Dim retorno As Boolean
        Dim MyF8(10) As String

        Dim oCmd As New SqlCommand
        Dim oDr As SqlDataReader
        Dim sCad As String
        sCad = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And  Codigo = 'CCosto' "

        oCmd.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        oCmd.CommandText = sCad
        oCmd.Connection = oConexion
        oCmd.CommandTimeout = 0
        oDr = oCmd.ExecuteReader
        If oDr.Read Then
            retorno = Call_ConsF8("InGGen", "Comercial.qry", "'" & MyAudit.empresa & "'#'" & Trim(oDr.Item("Texto")) & "'", MyF8)
            If MyF8(1) <> "" Then
                TxtCentroCFin.Text = MyF8(1)
                TxtCentroCFin_LostFocus(sender, e)
            End If
        End If
        oDr.Close()
    End Sub
    ''' <summary>
    ''' Same flow as the cost-centre lookups, but the table type comes from the CONFIG.TABDOC row
    ''' with code VENDEDOR, and the result fills the lower bound TxtVendIni.
    ''' </summary>
    Private Sub F8VendIni_Click(sender As System.Object, e As System.EventArgs) Handles F8VendIni.Click
        Dim retorno As Boolean
        Dim MyF8(10) As String

        Dim oCmd As New SqlCommand
        Dim oDr As SqlDataReader
        Dim sCad As String

        sCad = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And  Codigo = 'VENDEDOR' "
        oCmd.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        oCmd.CommandText = sCad
        oCmd.Connection = oConexion
        oCmd.CommandTimeout = 0
        oDr = oCmd.ExecuteReader
        If oDr.Read Then
            retorno = Call_ConsF8("InGGen", "Comercial.qry", "'" & MyAudit.empresa & "'#'" & Trim(oDr.Item("Texto")) & "'", MyF8)
            If MyF8(1) <> "" Then
                TxtVendIni.Text = MyF8(1)
                TxtVendIni_LostFocus(sender, e)
            End If
        End If
        oDr.Close()
    End Sub
    ''' <summary>
    ''' Same VENDEDOR lookup as F8VendIni_Click, filling the upper bound TxtVendFin and storing it
    ''' through its LostFocus handler.
    ''' </summary>
    Private Sub F8VendFin_Click(sender As System.Object, e As System.EventArgs) Handles F8VendFin.Click
        Dim retorno As Boolean
        Dim MyF8(10) As String

        Dim oCmd As New SqlCommand
        Dim oDr As SqlDataReader
        Dim sCad As String

        sCad = "Select Texto From Gen_Tabcod Where Empresa = @Empresa and Tipo = 'CONFIG.TABDOC' And  Codigo = 'VENDEDOR' "
        oCmd.Parameters.AddWithValue("@Empresa", If(MyAudit.empresa, ""))
        oCmd.CommandText = sCad
        oCmd.Connection = oConexion
        oCmd.CommandTimeout = 0
        oDr = oCmd.ExecuteReader
        If oDr.Read Then
            retorno = Call_ConsF8("InGGen", "Comercial.qry", "'" & MyAudit.empresa & "'#'" & Trim(oDr.Item("Texto")) & "'", MyF8)
            If MyF8(1) <> "" Then
                TxtVendFin.Text = MyF8(1)
                TxtVendFin_LostFocus(sender, e)
            End If
        End If
        oDr.Close()
    End Sub
End Class
