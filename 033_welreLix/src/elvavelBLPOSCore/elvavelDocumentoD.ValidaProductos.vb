' Validates a product entered on a document line and prepares the line's price and tax data.
' validaProductos loads the product, its price list and its offer into a temporary
' elvavelDocumentoD through elvavelPOSDA_Documentos, then copies the product definition into this
' instance's fields. It sets Factor before calling Get_TabImpto, and it needs that tax table
' before it works out the entry price. Get_TabImpto reads the size that InicializarValores gave
' TabImpto, so InicializarValores must run first. Update_Precio reapplies price-list values after
' the parity or the list changes, and then recalculates the line through calc. Option Compare Text
' makes every string comparison below case-insensitive, including the Clase, "CodBarra" and
' "Valor" tests.
Option Compare Text

Imports brimeMex.brimeMex
Imports ElvavelGeneral
Imports zennoTec
Imports elvavelBLComercialCore
Imports System.Data.OleDb

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumentoD
    Implements IDocumentoD


    ''' <summary>
    ''' Caption for the message boxes raised when the product lookup fails; the other messages use
    ''' Documento.NombreAPP.
    ''' </summary>
    Public Const NameAPP As String = "Ingreso de ventas"

    ''' <summary>
    ''' Calculator passed to Calc_Update; Update_Precio also calls its CalculateAll.
    ''' </summary>
    Public calc As DBCAlc
    ''' <summary>
    ''' Source of the tax matrix, tax rates, currency conversion and decimal settings used in the
    ''' price and tax steps.
    ''' </summary>
    Public ParamGeneral As ElvavelParamGenerales

    ''' <summary>
    ''' Header document whose CurTipoDocto flags decide which checks and pricing rules
    ''' validaProductos applies.
    ''' </summary>
    Public Documento As elvavelDocumento
    ''' <summary>
    ''' Line that Update_Precio passes to Calc_Update.
    ''' </summary>
    Public Detalle As elvavelDocumentoD


    ''' <summary>
    ''' Tax table whose rows 1..n follow the rows of ParamGeneral.Tab_ImptosMatrix; row 0 collects
    ''' the combined rate and fixed amount of the taxes the document type selects.
    ''' </summary>
    Dim TabImpto() As TabImpto_Type
    ''' <summary>
    ''' Entry price that validaProductos computed, kept after the line's values are updated.
    ''' </summary>
    Public PrecioIngresoSist As Double


    ''' <summary>
    ''' Returns True only when the current document type's class is one of the six listed names; any
    ''' other class, including an empty one, gives False.
    ''' </summary>
    Public Function ValidaClase() As Boolean
        Select Case Documento.CurTipoDocto.Clase
            Case "Apertura (i)", "Cierre (i)", "CMonetaria Prov. (i)", "CMonetaria Def. (i)", "Otro", "Ubicaciones (i)"
                Return True
            Case Else
                Return False
        End Select
    End Function


    ''' <summary>
    ''' Must run before Get_TabImpto, which takes its row count from UBound(TabImpto); ReDim without
    ''' Preserve also clears any earlier contents. The three value arrays get indexes 0 to 20.
    ''' </summary>
    Public Sub InicializarValores()

        'Inicializar valores
        ReDim TabImpto(UBound(ParamGeneral.Tab_ImptosMatrix))
        ReDim VImpuesto(20)
        ReDim Aux_Valor(20)
        ReDim Valor(20)

    End Sub

    ''' <summary>
    ''' IsProducto True rebuilds every tax from scratch for a newly loaded product. False keeps the
    ''' list-price values already held for a tax whose price-list id has not changed, and reloads
    ''' only the taxes whose id changed.
    ''' </summary>
    Public Sub Get_TabImpto(Optional ByVal IsProducto As Boolean = True, Optional ByVal IsLP As Boolean = True)
        Dim i, j, idx, idlpl As Integer
        Dim idt As Integer
        Dim idt_aux, idt_linea As Integer
        Dim ListaImpuestos As String
        Dim Colt_Impuestos As New Collection
        Dim objImpuesto As ElvavelImpuestos
        Dim i_drt As Integer
        Dim nregt As Integer
        Dim DadoListaPrecios As Boolean
        Dim lvalor As Long
        Dim dsr As DataSet
        Dim nTabImpto As Integer
        Dim nTabImpto_Aux As Integer
        Dim idlp As Long

        Dim DocImpto As zennoTec.elvavelPOSDA_Documentos

        DocImpto = New elvavelPOSDA_Documentos
        ' Any runtime error below jumps to errLoadLP, which shows the error and leaves TabImpto as
        ' far as it was filled.
        On Error GoTo errLoadLP

        '' Trae impuestos del Producto
        nTabImpto = UBound(TabImpto)
        ' Snapshot of the previous table, filled only when IsProducto is False, because the ReDim
        ' that follows wipes TabImpto.
        Dim TabImpto_Aux(nTabImpto) As TabImpto_Type

        If Not IsProducto Then
            For j = 1 To nTabImpto
                TabImpto_Aux(j) = TabImpto(j)
            Next
        End If
        ' Clearing the table zeroes Fijo, FijoAcum and TasaAcum in every row, including row 0.
        ' Without this, the sums built further down would add onto the values from an earlier
        ' call.
        ReDim TabImpto(nTabImpto)


        With ParamGeneral
            For i = 1 To nTabImpto
                ' Column 0 of each matrix row holds the tax index; the later columns list the rows
                ' this tax is stacked on.
                idx = .Tab_ImptosMatrix(i, 0)
                TabImpto(i).idx = idx
                ' A tax with zero Factor keeps Tasa 0, so its accumulated rate and fixed amount
                ' below also end at 0.
                If Factor(idx) <> 0 Then 'Solo con los impuestos que se aplican a esta linea
                    ' The plain tax rate is used when this tax has no price list or the document
                    ' type does not take tax rates from price lists.
                    If .Tab_ImptosLP(idx) <= 0 Or Not Documento.CurTipoDocto.ImptosLP Then 'Lee linea del impuesto en forma normal
                        TabImpto(i).Tasa = .Impuestos.Item(idx).tasa
                    Else
                        'Lee impuetos de lista de precios asociada al procucto
                        TabImpto(i).idlp = .Tab_ImptosLP(idx)
                        If IsProducto Or (TabImpto(i).idlp <> TabImpto_Aux(i).idlp) Then
                            ' Builds a comma-led list of ids; Str puts a leading space before a
                            ' positive number, so ids 5 and 7 give ", 5, 7".
                            ListaImpuestos = ListaImpuestos & "," & Str(TabImpto(i).idlp)
                        Else  'Si lista de precio impuesto no es la misma (sale por impuesto) toma la calculada para el producto
                            TabImpto(i).FijoLP = TabImpto_Aux(i).FijoLP
                            TabImpto(i).MonedaLP = TabImpto_Aux(i).MonedaLP
                            TabImpto(i).Tasa = TabImpto_Aux(i).Tasa
                        End If

                    End If
                End If
            Next
        End With
        ' The data layer is queried only when at least one tax needs its price list loaded.
        If Len(ListaImpuestos) > 0 Then  'Existe impuestos para actualizar
            'factor = obtiene factor de impuesto
            'tasa, fecha, moneda, paridad o tasa de impuesto
            'Cargar lista de precios ListaImpuestos'
            DocImpto.Documento = Documento
            DocImpto.LoadCadaImpuestoLP(ListaImpuestos, producto, ParamGeneral.Tab_ImptosLP, TabImpto, DefProd.Prod_Factor, nTabImpto)
            dsr = DocImpto.ReturnDS
            ' One empty ElvavelImpuestos is added per returned row, so the collection has the
            ' right size before CargarColeccionCadaImpuestosLP fills it.
            nregt = dsr.Tables(0).Rows.Count
            For i = 1 To nregt
                objImpuesto = New ElvavelImpuestos
                Colt_Impuestos.Add(objImpuesto)
            Next i
            'Cargar lista de precios por impuesto'
            DocImpto.CargarColeccionCadaImpuestosLP(dsr, Colt_Impuestos)
            ' Copies each loaded entry onto the first table row whose configured price-list id
            ' matches and whose product factor is non-zero; Exit For stops it from setting later
            ' rows with the same id.
            For i_drt = 1 To Colt_Impuestos.Count
                lvalor = Colt_Impuestos(i_drt).idlp
                For idt = 1 To nTabImpto
                    idx = TabImpto(idt).idx
                    If ParamGeneral.Tab_ImptosLP(idx) = lvalor And DefProd.Prod_Factor(idx) <> 0 Then
                        TabImpto(idt).Tasa = Colt_Impuestos(i_drt).tasa
                        TabImpto(idt).FijoLP = Colt_Impuestos(i_drt).fijolp
                        TabImpto(idt).MonedaLP = Colt_Impuestos(i_drt).monedalp
                        Exit For
                    End If
                Next idt
            Next i_drt
        End If

        ' The number of columns in the second dimension of the matrix, that is, how many
        ' stacked-tax references each row can hold.
        nTabImpto_Aux = UBound(ParamGeneral.Tab_ImptosMatrix, 2)
        'Calcula Fijo Asociado a Impuestos
        For idt = 1 To nTabImpto
            With TabImpto(idt)
                If .FijoLP <> 0 Then
                    ' Converts the list's fixed amount from the list currency into the document
                    ' currency at the document's parity and date.
                    .Fijo = .FijoLP * ParamGeneral.Get_Tasa(.MonedaLP, Documento.Moneda, Documento.Paridad, Documento.Fecha)
                End If
                For idt_aux = 1 To nTabImpto_Aux
                    ' Rows are processed in ascending order, so a reference to a lower row adds
                    ' its finished totals, while a reference to a higher row adds the zeros left
                    ' by the ReDim.
                    idt_linea = ParamGeneral.Tab_ImptosMatrix(idt, idt_aux)
                    If idt_linea > 0 Then
                        .FijoAcum = .FijoAcum + TabImpto(idt_linea).FijoAcum
                        .TasaAcum = .TasaAcum + TabImpto(idt_linea).TasaAcum
                    End If
                Next
                ' This applies a tax on top of the taxes it references. With Tasa 0.19 and one
                ' referenced row holding TasaAcum 0.10 and FijoAcum 50, FijoAcum becomes Fijo +
                ' 9.5 and TasaAcum becomes 0.19 × 1.10 = 0.209.
                .FijoAcum = .Fijo + .Tasa * .FijoAcum
                .TasaAcum = .Tasa * (1 + .TasaAcum)
                'Mira si es línea seleccionada (1)
                'Mira si es línea seleccionada (1)
                Select Case Documento.CurTipoDocto.Factor(TabImpto(idt).idx)
                    ' Row 0 adds up the taxes whose document-type factor is 1; validaProductos
                    ' uses its totals to gross up a net price.
                    Case 1  'Suma acumulada para que calcule impuesto especial
                        TabImpto(0).FijoAcum = TabImpto(0).FijoAcum + .FijoAcum
                        TabImpto(0).TasaAcum = TabImpto(0).TasaAcum + .TasaAcum
                End Select
            End With
        Next
        ' Leaves before the error handler so that a normal run shows no message.
        Exit Sub
