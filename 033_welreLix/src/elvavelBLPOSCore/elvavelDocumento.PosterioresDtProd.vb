' Builds a follow-up document from pending source documents the user selected, filling its product
' lines, virtual-kit detail lines, origin balances, payments and formulas, and then recalculating.
' With grouping off or a single selection, lines come from the supplied product table, and blobs,
' kit details and payments are also loaded. With several grouped selections, lines come from a
' price-list query instead. Both paths work through one data-access object whose Documento and
' CurtipoDocto are set again and again. The product, kit and payment loads first create empty
' detail objects and then have a Cargar method fill them from the latest result set. Option
' Compare Text makes string comparisons here, such as the Tipopago check, ignore case.
Option Compare Text

Imports brimeMex.brimeMex
Imports zennoTec

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements Idocumento, IVigencia








    ''' <summary>
    ''' Returns a status Char of ReturnOk, ReturnErr or ReturnVac. Some failures show a MsgBox,
    ''' while the payment failures only set Documento.MsgErrorInt, so callers must check both. Lines
    ''' already added stay in place when it returns early.
    ''' </summary>
    Public Function LeerDocumentosSelecPosteriores(ByVal oDtProd As DataTable, _
                                        ByVal Documento As elvavelDocumento, _
                                        ByVal DTSelec As DataTable, _
                                        ByVal AgrupaDocto As Boolean, _
                                        Optional ByVal RFecha As Boolean = True, _
                                        Optional IsPrecioDP As Boolean = False) As Char

        Dim rsProductos As New DataSet
        Dim posC As Int32
        Dim ocp As New elvavelPOSDA_Documentos
        Dim oDetalle As elvavelDocumentoD
        Dim Anterior As Boolean = False
        ocp.oDtProd = oDtProd
        Dim ReturnA As Char
        Dim oFormu As ElvavelDefinicionFormulas
        Dim oP As elvavelDocumentoP
        Dim oDetalle2 As elvavelDocumentoD
        Dim posCK As Integer
        Dim coeffrac As Double
        Dim ValorSel As Char
        Dim d As String
        Dim Saldos As Object
        Dim Den As Object
        Dim i As Integer
        Dim noprod As Integer
        Dim CondicionPago As String
        Dim RetP As String
        Dim rowpago As DataRow
        Dim ValorSel1 As Char
        Dim posCp As Integer
        Dim oDetallep As elvavelDocumentoP
        Dim odettemrec As elvavelDocumentoD
        Dim posprd As Integer
        Dim posdesp As Integer
        Dim ocurtdocto As elvavelDocumentoD
        Dim columnas() As String
        Dim row() As Object
        Dim postabla As Integer
        Dim oDocumento As elvavelDocumento
        Dim colsaldos As Collection
        Dim posfor As Integer, posgrup As Integer
        Dim posFD As Integer

        Dim oDetalleDel As elvavelDocumentoD

        ' Or does not short-circuit, so DTSelec must not be Nothing even when AgrupaDocto is
        ' False.
        If Not AgrupaDocto Or DTSelec.Rows.Count = 1 Then

            ocp.Documento = Documento
            ocp.CurtipoDocto = Me.CurTipoDocto
            ' oDtProd must hold at least one row, since Rows(0) throws on an empty table. The
            ' first row's source type picks the doctopropio flag that is passed as Anterior.
            d = oDtProd.Rows(0).Item("TipoDocto")

            Anterior = Me.DbTipoDocto.DBTipoDoctos(d).doctopropio

            ' Checks the selected source documents before any line is built. ReturnErr and
            ' ReturnVac stop the method here.
            ValorSel = ocp.LoadDocumento2SelecPendientes(DTSelec, Anterior, Documento.FechaSel, Documento.FechaDS)


            If ValorSel = ReturnErr Then
                MsgBox("Error al obtener los datos del documento", MsgBoxStyle.Critical, "Personal")
                LeerDocumentosSelecPosteriores = ReturnErr
                Exit Function
            End If

            If ValorSel = ReturnVac Then
                MsgBox("No se puede generar documento siguiente, probablemente el documento no está vigente o está pendiente de aprobación", MsgBoxStyle.Information, "")
                LeerDocumentosSelecPosteriores = ReturnVac
                Exit Function
            End If

            ' Taxes are reloaded for the document date when either flag is set, and
            ' ParamG.Impuestos receives the refreshed set that later calculations read.
            If Documento.FechaDS Or RFecha Then
                ParamComercial.LeerImpuestos(ParamComercial, Me.ParamG.CollVigencia, Documento.Fecha)
                Me.ParamG.Impuestos = ParamComercial.Impuestos
            End If

            Documento.Productos = New Collection
            ocp.Documento = Documento
            ocp.CurtipoDocto = Me.CurTipoDocto

            ' At this point coeffrac holds the incoming product row count. Further down the same
            ' variable is reused as a collection start index.
            coeffrac = oDtProd.Rows.Count
            Me.Count_Pre = 0
            Me.Count_Post = 0

            'Leer lineas de produtos del Destino o origen
            Documento.Productos = New Collection
            ocp.Documento = Documento
            ocp.CurtipoDocto = Me.CurTipoDocto

            If ValorSel = ReturnOk Then

                ' A DataTable can belong to only one DataSet, so oDtProd must not already be
                ' attached to another one or Tables.Add throws.
                rsProductos.Tables.Add(oDtProd)

                i = rsProductos.Tables(0).Rows.Count

                If coeffrac > i Then
                    MsgBox("" & Trim(coeffrac - i) & " item(s) de producto(s) no se insertarán el el documento, posiblemente sean de tipo de producto no soportado por el documento o ya estén saldados. ", MsgBoxStyle.Information, "")
                End If

                For i = 1 To i
                    Me.AgregarNuevaLinea(i, Documento, ParamG, Me.calc)
                Next
                ocp.ParamGeneral = ParamG
                ocp.Documento = Documento
                ocp.CurtipoDocto = Me.CurTipoDocto
                ocp.CargarColeccionProductosSelecPendientes(rsProductos, False, False, IsPrecioDP)
                For i = 1 To Me.Productos.Count
                    ' Blobs are looked up per line by the origin document type, origin
                    ' correlative, product and origin line. PostReadProductos then runs on each
                    ' filled line.
                    ocp.LoadBlobsProductos(Me.Productos(i), Me.Productos(i).tipodoctoorigen, Me.Productos(i).correlativoorigen, Me.Productos(i).producto, Me.Productos(i).lineaorigen)
                    Me.Productos(i).PostReadProductos()
                Next

            Else
                ' Reached for any status other than ReturnOk, ReturnErr or ReturnVac.
                MsgBox(" No existe ningún tipo de producto dentro del documento(s) de origen, soportado por el documento destino. ", MsgBoxStyle.Information, "")
                LeerDocumentosSelecPosteriores = ReturnVac
                Exit Function
            End If


            'Leer lineas de detallekits prec
            Documento.DBDetailsKitPrec = New Collection
            For i = 1 To Me.Productos.Count
                ' Kit detail is loaded only when the current document type and the product
                ' definition are both marked as virtual kits.
                If Me.CurTipoDocto.KVirtual And Me.Productos(i).defprod.Prod_KVirtual Then
                    ValorSel = ocp.LoadPreviosKV(Me.Productos(i).producto, Me.Productos(i).SecuenciaOrigen, Me.Productos(i).tipodoctoorigen, Me.Productos(i).correlativoorigen, Me.Productos(i).ConservaValores)
                    If ValorSel = ReturnOk Then
                        rsProductos = ocp.ReturnDS
                        noprod = rsProductos.Tables(0).Rows.Count
                        ' This is the 1-based index where the new entries will start. For example,
                        ' with 3 entries already present and 2 rows returned, coeffrac is 4, and
                        ' entries 4 and 5 are created and then filled from that position.
                        coeffrac = Documento.DBDetailsKitPrec.Count + 1

                        For posCK = 1 To noprod
                            oDetalle2 = New elvavelDocumentoD
                            oDetalle2.Documento = Me
                            oDetalle2.ParamGeneral = Me.ParamG
                            oDetalle2.calc = Me.calc
                            Documento.DBDetailsKitPrec.Add(oDetalle2)
                        Next
                        ocp.Documento = Documento
                        ' The parentheses pass coeffrac by value, so the loader cannot change the
                        ' caller's copy.
                        ocp.CargarColeccionPreviosKV((coeffrac), rsProductos, Me.Productos(i).ConservaValores, Me.Productos(i).SecuenciaOrigen)
                    End If
                End If
            Next

            'Calcular saldos y actualizar el saldoorigenoriginal:
            Get_SaldosOrigen(Me, colsaldos, True)

            ' Get_SaldosOrigen must have filled colsaldos before this point. Only lines with a
            ' non-zero origin correlative are looked up, and Count_Pre counts them.
            For Each oDetalle In Me.Productos
                oDetalleDel = oDetalle
                If oDetalleDel.CorrelativoOrigen <> 0 Then

                    ' The key has the form type/correlative/sequence, for example "OC/125/3". A
                    ' Collection lookup with a missing key throws, so every origin line needs a
                    ' balance entry.
                    Saldos = colsaldos("" & oDetalleDel.TipodoctoOrigen & "/" & oDetalleDel.CorrelativoOrigen & "/" & oDetalleDel.SecuenciaOrigen & "")
                    ' The balance read with the line is kept in SaldoOrigenReal before SaldoOrigen
                    ' is replaced by the first element of the computed balance.
                    oDetalleDel.SaldoOrigenReal = oDetalleDel.SaldoOrigen
                    oDetalleDel.SaldoOrigen = Saldos(1)

                    Me.Count_Pre = Me.Count_Pre + 1

                End If
                oDetalleDel = Nothing

            Next

            'Cargar pagos de las OCs seleccionadas
            If CurTipoDocto.Tipopago <> "N" Then
                Documento.Pagos = New Collection
                CondicionPago = ""
                ' Returns the supplier's payment code and fills CondicionPago, whose value is then
                ' stored as the document's buyer. An empty value in either one aborts with
                ' ReturnVac.
                RetP = ocp.LoadPagosPendientesOC(Documento.Proveedor, CondicionPago)
                If RetP = "" Then
                    Documento.MsgErrorInt = "Proveedor " & Documento.Proveedor & " no registra Condición de Pago"
                    LeerDocumentosSelecPosteriores = ReturnVac
                    Exit Function
                End If
                If CondicionPago = "" Then
                    Documento.MsgErrorInt = "Proveedor " & Documento.Proveedor & " no registra Comprador"
                    LeerDocumentosSelecPosteriores = ReturnVac
                    Exit Function
                End If
                Documento.Def_Comprador = CondicionPago
                Documento.Comprador = CondicionPago

                If RetP <> "" Then

                    rsProductos = ocp.ReturnDS
                    ' One payment line is appended to the loaded payment rows. Its amounts are
                    ' column sums over oDtProd computed with DataTable.Compute, so that table must
                    ' have total, totalIngreso and totalBimoneda columns.
                    rowpago = rsProductos.Tables(0).NewRow
                    rowpago("Empresa") = Documento.Empresa
                    rowpago("TipoDocto") = Documento.TipoDocto
                    rowpago("Correlativo") = Documento.Correlativo
                    rowpago("Linea") = "1"
                    rowpago("CodigoPago") = RetP
                    rowpago("MonedaPago") = Documento.Moneda
                    rowpago("Monto") = oDtProd.Compute("Sum(total)", "")
                    rowpago("MontoPago") = oDtProd.Compute("Sum(total)", "")
                    rowpago("MontoIngreso") = oDtProd.Compute("Sum(totalIngreso)", "")
                    rowpago("MontoBimoneda") = oDtProd.Compute("Sum(totalBimoneda)", "")
                    rsProductos.Tables(0).Rows.Add(rowpago)
                    i = rsProductos.Tables(0).Rows.Count
                    ' One empty payment object is created for each row, including the appended
                    ' one, before CargarColeccionPagosPendientes fills them in order.
                    For posCp = 1 To i
                        oDetallep = New elvavelDocumentoP
                        oDetallep.Documento = Me
                        oDetallep.Paramg = Me.ParamG
                        Documento.Pagos.Add(oDetallep)
                    Next

                    ocp.Documento = Documento
                    ocp.CargarColeccionPagosPendientes(rsProductos, Documento.Pagos)

                End If

            End If

            ValorSel1 = ocp.LoadFormulasPendientes(DTSelec)
            If ValorSel1 = ReturnOk Then
                rsProductos = ocp.ReturnDS
                i = rsProductos.Tables(0).Rows.Count

                ' The currency decimals and format are applied to the entries already in
                ' Documento.Formulas before the loader fills them. The collection is not recreated
                ' here.
                For posfor = 1 To Documento.Formulas.Count
                    Documento.Formulas(posfor).decMB = Me.ParamG.DecimalesMoneda
                    Documento.Formulas(posfor).formatdecmb = Me.ParamG.FormatDecMoneda
                Next

                ocp.Documento = Documento
                ocp.CargarColeccionFormulas(rsProductos, Documento.Formulas)
            End If

            ' The calculator is pointed at this document and at the general parameters so that
            ' CalculateAll works on the freshly loaded lines.
            Me.calc.documento = Documento
            Me.calc.DBtable = Documento
            Me.calc.ParamGeneral = Me.ParamG
            Me.calc.decMB = Paramg.DecimalesMoneda
            Me.calc.MonedaBase = Paramg.MonedaBase
            ocp.Documento = Documento
            ' On this path, recalculation is skipped for new documents.
            If Not Documento.BNuevo Then
                Me.calc.CalculateAll()
            End If
        Else

            If Documento.FechaDS Or RFecha Then
                ParamComercial.LeerImpuestos(ParamComercial, Me.ParamG.CollVigencia, Documento.Fecha)
                Me.ParamG.Impuestos = ParamComercial.Impuestos
            End If

            ocp.Documento = Documento
            Me.Count_Pre = 0
            Me.Count_Post = 0

            Documento.Productos = New Collection
            ocp.CurtipoDocto = Me.CurTipoDocto
            ' The grouped path reads lines through the document type's price list rather than from
            ' oDtProd. No blobs, kit details or payments are loaded on this path.
            ValorSel = ocp.LoadProductosSelecPendientes(DTSelec, Documento.CurTipoDocto.ListaPrecio, Documento.TipoDocto)

            ' Lines are built before the error checks below. On ReturnErr or ReturnVac, no lines
            ' are added, because this block runs only on ReturnOk.
            If ValorSel = ReturnOk Then

                rsProductos = ocp.ReturnDS

                i = rsProductos.Tables(0).Rows.Count

                For i = 1 To i
                    Me.AgregarNuevaLinea(i, Documento, ParamG, Me.calc)
                Next
                ocp.Documento = Documento
                ocp.CurtipoDocto = Me.CurTipoDocto
                ocp.CargarColeccionProductosSelecPendientes(rsProductos, False, False, IsPrecioDP)
                For i = 1 To Me.Productos.Count
                    Me.Productos(i).PostReadProductos()
                Next

            End If

            If ValorSel = ReturnErr Then
                MsgBox("Error al obtener los datos del documento", MsgBoxStyle.Critical, "Personal")
                LeerDocumentosSelecPosteriores = ReturnErr
                Exit Function
            End If

            If ValorSel = ReturnVac Then
                MsgBox(" No existe ningún tipo de producto dentro del documento(s) de origen, soportado por el documento destino. ", MsgBoxStyle.Information, "")
                LeerDocumentosSelecPosteriores = ReturnVac
                Exit Function
            End If


            'Calcular saldos y actualizar el saldoorigenoriginal:
            Get_SaldosOrigen(Me, colsaldos, True)

            For Each oDetalle In Me.Productos
                oDetalleDel = oDetalle
                If oDetalleDel.CorrelativoOrigen <> 0 Then

                    Saldos = colsaldos("" & oDetalleDel.TipodoctoOrigen & "/" & oDetalleDel.CorrelativoOrigen & "/" & oDetalleDel.SecuenciaOrigen & "")
                    oDetalleDel.SaldoOrigenReal = oDetalleDel.SaldoOrigen
                    oDetalleDel.SaldoOrigen = Saldos(1)

                    Me.Count_Pre = Me.Count_Pre + 1

                End If
                oDetalleDel = Nothing

            Next

            ' Formulas here are loaded without the selection table, unlike the single-document
            ' path.
            ValorSel1 = ocp.LoadFormulas()
            If ValorSel1 = ReturnOk Then
                rsProductos = ocp.ReturnDS

                i = rsProductos.Tables(0).Rows.Count

                For posfor = 1 To Documento.Formulas.Count
                    Documento.Formulas(posfor).decMB = Me.ParamG.DecimalesMoneda
                    Documento.Formulas(posfor).formatdecmb = Me.ParamG.FormatDecMoneda
                Next

                ocp.Documento = Documento
                ocp.CargarColeccionFormulas(rsProductos, Documento.Formulas)
            End If


            Me.calc.documento = Documento
            Me.calc.DBtable = Documento
            Me.calc.ParamGeneral = Me.ParamG
            Me.calc.decMB = Paramg.DecimalesMoneda
            Me.calc.MonedaBase = Paramg.MonedaBase

            ' The grouped path always recalculates, whatever the value of BNuevo.
            Me.calc.CalculateAll()

        End If

        ' Any path that reaches here reports success, even if the formula load did not return
        ' ReturnOk.
        Return ReturnOk

    End Function
End Class
End Namespace
