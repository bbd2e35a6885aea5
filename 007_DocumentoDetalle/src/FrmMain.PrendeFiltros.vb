' Clears and re-enables the form's report filters from the flags held in DBTable, then preloads
' preset values and shades the controls. It first blanks several stored range values together with
' their text boxes. Each filter group (text box, F8 button and label) is then enabled from its Eti
' flag. For each group with a preset, AsignaVal, the matching Llena_ routine and the control's own
' LostFocus handler run in turn. Sombrea_Ctrl then shades every group, and the text of DD_Format
' decides a few format-specific overrides. DBTable is the state read and written throughout.
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sender and e are only passed on to the menu and LostFocus handlers it calls. There is no
    ''' return type and no result is assigned, so callers receive Nothing.
    ''' </summary>
    Function PrendeFiltros(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Each stored value and its text box are blanked as a pair, so DBTable and the screen
        ' start out equal. Only these eight pairs are reset here. Customer, supplier, cost-center,
        ' vendor, buyer, local and zone text boxes keep whatever text they already had.
        DBTable.ClaseDocto = ""
        TxtClaseDocto.Text = ""
        DBTable.TipoDocto = ""
        TxtTipoDocto.Text = ""
        DBTable.ClaseFol = ""
        TxtClaseFol.Text = ""
        DBTable.NroDoctoIni = ""
        TxtNroDoctoIni.Text = ""
        DBTable.NroDoctoFin = ""
        TxtNroDoctoFin.Text = ""
        DBTable.TipoProd = ""
        TxtTipoProd.Text = ""
        DBTable.ProdIni = ""
        txtProdIni.Text = ""
        DBTable.ProdFin = ""
        txtProdFin.Text = ""

        ' Every filter group switches its text box, F8 lookup button and labels together from a
        ' single flag. When the flag is False, the group can be neither typed into nor looked up.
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

        txtProdIni.Enabled = DBTable.EtiProducto
        F8ProdIni.Enabled = DBTable.EtiProducto
        txtProdFin.Enabled = DBTable.EtiProducto
        F8ProdFin.Enabled = DBTable.EtiProducto
        lblProdIni.Enabled = DBTable.EtiProducto
        lblProdFin.Enabled = DBTable.EtiProducto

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

        ' The document-type flag also governs the document number range fields. Turning it off
        ' therefore disables the type, both number boxes and their lookups at once.
        lblTipoDocto.Enabled = DBTable.EtiTipoDocto
        F8TipoDocto.Enabled = DBTable.EtiTipoDocto
        TxtTipoDocto.Enabled = DBTable.EtiTipoDocto
        LblDoctoIni.Enabled = DBTable.EtiTipoDocto
        LblDoctoFin.Enabled = DBTable.EtiTipoDocto
        TxtNroDoctoIni.Enabled = DBTable.EtiTipoDocto
        TxtNroDoctoFin.Enabled = DBTable.EtiTipoDocto
        F8NroDoctoIni.Enabled = DBTable.EtiTipoDocto
        F8NroDoctoFin.Enabled = DBTable.EtiTipoDocto

        ' Three conditions must all hold: the document-type filter is on, DoctoPropio is False,
        ' and Cliente or Proveedor equals "S". For example, EtiTipoDocto True, DoctoPropio False,
        ' Cliente "N" and Proveedor "S" enables the field. With DoctoPropio True it stays disabled
        ' whatever the other values are.
        LblCliProv.Enabled = DBTable.EtiTipoDocto And Not DBTable.DoctoPropio And (DBTable.Cliente = "S" Or DBTable.Proveedor = "S")
        txtCliProv.Enabled = DBTable.EtiTipoDocto And Not DBTable.DoctoPropio And (DBTable.Cliente = "S" Or DBTable.Proveedor = "S")
        F8Cliprov.Enabled = DBTable.EtiTipoDocto And Not DBTable.DoctoPropio And (DBTable.Cliente = "S" Or DBTable.Proveedor = "S")

        ' The free date range and the period selector are mutually exclusive. When EtiPeriodo is
        ' True, TxtFechaIni and TxtFechaFin are disabled and the period controls below are
        ' enabled. When it is False, the reverse holds.
        If DBTable.EtiPeriodo Then
            TxtFechaIni.Enabled = False
            TxtFechaFin.Enabled = False
        Else
            TxtFechaIni.Enabled = True
            TxtFechaFin.Enabled = True
        End If

        lblPeriodo.Enabled = DBTable.EtiPeriodo
        lblPeriodoF.Enabled = DBTable.EtiPeriodo
        F8Periodo.Enabled = DBTable.EtiPeriodo
        F8PeriodoF.Enabled = DBTable.EtiPeriodo
        TxtPeriodo.Enabled = DBTable.EtiPeriodo
        TxtPeriodoF.Enabled = DBTable.EtiPeriodo

        lblClaseDocto.Enabled = DBTable.EtiClases
        TxtClaseDocto.Enabled = DBTable.EtiClases
        F8ClaseDocto.Enabled = DBTable.EtiClases

        LblFechaEntregaIni.Enabled = DBTable.EtiFechaEntrega
        TxtFechaEntregaIni.Enabled = DBTable.EtiFechaEntrega
        LblFechaEntregaFin.Enabled = DBTable.EtiFechaEntrega
        TxtFechaEntregaFin.Enabled = DBTable.EtiFechaEntrega

        ' MenuItem9_Click runs before the system-specific handler chosen below. Anything that
        ' handler sets is applied on top of what this call left.
        MenuItem9_Click(sender, e)

        If DBTable.EtiSistema Then
            ' LCase is applied to both sides, so the match ignores case; "VENTAS" and "ventas"
            ' both reach MenuItem11_Click. A text matching none of the four names calls no
            ' handler.
            Select Case LCase(DBTable.EtiSistemaTxt)
                Case LCase("Produccion")
                    MenuItem13_Click(sender, e)
                Case LCase("Ventas")
                    MenuItem11_Click(sender, e)
                Case LCase("Compras")
                    MenuItem10_Click(sender, e)
                Case LCase("Inventario")
                    MenuItem12_Click(sender, e)
            End Select
        End If

        ' Each AsignaVal call receives the group's flag, its preset text and the target control.
        ' Only when it returns True does the control's LostFocus handler run, putting the preset
        ' through the same handler as a user leaving the field. Class is handled before document
        ' type, in this order.
        If AsignaVal(DBTable.EtiClases, DBTable.EtiClasesTxt, TxtClaseDocto) Then
            TxtClaseDocto_LostFocus(sender, e)
        End If

        If AsignaVal(DBTable.EtiTipoDocto, DBTable.EtiTipoDoctoTxt, TxtTipoDocto) Then
            TxtTipoDocto_LostFocus(sender, e)
        End If


        ' Llena_Clasifica fills the classification list before AsignaVal targets CboClasi, so the
        ' list is loaded when the order preset is applied. The handler invoked afterwards is
        ' TxtClaseFol_LostFocus.
        Llena_Clasifica()
        If AsignaVal(DBTable.EtiOrden, DBTable.EtiOrdenTxt, CboClasi) Then
            TxtClaseFol_LostFocus(sender, e)
        End If

        ' The start and end of each range are given the same preset text. Each end goes through
        ' its own AsignaVal call, then Llena_VarCtacte with the category name, then its own
        ' LostFocus handler.
        If AsignaVal(DBTable.EtiCliente, DBTable.EtiClienteTxt, TxtCtacteIni) Then
            Llena_VarCtacte("Cliente", DBTable.EtiClienteTxt, TxtCtacteIni)
            TxtCtacteIni_LostFocus(sender, e)
        End If

        If AsignaVal(DBTable.EtiCliente, DBTable.EtiClienteTxt, TxtCtacteFin) Then
            Llena_VarCtacte("Cliente", DBTable.EtiClienteTxt, TxtCtacteFin)
            TxtCtacteFin_LostFocus(sender, e)
        End If

        If AsignaVal(DBTable.EtiProveedor, DBTable.EtiProveedorTxt, TxtProvIni) Then
            Llena_VarCtacte("Proveedor", DBTable.EtiProveedorTxt, TxtProvIni)
            TxtProvIni_LostFocus(sender, e)
        End If
        If AsignaVal(DBTable.EtiProveedor, DBTable.EtiProveedorTxt, TxtProvFin) Then
            Llena_VarCtacte("Proveedor", DBTable.EtiProveedorTxt, TxtProvFin)
            TxtProvFin_LostFocus(sender, e)
        End If

        ' The product-type controls are first disabled. They are re-enabled only when a product
        ' preset is applied to either end of the product range, so with EtiProducto True but no
        ' preset accepted they stay off.
        F8TipoProd.Enabled = False
        TxtTipoProd.Enabled = False
        lblTipoProd.Enabled = False
        If AsignaVal(DBTable.EtiProducto, DBTable.EtiProductoTxt, txtProdIni) Then
            Llena_VarProducto("Producto", DBTable.EtiProductoTxt, txtProdIni)
            F8TipoProd.Enabled = True
            TxtTipoProd.Enabled = True
            lblTipoProd.Enabled = True
            txtProdIni_LostFocus(sender, e)
        End If
        If AsignaVal(DBTable.EtiProducto, DBTable.EtiProductoTxt, txtProdFin) Then
            Llena_VarProducto("Producto", DBTable.EtiProductoTxt, txtProdFin)
            F8TipoProd.Enabled = True
            TxtTipoProd.Enabled = True
            lblTipoProd.Enabled = True
            txtProdFin_LostFocus(sender, e)
        End If

        ' Cost center, vendor, buyer, local and zone use the generic Llena_Var with a category
        ' string, while customer and supplier use Llena_VarCtacte and product uses
        ' Llena_VarProducto.
        If AsignaVal(DBTable.EtiCentroCosto, DBTable.EtiCentroCostoTxt, TxtCentroCini) Then
            Llena_Var("CCosto", DBTable.EtiCentroCostoTxt, TxtCentroCini)
            TxtCentroCini_LostFocus(sender, e)
        End If
        If AsignaVal(DBTable.EtiCentroCosto, DBTable.EtiCentroCostoTxt, TxtCentroCFin) Then
            Llena_Var("CCosto", DBTable.EtiCentroCostoTxt, TxtCentroCFin)
            TxtCentroCFin_LostFocus(sender, e)
        End If

        If AsignaVal(DBTable.EtiVendedor, DBTable.EtiVendedorTxt, TxtVendIni) Then
            Llena_Var("Vendedor", DBTable.EtiVendedorTxt, TxtVendIni)
            TxtVendIni_LostFocus(sender, e)
        End If
        If AsignaVal(DBTable.EtiVendedor, DBTable.EtiVendedorTxt, TxtVendFin) Then
            Llena_Var("Vendedor", DBTable.EtiVendedorTxt, TxtVendFin)
            TxtVendFin_LostFocus(sender, e)
        End If

        If AsignaVal(DBTable.EtiComprador, DBTable.EtiCompradorTxt, TxtCompraIni) Then
            Llena_Var("Comprador", DBTable.EtiCompradorTxt, TxtCompraIni)
            TxtCompraIni_LostFocus(sender, e)
        End If
        If AsignaVal(DBTable.EtiComprador, DBTable.EtiCompradorTxt, TxtCompraFin) Then
            Llena_Var("Comprador", DBTable.EtiCompradorTxt, TxtCompraFin)
            TxtCompraFin_LostFocus(sender, e)
        End If

        If AsignaVal(DBTable.EtiLocal, DBTable.EtiLocalTxt, TxtLocalIni) Then
            Llena_Var("Local", DBTable.EtiLocalTxt, TxtLocalIni)
            TxtLocalIni_LostFocus(sender, e)
        End If
        If AsignaVal(DBTable.EtiLocal, DBTable.EtiLocalTxt, TxtLocalFin) Then
            Llena_Var("Local", DBTable.EtiLocalTxt, TxtLocalFin)
            TxtLocalFin_LostFocus(sender, e)
        End If

        If AsignaVal(DBTable.ETizona, DBTable.EtiZonaTxt, TxtZonaIni) Then
            Llena_Var("Zona", DBTable.EtiZonaTxt, TxtZonaIni)
            TxtZonaIni_LostFocus(sender, e)
        End If
        If AsignaVal(DBTable.ETizona, DBTable.EtiZonaTxt, TxtZonaFin) Then
            Llena_Var("Zona", DBTable.EtiZonaTxt, TxtZonaFin)
            TxtZonaFin_LostFocus(sender, e)
        End If

        ' Shading runs only after all presets have been loaded and validated above. Each call
        ' passes the group's flag, its preset text and one control.
        Sombrea_Ctrl(DBTable.EtiClases, DBTable.EtiClasesTxt, TxtClaseDocto)
        Sombrea_Ctrl(DBTable.EtiClases, DBTable.EtiClasesTxt, F8ClaseDocto)

        Sombrea_Ctrl(DBTable.EtiTipoDocto, DBTable.EtiTipoDoctoTxt, F8TipoDocto)
        Sombrea_Ctrl(DBTable.EtiTipoDocto, DBTable.EtiTipoDoctoTxt, TxtTipoDocto)
        Sombrea_Ctrl(DBTable.EtiTipoDocto, DBTable.EtiTipoDoctoTxt, F8TipoDocto)
        Sombrea_Ctrl(DBTable.EtiTipoDocto, DBTable.EtiTipoDoctoTxt, TxtTipoDocto)

        Sombrea_Ctrl(DBTable.EtiPeriodo, DBTable.EtiPeriodoTxt, F8Periodo)
        Sombrea_Ctrl(DBTable.EtiPeriodo, DBTable.EtiPeriodoTxt, TxtPeriodo)

        ' InStr returns the match position, or 0 when there is no match, so the Or is True
        ' whenever either text appears. For example, "Compras por Proveedor" uppercases to a match
        ' at position 1. Under these two purchase formats, customer shading is called with False
        ' regardless of EtiCliente.
        If InStr(UCase(DD_Format.Text), "COMPRAS POR ARTICULO") Or InStr(UCase(DD_Format.Text), "COMPRAS POR PROVEEDOR") Then
            Sombrea_Ctrl(False, DBTable.EtiClienteTxt, TxtCtacteIni)
            Sombrea_Ctrl(False, DBTable.EtiClienteTxt, TxtCtacteFin)
            Sombrea_Ctrl(False, DBTable.EtiClienteTxt, F8CtacteIni)
            Sombrea_Ctrl(False, DBTable.EtiClienteTxt, F8CtacteFin)
        Else
            Sombrea_Ctrl(DBTable.EtiCliente, DBTable.EtiClienteTxt, TxtCtacteIni)
            Sombrea_Ctrl(DBTable.EtiCliente, DBTable.EtiClienteTxt, TxtCtacteFin)
            Sombrea_Ctrl(DBTable.EtiCliente, DBTable.EtiClienteTxt, F8CtacteIni)
            Sombrea_Ctrl(DBTable.EtiCliente, DBTable.EtiClienteTxt, F8CtacteFin)
        End If

        Sombrea_Ctrl(DBTable.EtiProveedor, DBTable.EtiProveedorTxt, TxtProvIni)
        Sombrea_Ctrl(DBTable.EtiProveedor, DBTable.EtiProveedorTxt, TxtProvFin)
        Sombrea_Ctrl(DBTable.EtiProveedor, DBTable.EtiProveedorTxt, F8ProvIni)
        Sombrea_Ctrl(DBTable.EtiProveedor, DBTable.EtiProveedorTxt, F8ProvFin)

        Sombrea_Ctrl(DBTable.EtiProducto, DBTable.EtiProductoTxt, txtProdIni)
        Sombrea_Ctrl(DBTable.EtiProducto, DBTable.EtiProductoTxt, txtProdFin)
        Sombrea_Ctrl(DBTable.EtiProducto, DBTable.EtiProductoTxt, F8ProdIni)
        Sombrea_Ctrl(DBTable.EtiProducto, DBTable.EtiProductoTxt, F8ProdFin)

        Sombrea_Ctrl(DBTable.EtiCentroCosto, DBTable.EtiCentroCostoTxt, TxtCentroCini)
        Sombrea_Ctrl(DBTable.EtiCentroCosto, DBTable.EtiCentroCostoTxt, TxtCentroCFin)
        Sombrea_Ctrl(DBTable.EtiCentroCosto, DBTable.EtiCentroCostoTxt, F8CentroCini)
        Sombrea_Ctrl(DBTable.EtiCentroCosto, DBTable.EtiCentroCostoTxt, F8CentroCFin)

        ' The same purchase-format test replaces EtiVendedor with False for every vendor range
        ' control.
        If InStr(UCase(DD_Format.Text), "COMPRAS POR ARTICULO") Or InStr(UCase(DD_Format.Text), "COMPRAS POR PROVEEDOR") Then
            Sombrea_Ctrl(False, DBTable.EtiVendedorTxt, TxtVendIni)
            Sombrea_Ctrl(False, DBTable.EtiVendedorTxt, TxtVendFin)
            Sombrea_Ctrl(False, DBTable.EtiVendedorTxt, F8VendIni)
            Sombrea_Ctrl(False, DBTable.EtiVendedorTxt, F8VendFin)
        Else
            Sombrea_Ctrl(DBTable.EtiVendedor, DBTable.EtiVendedorTxt, TxtVendIni)
            Sombrea_Ctrl(DBTable.EtiVendedor, DBTable.EtiVendedorTxt, TxtVendFin)
            Sombrea_Ctrl(DBTable.EtiVendedor, DBTable.EtiVendedorTxt, F8VendIni)
            Sombrea_Ctrl(DBTable.EtiVendedor, DBTable.EtiVendedorTxt, F8VendFin)
        End If

        ' Under the purchase formats, buyer shading is instead forced to True, whatever
        ' EtiComprador holds.
        If InStr(UCase(DD_Format.Text), "COMPRAS POR ARTICULO") Or InStr(UCase(DD_Format.Text), "COMPRAS POR PROVEEDOR") Then
            Sombrea_Ctrl(True, DBTable.EtiCompradorTxt, TxtCompraIni)
            Sombrea_Ctrl(True, DBTable.EtiCompradorTxt, TxtCompraFin)
            Sombrea_Ctrl(True, DBTable.EtiCompradorTxt, F8CompraIni)
            Sombrea_Ctrl(True, DBTable.EtiCompradorTxt, F8CompraFin)
        Else
            Sombrea_Ctrl(DBTable.EtiComprador, DBTable.EtiCompradorTxt, TxtCompraIni)
            Sombrea_Ctrl(DBTable.EtiComprador, DBTable.EtiCompradorTxt, TxtCompraFin)
            Sombrea_Ctrl(DBTable.EtiComprador, DBTable.EtiCompradorTxt, F8CompraIni)
            Sombrea_Ctrl(DBTable.EtiComprador, DBTable.EtiCompradorTxt, F8CompraFin)
        End If

        Sombrea_Ctrl(DBTable.EtiLocal, DBTable.EtiLocalTxt, TxtLocalIni)
        Sombrea_Ctrl(DBTable.EtiLocal, DBTable.EtiLocalTxt, TxtLocalFin)
        Sombrea_Ctrl(DBTable.EtiLocal, DBTable.EtiLocalTxt, F8LocalIni)
        Sombrea_Ctrl(DBTable.EtiLocal, DBTable.EtiLocalTxt, F8LocalFin)

        Sombrea_Ctrl(DBTable.ETizona, DBTable.EtiZonaTxt, TxtZonaIni)
        Sombrea_Ctrl(DBTable.ETizona, DBTable.EtiZonaTxt, TxtZonaFin)
        Sombrea_Ctrl(DBTable.ETizona, DBTable.EtiZonaTxt, F8ZonaFin)
        Sombrea_Ctrl(DBTable.ETizona, DBTable.EtiZonaTxt, F8ZonaIni)

        Sombrea_Ctrl(DBTable.EtiOrden, DBTable.EtiOrdenTxt, CboClasi)
        Sombrea_Ctrl(DBTable.EtiOrden, DBTable.EtiOrdenTxt, LblClasi)

        Sombrea_Ctrl(DBTable.EtiFechaEntrega, DBTable.EtiFechaEntregaTxt, LblFechaEntregaIni)
        Sombrea_Ctrl(DBTable.EtiFechaEntrega, DBTable.EtiFechaEntregaTxt, TxtFechaEntregaIni)
        Sombrea_Ctrl(DBTable.EtiFechaEntrega, DBTable.EtiFechaEntregaTxt, LblFechaEntregaFin)
        Sombrea_Ctrl(DBTable.EtiFechaEntrega, DBTable.EtiFechaEntregaTxt, TxtFechaEntregaFin)

        ' These purchase formats also run MenuItem10_Click, the handler chosen above for the
        ' "Compras" system text. This happens after all presets and shading are done.
        If InStr(UCase(DD_Format.Text), "COMPRAS POR ARTICULO") Or InStr(UCase(DD_Format.Text), "COMPRAS POR PROVEEDOR") Then
            MenuItem10_Click(sender, e)
        End If

        ' The pending-balance panel is visible only when the format text contains "SALDO DE
        ' DOCUMENTOS", and hidden for every other format.
        If InStr(UCase(DD_Format.Text), "SALDO DE DOCUMENTOS") Then
            PnlPendientes.Visible = True
        Else
            PnlPendientes.Visible = False
        End If

        ' The location checkbox is shown only for formats containing "TOMA INVENTARIO".
        If InStr(UCase(DD_Format.Text), "TOMA INVENTARIO") Then
            ChkUbicacion.Visible = True
        Else
            ChkUbicacion.Visible = False
        End If

        ' This branch has no Else. For other formats, CboEstado, Label4 and ChkAgrCliente keep
        ' whatever state they already had when this method runs.
        If InStr(UCase(DD_Format.Text), "CONSUMOS DETALLADO") Then
            CboEstado.Enabled = False
            Label4.Enabled = False
            ChkAgrCliente.Enabled = True
            ChkAgrCliente.Visible = True
        End If

    End Function


End Class