errLoadLP:
        MsgBox("Error al obtener impuestos del Producto" & vbCrLf & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' Returns True when the product may go on this line, after its price, tax, warehouse and
    ''' location are set. A failed lookup, a missing price list or an offer error returns False
    ''' after a message, and so does a serial or lot mismatch. swValidaProd is True while the checks
    ''' run.
    ''' </summary>
    Public Function validaProductos(productoIng As String) As Boolean
        Dim dta_Ing As elvavelPOSDA_Documentos
        Dim det_txt As elvavelDocumentoD
        Dim Err As Char
        Dim ErrLP As Char
        Dim ErrOfe As Char
        Dim ret As Char

        ' Temporary detail that the data layer fills; only its product definition and a few fields
        ' are copied into this instance.
        det_txt = New elvavelDocumentoD
        dta_Ing = New elvavelPOSDA_Documentos
        swValidaProd = True

        'Carga datos producto

        With det_txt 'Detalle
            dta_Ing.Documento = Documento
            dta_Ing.Curtipodocto = Documento.CurTipoDocto
            ' ReturnErr means the lookup failed and ReturnVac means the product does not exist or
            ' is not allowed for this document type; any other code is taken as success.
            ret = dta_Ing.ValidaProductos(productoIng, det_txt, Documento.ManejaProdCtacte, Documento.appProductoXCtaCte, Documento.TD_ProdFields)
            Select Case ret
                Case ReturnErr
                    MsgBox("Error al obtener los datos del producto", MsgBoxStyle.Critical, NameAPP)
                    swValidaProd = False
                    Return False
                Case ReturnVac
                    MsgBox("Producto " & productoIng & " no existe o es de tipo no permitido para este documento", MsgBoxStyle.Information, NameAPP)
                    swValidaProd = False
                    Return False
                Case Else
                    'Carga datos lista de precios
                    If Documento.CurTipoDocto.ListaPrecio Then
                        ' Uses the product code that the lookup resolved, not the text typed in,
                        ' together with the document's price list.
                        Err = dta_Ing.ValidaProductosLP(det_txt.DefProd.Prod_Producto, Documento.ListaPrecioID, det_txt)
                        Select Case Err
                            Case ReturnErr
                                MsgBox("Error al obtener los datos de lista de precios ", MsgBoxStyle.Critical, Documento.NombreAPP)
                                Return False

                            Case ReturnVac
                                'No existe lista de precios para este producto (ASIGNAR VALORES POR DEFAULT
                                '22-feb-2010
                                MsgBox("No existe lista de precios", MsgBoxStyle.Information, Documento.NombreAPP)
                                Return False
                        End Select
                    Else
                        'Cuando no maneja listas de precios
                        det_txt.DefProd.Prod_LPPrecio = 0
                        det_txt.DefProd.Prod_LPMoneda = ""
                        det_txt.DefProd.Prod_LPMaxDesc = 0
                        det_txt.DefProd.Prod_LPMaxDesc1 = 0
                        det_txt.DefProd.Prod_LPMaxDesc2 = 0
                        det_txt.DefProd.Prod_LPMaxDesc3 = 0
                        det_txt.DefProd.Prod_LPMaxDesc4 = 0
                        det_txt.DefProd.Prod_LPMaxDesc5 = 0
                        det_txt.DefProd.Prod_LPId = 0
                        det_txt.DefProd.Prod_FechaVigenciaLp = "01/01/1900"
                        det_txt.DefProd.Prod_LpIntervalo = 0
                        det_txt.DefProd.Prod_LPPorcInt = 0
                        det_txt.DefProd.Prod_LPCantVol = 0
                        det_txt.DefProd.Prod_LPTipoVol = ""
                        det_txt.DefProd.Prod_LPValorVol = 0
                    End If

                    ' Offers are read only for non-SAP documents; ReturnVac (no offer) is accepted
                    ' and the line goes on without one.
                    If Not Documento.EsSap Then
                        'Carga datos ofertas
                        ErrOfe = dta_Ing.ObtenerOferta(det_txt.DefProd.Prod_Producto, det_txt)
                        Select Case ErrOfe
                            Case ReturnErr
                                MsgBox("Error al obtener los datos de oferta ", MsgBoxStyle.Critical, Documento.NombreAPP)
                                Return False
                            Case ReturnVac
                                'No existe oferta para este producto (ASIGNAR VALORES POR DEFAULT
                                'PEDIDO EN FIJO
                        End Select

                    End If
                    'Inicializa valores de la definicion del producto
                    DefProd = det_txt.DefProd
                    producto = DefProd.Prod_Producto
                    Descripcion = DefProd.Prod_Descripcion
                    Exento = det_txt.Exento
                    ' Factor must be set before Get_TabImpto, which skips every tax whose Factor
                    ' entry is zero.
                    Factor = DefProd.Prod_Factor
                    TipoCod = det_txt.TipoCod
                    CantidadIngreso = 1

                    'Verificar costos
                    If DefProd.Prod_Costo = 0 Then DefProd.Prod_Costo = DefProd.Prod_CostoEstandar
                    If DefProd.Prod_CostoEstandar = 0 Then DefProd.Prod_CostoEstandar = DefProd.Prod_Costo

                    'Verifica Unidad Ingreso
                    If UnidadIngreso = "" Or UnidadIngreso <> DefProd.Prod_Unidad Then
                        UnidadIngreso = DefProd.Prod_Unidad
                        PrecioIngreso = 0
                        If CantidadIngreso = 0 Then CantidadIngreso = 0
                    End If

                    'Detalle Simple
                    If Documento.CurTipoDocto.DetalleSimple Then
                        UnidadIngreso = DefProd.Prod_Unidad
                        CantidadIngreso = 1
                        PorcentajeDR = 0
                    End If

                    '08-10-2011
                    'Si tiene factor (lee codigo de barra) unidad debe ser la minima y cantidad la unidades asotiadas al codigo de barra
                    If TipoCod = "CodBarra" Then
                        UnidadIngreso = DefProd.Prod_Unidad
                        'Si no tiene factor o no esta en docto de contigencia toma factor
                        If DefProd.Prod_FACTORUB <= 1 Or Documento.CurTipoDocto.LeeRapido Then
                            CantidadIngreso = DefProd.Prod_FACTORUB * IIf(CantidadIngreso <> 0, CantidadIngreso, 1)
                        End If
                    End If

                    ' Builds the tax table for the new product, including row 0, which the
                    ' tax-included gross-up further down depends on.
                    Get_TabImpto(True)

                    'Trae Precio de la Lista de Precios u ofertas
                    If Len(DefProd.Prod_LPTipoVol) <> 0 Then
                        If DefProd.Prod_LPTipoVol = "Valor" Then
                            DefProd.Prod_LPPrecioVol = DefProd.Prod_LPValorVol
                        Else
                            Dim I_Aux As Double
                            ' A percentage volume price adds the rounded percentage to the list
                            ' price: list 1000 with ValorVol -10 gives 1000 + (-100) = 900.
                            I_Aux = DefProd.Prod_LPPrecio + FuncGeneral.RoundB(DefProd.Prod_LPPrecio * DefProd.Prod_LPValorVol / 100, 0)
                            DefProd.Prod_LPPrecioVol = I_Aux
                        End If

                    End If

                    With Documento.CurTipoDocto

                        ' Only when FactorInventario is non-zero: a product with serial or lot
                        ' attributes is rejected if the document type lacks them.
                        If .FactorInventario <> 0 Then
                            If DefProd.Prod_Serie And Not .ProdSerie Then
                                MsgBox("El producto " & producto & " tiene atributos de serie y el documento " & .TipoDocto & " no tiene definido dicho atributo.  " & vbCrLf & vbCrLf & "Esto ocasiona inconsistencias en la información. ", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                                Return False
                            End If

                            If DefProd.Prod_Lote And Not .ProdLote Then
                                MsgBox("El producto " & producto & " tiene atributos de Lotes y el documento " & .TipoDocto & " no tiene definido dicho atributo.  " & vbCrLf & vbCrLf & "Esto ocasiona inconsistencias en la información. ", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                                Return False
                            End If
                        End If

                    End With

                    'Si no lleva precio ( lo toma de la tabla del producto)
                    PrecioIngreso = DefProd.Prod_PrecioVenta

                    'Si no hay paridad toma una por defecto
                    If Documento.Paridad = 0 Then Documento.Paridad = 1
                    ' An offer price is used when there is no origin sequence or the product is
                    ' not tied to its origin document's value. Otherwise the sale price is
                    ' converted: 10000 at parity 800 with 2 decimals gives 12.5.
                    If DefProd.Prod_PrecioOferta > 0 And (SecuenciaOrigen = 0 Or Not DefProd.Prod_DoctoOrigenVal) Then
                        LPrecio_SetValuesVol(DefProd.Prod_PrecioOferta, PorcentajeDR, UnidadIngreso, CantidadIngreso)
                        PrecioIngreso = DefProd.Prod_LPPrecioI
                    Else
                        PrecioIngreso = Math.Round(PrecioIngreso / Documento.Paridad, ParamGeneral.DecimalesPrecioMoneda)
                    End If

                    isPrecioNeto = True
                    'Calcula precio con % de descuento
                    '07-Sep-2010 Antes se calculaba dos veces 
                    '19-05-2011 Error cuando no maneja listas de precio

                    If Documento.CurTipoDocto.ListaPrecio And DefProd.Prod_PrecioOferta = 0 Then
                        LPrecio_SetValues(PrecioIngreso, PorcentajeDR, PorcentajeDR1, PorcentajeDR2, PorcentajeDR3, PorcentajeDR4, PorcentajeDR5, UnidadIngreso, CantidadIngreso, False)

                        PrecioIngreso = DefProd.Prod_LPPrecioI
                        isPrecioNeto = False
                        'Precio en moneda base
                        If DefProd.Prod_LPMoneda = ParamGeneral.MonedaBase Then
                            ' An existing list price in base currency is kept. When it is zero,
                            ' the list price is taken as is if the list currency is the base
                            ' currency; otherwise LPPrecioI is converted back at parity, so 12.5
                            ' at parity 800 gives 10000.
                            DefProd.Prod_PrecioListaP = IIf(DefProd.Prod_PrecioListaP = 0, DefProd.Prod_LPPrecio, DefProd.Prod_PrecioListaP)
                        Else
                            DefProd.Prod_PrecioListaP = FuncGeneral.RoundB(IIf(DefProd.Prod_PrecioListaP = 0, DefProd.Prod_LPPrecioI, DefProd.Prod_PrecioListaP) * Documento.Paridad, ParamGeneral.DecimalesMonedaBase)
                        End If
                    End If
                    '********************************************************************************************************
                    If isPrecioNeto And Documento.CurTipoDocto.ImptoIncluido Then
                        'Obtiene cuando porcentaje de impuesto alcanza para el precio neto
                        PrecioIngreso = Math.Round(PrecioIngreso * (1 + TabImpto(0).TasaAcum) + TabImpto(0).FijoAcum, ParamGeneral.DecimalesPrecioMoneda)

                        '08-10-2011 Ajusta sin decimales cuando es documento fiscal para que alcance el precio de lista
                        If Documento.CurTipoDocto.IsFiscal() Then
                            PrecioIngreso = Math.Round(PrecioIngreso, 0)
                        End If

                    End If
                    '*********************************************************************************************************
                    'Verifica configuraciones
                    '-------------------------
                    FechaVcto = "01/01/1900"
                    If Not Documento.CurTipoDocto.ProdFechaVcto Or Not DefProd.Prod_FechaVcto Then FechaVcto = "01/01/1900"
                    ' Dates the document type does not carry are set to the 01/01/1900
                    ' placeholder.
                    If Not Documento.CurTipoDocto.ProdFechaEntrega Then FechaEntrega = "01/01/1900"
                    ' Both conditions take the POS till's warehouse, so the line gets it whenever
                    ' the type has ProdBodega or Bodega set.
                    If Documento.CurTipoDocto.ProdBodega Then Bodega = Documento.CurCajaPOS.BodegaC
                    If Documento.CurTipoDocto.Bodega And Not Documento.CurTipoDocto.ProdBodega Then Bodega = Documento.CurCajaPOS.BodegaC
                    UnidadIngreso = DefProd.Prod_Unidad

                    ' The location is looked up in the line's warehouse when the type keeps a
                    ' warehouse per product, and otherwise in the document's warehouse.
                    If Documento.CurTipoDocto.ProdBodega Then
                        Ubicacion = BuscarUbicacion(Bodega, producto)
                    Else
                        Ubicacion = BuscarUbicacion(Documento.Bodega, producto)
                    End If
                    ' Recalculates from the temporary detail; swValidaProd is cleared before
                    ' Update_Valores and the final price is recorded.
                    Calc_Update(det_txt, Documento, calc, True)
                    swValidaProd = False
                    Update_Valores()
                    PrecioIngresoSist = PrecioIngreso
                    Return True
            End Select
        End With
    End Function

    ''' <summary>
    ''' Reapplies price-list values only when the document type uses price lists and the list, the
    ''' parity or the check flag has changed. The line is recalculated in every case, and
    ''' CalculateAll runs only after a price-list update.
    ''' </summary>
    Public Sub Update_Precio(ByVal IsParidad As Boolean, ByVal IsLPrecio As Boolean, ByVal IsImptosLP As Boolean, ByVal ChkValueLP As Boolean)
        Dim isUpdateLP As Boolean
        If Documento.CurTipoDocto.ListaPrecio Then
            'Actualiza Lista de precios
            If IsLPrecio Or IsParidad Or ChkValueLP Then
                LPrecio_Update((IsLPrecio Or ChkValueLP), IsParidad)
                isUpdateLP = True
            End If
        End If
        Calc_Update(Detalle, Documento, calc, False)
        If isUpdateLP Then
            If Not calc.CalculateAll Then
            End If
        End If

    End Sub
End Class
End Namespace
