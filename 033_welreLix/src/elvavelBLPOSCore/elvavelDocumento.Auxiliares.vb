Option Compare Text

Imports zennoTec

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento

    ''' <summary>
    ''' Prepares the document after ParamG is set: the document types the user may use, the
    ''' register and empty collections.
    ''' </summary>
    Public Function IniciaLizacionDatos() As Boolean
        DbTipoDocto = New ElvavelTipoDocumento
        DbTipoDocto.ConexionGL = ConexionGL
        DbTipoDocto.Empresa = Empresa
        DbTipoDocto.ParamGeneral = ParamG
        DbTipoDocto.LeerTipoDoctos(DbTipoDocto, Usuario)
        cajaA = CurCajaPOS
        Return DBClear()
    End Function

    ''' <summary>
    ''' Makes Tipodocto the current type. Its formulas are loaded and compiled the first time, and
    ''' the document takes them, so the calculator and the totals read the same objects.
    ''' </summary>
    Private Function Set_TipoDoctoT(ByVal Tipodocto As String) As Boolean
        If Not DbTipoDocto.DBTipoDoctos.Contains(Tipodocto) Then
            MsgBox("Tipo de documento " & Tipodocto & " no existe o no está permitido al usuario", MsgBoxStyle.Exclamation, NombreAPP)
            Return False
        End If
        CurTipoDocto = DbTipoDocto.DBTipoDoctos(Tipodocto)
        If CurTipoDocto.Formulas Is Nothing Then
            CurTipoDocto.ConexionGL = ConexionGL
            CurTipoDocto.Empresa = Empresa
            DbTipoDocto.LeerFormulas(CurTipoDocto, DbTipoDocto, Tipodocto, ParamG, SysModifPrecio)
        End If
        Formulas = CurTipoDocto.Formulas
        Return True
    End Function

    ''' <summary>
    ''' Nuevo starts an empty record that keeps its key; otherwise the document is read by its key
    ''' and its values are kept for SysRecordModified.
    ''' </summary>
    Private Function Program_Read(ByVal Nuevo As Boolean) As Boolean
        Productos = New Collection
        DeletedProductos = New Collection
        Pagos = New Collection
        DeletedPagos = New Collection
        DeletedFormulas = New Collection
        Count_Pre = 0 : Count_Post = 0
        If Not Nuevo Then
            BNuevo = False
            If LeerDocumento(Me) <> ReturnOk Then Return False
            PostRead()
        End If
        Set_LockInfo()
        Return True
    End Function

    ''' <summary>
    ''' Lock_Level: 0 open, 1 approved or rejected, 2 issued, 3 centralized or voided. Lock_Info
    ''' says why.
    ''' </summary>
    Private Sub Set_LockInfo()
        Lock_Level = 0
        Lock_Info = ""
        If Vigencia = "A" Then
            Lock_Level = 3 : Lock_Info = "DOCUMENTO Anulado"
        ElseIf centraliza = "S" Then
            Lock_Level = 3 : Lock_Info = "DOCUMENTO Centralizado"
        ElseIf Emitido Then
            Lock_Level = 2 : Lock_Info = "DOCUMENTO Emitido"
        ElseIf CurTipoDocto.Aprobacion And (Aprobacion = "S" Or Aprobacion = "N") Then
            Lock_Level = 1 : Lock_Info = IIf(Aprobacion = "S", "DOCUMENTO Aprobado", "DOCUMENTO Rechazado")
        End If
    End Sub

    Public Function Get_ClaseDocto(ByVal Tipodocto As String) As String
        Return DbTipoDocto.DBTipoDoctos(Tipodocto).Clase
    End Function

    ''' <summary>
    ''' One entry per source line, keyed TipodoctoOrigen/CorrelativoOrigen/SecuenciaOrigen: (1) the
    ''' quantity available, (2) the quantity assigned here, (3) the line list, (4) the unit, (5)
    ''' virtual, (6) grouped, (7) the quantity available without what this document holds. Real
    ''' takes the balances as read from the source, to which what this document holds is added
    ''' back; otherwise SaldoOrigen already holds the available quantity.
    ''' </summary>
    Private Sub Get_SaldosOrigen(ByVal Documento As elvavelDocumento, ByRef ColSaldos As Collection, ByVal Real As Boolean)
        Dim key As String, e As Object
        ColSaldos = New Collection
        For Each Det As elvavelDocumentoD In Documento.Productos
            If Det.CorrelativoOrigen <> 0 Then
                key = Det.TipodoctoOrigen & "/" & Det.CorrelativoOrigen & "/" & Det.SecuenciaOrigen
                If ColSaldos.Contains(key) Then
                    e = ColSaldos(key)
                    ColSaldos.Remove(key)
                    e(3) = e(3) & "," & Det.Linea
                Else
                    e = New Object() {Nothing, Det.SaldoOrigen, 0.0, CStr(Det.Linea), Det.UnidadIngreso, False, Det.AgrupaSerie, IIf(Real, Det.SaldoOrigen, Det.SaldoOrigenReal)}
                    e(5) = Det.DefProd IsNot Nothing AndAlso Det.DefProd.Prod_KVirtual
                End If
                If Real And Not Det.bnuevo Then e(1) = e(1) + Det.Save_Cantidad
                e(2) = e(2) + Det.Cantidad
                ColSaldos.Add(e, key)
            End If
        Next
    End Sub

    ''' <summary>
    ''' One item per product and warehouse of Prods, with the quantity the lines take and the
    ''' stock read for it, which leaves out what this document stored.
    ''' </summary>
    Private Function Get_Stocks(ByVal Documento As elvavelDocumento, ByRef ColStock As Collection, ByVal IsKit As Boolean, ByVal Prods As Collection, ByVal IsNew As Boolean) As Boolean
        Dim key As String, item As StockItem
        If ColStock Is Nothing Then ColStock = New Collection
        For Each Det As elvavelDocumentoD In Prods
            If Det.producto <> "" Then
                key = Det.producto & "/" & Det.Bodega
                If ColStock.Contains(key) Then
                    item = ColStock(key)
                    item.linea = item.linea & "," & Det.Linea
                Else
                    If ParamComercial.LeerStocksProducto(ParamComercial, Det.producto, Det.Serie, Det.Lote, Det.FechaVcto, Det.Bodega, Det.Ubicacion, TipoDocto, Correlativo, Fecha, ParamG.ParamXBodega, ParamG.fechaApertura, CurTipoDocto.advstockminimo, CurTipoDocto.Bodega) = ReturnErr Then Return False
                    item = New StockItem
                    With ParamComercial.Stock
                        item.key = Det.producto : item.bodega = Det.Bodega : item.unidad = Det.UnidadIngreso
                        item.fecha = Fecha : item.linea = CStr(Det.Linea)
                        item.stock = .Stock : item.stockFuturo = .StockFuturo
                        item.stockp = .StockP : item.stockpFuturo = .StockPFuturo : item.stockminimo = .StockMinimo
                    End With
                    ColStock.Add(item, key)
                End If
                item.cantidad += Det.Cantidad
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The same figures as Get_Stocks, one array per product: column (IStock_Case, line), with the
    ''' product code at (0, 0).
    ''' </summary>
    Private Function Get_StocksIng(ByVal Documento As elvavelDocumento, ByRef ColStock As Collection, ByVal IsKit As Boolean, ByVal Prods As Collection, ByVal IsNew As Boolean) As Boolean
        Dim Items As Collection = Nothing, a(,) As Object
        If Not Get_Stocks(Documento, Items, IsKit, Prods, IsNew) Then Return False
        If ColStock Is Nothing Then ColStock = New Collection
        For Each item As StockItem In Items
            ReDim a(IStock_Case.iStock_Bodega, 0)
            a(IStock_Case.iStock_Key, 0) = item.key
            a(IStock_Case.iStock_Fecha, 0) = item.fecha
            a(IStock_Case.istock_stock, 0) = item.stock
            a(IStock_Case.iStock_StockF, 0) = item.stockFuturo
            a(IStock_Case.istock_stockP, 0) = item.stockp
            a(IStock_Case.iStock_StockPF, 0) = item.stockpFuturo
            a(IStock_Case.istock_ctdad, 0) = item.cantidad
            a(IStock_Case.istock_linea, 0) = item.linea
            a(IStock_Case.iStock_Unidad, 0) = item.unidad
            a(IStock_Case.iStock_Minimo, 0) = item.stockminimo
            a(IStock_Case.iStock_Bodega, 0) = item.stock
            ColStock.Add(a)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Stock of one product in one warehouse, as Get_Stocks gathers it.
    ''' </summary>
    Public Class StockItem
        Public key As String, bodega As String, unidad As String, linea As String, fecha As Date
        Public cantidad As Double, stock As Double, stockFuturo As Double, stockp As Double, stockpFuturo As Double, stockminimo As Double
    End Class

    ''' <summary>
    ''' The tokens GlosaDocto may hold: the fixed ones and one per header analysis title.
    ''' </summary>
    Private Sub LlenaSentencias(ByRef Sents As Object)
        Dim l As New List(Of String)(New String() {"&Numero", "&TipoDocto", "&Periodo", "&FechaDocto", "&C/Interno", "&Ref_Externa", "&RefTipoDocto", "&RefCorrelativo", "&Moneda", "&Paridad", "&Bodega", "&Bodega2", "&Centro Costo", "&Cliente", "&ClienteDescr", "&Comprador", "&Fecha Vencimiento", "&Lista Precio", "&Local", "&Proveedor", "&ProveedorDescr", "&Vendedor", "&Zona", "&CodigoLegal"})
        For i As Integer = 1 To 30
            If ParamG.Tabcod.Contains("AnalisisE" & i) Then l.Add("&" & ParamG.Tabcod.Item("AnalisisE" & i).titulo)
        Next
        Sents = l.ToArray
    End Sub

    ''' <summary>
    ''' Every line takes its local values again (after a parity change), then the totals.
    ''' </summary>
    Private Sub RecalcularProductos(ByVal IsLPrecio As Boolean, ByVal IsParidad As Boolean)
        For Each Prod As elvavelDocumentoD In Productos
            If Prod.producto <> "" Then Prod.Update_Valores()
        Next
        If Not calc.CalculateAll And calc.SysErrorRow <= 0 Then
            MsgBox("Error al calcular valores del documento", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' The serials already taken by the lines of this document.
    ''' </summary>
    Private Function FindSeries(ByVal ColSeries As Collection) As Boolean
        For Each Prod As elvavelDocumentoD In Productos
            If Prod.Serie <> "" Then ColSeries.Add(Prod.Serie)
        Next
        Return ColSeries.Count > 0
    End Function

    ''' <summary>
    ''' A source line comes in only while its source still has a balance beyond what this document
    ''' already took, cut to that balance, and, under a price list, only if the list holds the
    ''' product; those left out for the list go into MsgProductos, each after a comma.
    ''' </summary>
    Private Function AgregarproductoPrevio(ByVal Documento As elvavelDocumento, ByVal Detalle As elvavelDocumentoD, ByVal ColSaldos As Collection, ByVal ListaPrecio As Long, ByRef MsgProductos As String) As Boolean
        Dim key As String = Detalle.TipodoctoOrigen & "/" & Detalle.CorrelativoOrigen & "/" & Detalle.SecuenciaOrigen
        Dim saldo As Double = Detalle.SaldoOrigen
        Dim da As New elvavelPOSDA_Documentos
        If ColSaldos.Contains(key) Then saldo -= ColSaldos(key)(2)
        If saldo <= 0 Or Detalle.producto = "" Then Return False
        If ListaPrecio <> 0 Then
            da.Documento = Documento
            If da.ValidaProductosLP(Detalle.producto, ListaPrecio, Detalle) <> ReturnOk Then
                MsgProductos = MsgProductos & "," & Detalle.producto
                Return False
            End If
        End If
        If Detalle.Cantidad > saldo Then Detalle.Cantidad = saldo
        Return True
    End Function

    ''' <summary>
    ''' Adds to ColKit one line per component of the recipe IdReceta of the kit IdProducto, for
    ''' Cantidad kits; SwPrecio prices them from the list.
    ''' </summary>
    Public Function AsignarProductosKitaColeccion(ByVal ColKit As Collection, ByVal IdReceta As String, ByVal IdProducto As String, ByVal Cantidad As Double, ByVal Bodega As String, ByVal Ubicacion As String, ByVal Item As elvavelDocumentoD, ByVal SwPrecio As Boolean) As Boolean
        Dim dadoc As New elvavelPOSDA_Documentos, Lineas As New Collection, Comp As elvavelDocumentoD
        Dim msgerr As String = "", Excluidos As String = ""
        dadoc.Documento = Me
        If Not dadoc.RecetaAplicarKit(IdReceta, IdProducto, Cantidad, msgerr, Bodega, Ubicacion, CurTipoDocto, appProductoXCtaCte, Item, Item, Lineas, SwVerificaKit) Then Return False
        For i As Integer = 1 To dadoc.ReturnDS.Tables(0).Rows.Count
            Comp = New elvavelDocumentoD
            Comp.Documento = Me : Comp.ParamGeneral = ParamG : Comp.calc = calc : Comp.detalle = Comp
            Comp.InicializarValores()
            Lineas.Add(Comp)
        Next
        If Not dadoc.AsignarDatosKit(IdReceta, IdProducto, Cantidad, Bodega, Ubicacion, dadoc.ReturnDS, appProductoXCtaCte, CurTipoDocto, Item, Lineas, SwVerificaKit, Excluidos, msgerr, SwPrecio) Then
            If msgerr <> "" Then MsgBox(msgerr, MsgBoxStyle.Exclamation, NombreAPP)
            Return False
        End If
        For Each Comp In Lineas
            ColKit.Add(Comp)
        Next
        Return True
    End Function

End Class
End Namespace
