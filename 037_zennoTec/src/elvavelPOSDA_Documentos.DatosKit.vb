' Fills the component lines of a kit on a document from the component rows in the first table of a
' data set, and decides whether the kit can be kept as it is. AsignarDatosKit takes the rows in
' order and writes each into the next item of the caller's collection by position, working out
' quantity from the kit quantity. AsignarDatosKitPrec instead matches rows to items already in the
' collection by kit, sequence and product code, refreshing their data while keeping their current
' prices. Both read the account, currency and parity from Documento and add rejected product codes
' to the caller's ExcludedList. They report through MsgErr and the Boolean result whether the
' caller must confirm or stop. Under Option Compare Text every string equality test here, product
' and currency codes included, ignores case.
Option Compare Text

Imports brimeMex.brimeMex
Imports welreLix

Partial Public Class elvavelPOSDA_Documentos
#Region "Detalles Documento"

    ''' <summary>
    ''' Refreshes kit lines that are already in ProductosKitPrec and leaves their quantities alone.
    ''' Only items whose Receta equals IdProducto, whose SecuenciaKit equals Idsecuencia and whose
    ''' product code matches a row's ProductoI are changed; items with no matching row keep all
    ''' their data. It returns False with a message when swVerificarKit is set and any product was
    ''' excluded, and True with an empty MsgErr otherwise.
    ''' </summary>
    Public Function AsignarDatosKitPrec(ByVal IdReceta As String, ByVal IdProducto As String, ByVal CantidadProducto As Double, ByVal idBodega As String, ByVal idUbicacion As String, ByVal DS As DataSet, ByVal SwMenuxCtacte As Boolean, ByVal curtipodocto As ITipoDocumento, ByVal ProdInicio As IDocumentoD, ByRef ProductosKitPrec As Collection, ByVal swVerificarKit As Boolean, ByRef ExcludedList As String, ByRef MsgErr As String, Optional ByVal SwPrecio As Boolean = False, Optional ByVal Idsecuencia As Long = 0) As Boolean
        Dim Row As DataRow
        Dim Tabla As DataTable
        Dim N, Col, Cant As Integer
        Dim Producto2 As String
        Dim Dato(20) As Integer
        Cant = 2
        ' Only the first table is read; an empty table skips straight to the result check, which
        ' then depends only on what ExcludedList already held.
        Tabla = DS.Tables(0)
        Col = 1
        Dim PrecioNoEncontrado As Boolean = False
        If Tabla.Rows.Count > 0 Then
            For Each Row In Tabla.Rows
                'ex dataset se uso para recibir lista de precios con sp, modificado 18.08.07
                With Row
                    ' Every item is tested against every row, so one row can update several items
                    ' if they share kit, sequence and product code.
                    For Each Producto In ProductosKitPrec
                        If Producto.Receta = IdProducto And Idsecuencia = Producto.SecuenciaKit Then
                            If Producto.producto = FuncGeneral.Sql2Vb(Row("ProductoI"), VariantType.String) Then
                                Producto.swValidaProd = True
                                Producto.FechaEntrega = ProdInicio.FechaEntrega
                                Producto.Fecha = ProdInicio.Fecha
                                Producto.FechaVcto = ProdInicio.FechaVcto
                                ' SecuenciaKit is one of the keys tested above, so after this line
                                ' a later row matches this item again only if ProdInicio.Secuencia
                                ' equals Idsecuencia.
                                Producto.SecuenciaKit = ProdInicio.Secuencia
                                Producto.UnidadIngreso = FuncGeneral.Sql2Vb(Row("UnidadI"), VariantType.String)
                                Producto.Descripcion = FuncGeneral.Sql2Vb(Row("Descripcion"), VariantType.String)
                                Producto.FactorInventario = curtipodocto.FactorInventario
                                Producto.FactorInvProyectado = curtipodocto.FactorInvProyectado
                                Producto.DefProd.Prod_Unidad = FuncGeneral.Sql2Vb(.Item("Prod_Unidad"), VariantType.String)
                                Producto.DefProd.Prod_Decimales = FuncGeneral.Sql2Vb(.Item("Prod_Decimales"), VariantType.Long)
                                Producto.DefProd.Prod_UnidadAlt = FuncGeneral.Sql2Vb(.Item("Prod_UnidadAlt"), VariantType.String)
                                Producto.DefProd.Prod_DecimalesAlt = FuncGeneral.Sql2Vb(.Item("Prod_DecimalesAlt"), VariantType.Long)
                                Producto.DefProd.Prod_FactorAlt = FuncGeneral.Sql2Vb(.Item("Prod_FactorAlt"), VariantType.Double)
                                Producto.DefProd.Prod_CostoEstandar = FuncGeneral.Sql2Vb(.Item("Prod_CostoEstandar"), VariantType.Double)
                                Producto.DefProd.Prod_Costo = FuncGeneral.Sql2Vb(.Item("Prod_Costo"), VariantType.Double)
                                If Not Documento.IdCtacte = "" And FuncGeneral.Sql2Vb(Row("MonedaProducto"), VariantType.String) <> "" And SwMenuxCtacte = True Then
                                    If Documento.Moneda = FuncGeneral.Sql2Vb(Row("MonedaProducto"), VariantType.String) Then
                                        Producto.DefProd.Prod_PrecioVenta = FuncGeneral.Sql2Vb(Row("Prod_PrecioVenta"), VariantType.Double) * Documento.Paridad
                                    Else
                                        Producto.DefProd.Prod_PrecioVenta = FuncGeneral.Sql2Vb(Row("Prod_PrecioVenta"), VariantType.Double) * FuncGeneral.Sql2Vb(Row("ParidadProducto"), VariantType.Double)
                                    End If
                                Else
                                    Producto.DefProd.Prod_PrecioVenta = FuncGeneral.Sql2Vb(Row("Prod_PrecioVenta"), VariantType.Double)
                                End If

                                Producto.DefProd.Prod_Serie = FuncGeneral.Sql2Vb(Row("Prod_Serie"), VariantType.Boolean)
                                Producto.DefProd.Prod_Lote = FuncGeneral.Sql2Vb(Row("Prod_Lote"), VariantType.Boolean)
                                Producto.DefProd.Prod_FechaVcto = FuncGeneral.Sql2Vb(Row("Prod_FechaVcto"), VariantType.Boolean)
                                Producto.DefProd.Prod_ValidaStock = FuncGeneral.Sql2Vb(Row("Prod_ValidaStock"), VariantType.Boolean)

                                ' The price kept is the item's existing precio, with PrecioIngreso
                                ' as the list price, each rounded to ParamGeneral.DecimalesMoneda
                                ' decimals; with 2 decimals, 10.456 becomes 10.46.
                                Producto.DefProd.Prod_PrecioVenta = Producto.precio
                                Producto.DefProd.Prod_LPPrecio = Producto.PrecioIngreso
                                Producto.DefProd.Prod_PrecioVenta = Math.Round(Producto.DefProd.Prod_PrecioVenta, ParamGeneral.DecimalesMoneda)
                                Producto.DefProd.Prod_LPPrecio = Math.Round(Producto.DefProd.Prod_LPPrecio, ParamGeneral.DecimalesMoneda)
                                Producto.DefProd.Prod_LPMoneda = FuncGeneral.Sql2Vb(Row("Prod_LPMoneda"), VariantType.String)
                                Producto.DefProd.Prod_LPMaxDesc = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc"), VariantType.Double)
                                Producto.DefProd.Prod_LPMaxDesc1 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc1"), VariantType.Double)
                                Producto.DefProd.Prod_LPMaxDesc2 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc2"), VariantType.Double)
                                Producto.DefProd.Prod_LPMaxDesc3 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc3"), VariantType.Double)
                                Producto.DefProd.Prod_LPMaxDesc4 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc4"), VariantType.Double)
                                Producto.DefProd.Prod_LPMaxDesc5 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc5"), VariantType.Double)
                                Producto.DefProd.Prod_KVirtual = FuncGeneral.Sql2Vb(Row("KitVirtual"), VariantType.Boolean)
                                Producto.DefProd.Prod_MascaraSerie = FuncGeneral.Sql2Vb(Row("Mascara"), VariantType.String)
                                Producto.DefProd.Prod_FechaVigenciaLp = FuncGeneral.Sql2Vb(Row("FechaVigenciaLp"), VariantType.Date)
                                Producto.Receta = IdProducto
                                ' Factor1..Factor20 go to indexes 1..20 of a 21-slot array, so
                                ' index 0 always stays 0.
                                Dato = New Integer(20) {}
                                For N = 1 To 20
                                    Dato(N) = FuncGeneral.Sql2Vb(Row("Factor" & N), VariantType.Long)
                                Next
                                ' Dato is a new array for each matched line, so lines do not share
                                ' an array instance.
                                Producto.DefProd.Prod_Factor = Dato

                                ' Each cost stands in for the other when it is zero: cost 0 with
                                ' standard 5 gives both 5, and both 0 stays 0.
                                If Producto.DefProd.Prod_Costo = 0 Then
                                    Producto.DefProd.Prod_Costo = Producto.DefProd.Prod_CostoEstandar
                                End If

                                If Producto.DefProd.Prod_CostoEstandar = 0 Then
                                    Producto.DefProd.Prod_CostoEstandar = Producto.DefProd.Prod_Costo
                                End If

                                Producto.precio = Producto.DefProd.Prod_PrecioVenta

                                ' Tested before the price-list override below, so a zero here
                                ' raises the flag even if the line is later repriced or not
                                ' excluded.
                                If Producto.precio = 0 Then
                                    PrecioNoEncontrado = True
                                End If

                                ' With SwPrecio off, a line is excluded when FlagTP is empty, or
                                ' when the document type uses a price list and the line has no
                                ' list currency; VB's Or and And evaluate both sides. With
                                ' SwPrecio on, only a zero price excludes it.
                                If SwPrecio = False Then
                                    If Len(FuncGeneral.Sql2Vb(Row("FlagTP"), VariantType.String)) = 0 Or (curtipodocto.ListaPrecio And Len(Producto.DefProd.Prod_LPMoneda) = 0) Then
                                        ' Each code is added with a leading comma, so "" becomes
                                        ' ",A" and then ",A,B"; the message later strips only the
                                        ' first character, giving "A,B".
                                        ExcludedList = ExcludedList & "," & Producto.producto
                                    Else
                                        If curtipodocto.ListaPrecio = True Then
                                            ' Kept lines on a price-list document take
                                            ' PrecioIngreso times the document parity, e.g. 10 at
                                            ' parity 2 gives 20, replacing the rounded price set
                                            ' above.
                                            Producto.precio = Producto.PrecioIngreso * Documento.Paridad
                                        End If
                                        Producto.Bodega = idBodega
                                        Producto.Ubicacion = idUbicacion
                                    End If
                                Else
                                    If Producto.precio = 0 Then
                                        ExcludedList = ExcludedList & "," & Producto.producto
                                    End If
                                End If
                                ' swValidaProd is True only while the item is being filled and is
                                ' always False again before the next item is tested.
                                Producto.swValidaProd = False
                            End If
                        End If
                    Next
                End With
            Next
        End If

        ' ExcludedList is ByRef and is only ever appended to, so codes the caller passed in also
        ' force a False result. When swVerificarKit is False, exclusions are ignored and the
        ' result is True.
        If Len(ExcludedList) <> 0 And swVerificarKit = True Then
            If PrecioNoEncontrado = False Then
                ' A False result carries one of two messages: when no matched line had a zero
                ' price, it asks whether to save anyway; otherwise it says that the listed
                ' products need a price.
                MsgErr = " Los siguientes productos asociados al kit " & IdProducto & " fueron excluidos por no ser aplicables " & vbCrLf & _
                        " a este tipo de documento " & IIf(curtipodocto.ListaPrecio = True, "o por no pertenecer a la lista de precios :", ":") & vbCrLf & _
                        Mid(ExcludedList, 2) & vbCrLf & _
                        " ¿Desea igualmente guardar el documento ?"
                Return False
            Else
                MsgErr = " Los siguientes productos asociados al kit " & IdProducto & " deben tener precio asociado " & vbCrLf & Mid(ExcludedList, 2) & vbCrLf & " "
                Return False
            End If
        Else
            ' Clearing MsgErr on success lets the caller tell the two outcomes apart by the
            ' message alone.
            MsgErr = ""
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds the kit lines one per row: row 1 fills ProductosKit(1), row 2 fills ProductosKit(2)
    ''' and so on, because the collection is 1-based. The collection must hold at least as many
    ''' items as the table has rows, since an index past its count raises an error. Result and
    ''' message follow the same rules as AsignarDatosKitPrec.
    ''' </summary>
    Public Function AsignarDatosKit(ByVal IdReceta As String, ByVal IdProducto As String, ByVal CantidadProducto As Double, ByVal idBodega As String, ByVal idUbicacion As String, ByVal DS As DataSet, ByVal SwMenuxCtacte As Boolean, ByVal curtipodocto As ITipoDocumento, ByVal PrimerProd As IDocumentoD, ByRef ProductosKit As Collection, ByVal swVerificarKit As Boolean, ByRef ExcludedList As String, ByRef MsgErr As String, Optional ByVal SwPrecio As Boolean = False) As Boolean
        Dim Row As DataRow
        Dim Tabla As DataTable
        Dim N, Col, Cant As Integer
        Dim Producto2 As String
        Dim Dato(20) As Integer
        Cant = 2
        Tabla = DS.Tables(0)
        Col = 1
        Dim PrecioNoEncontrado As Boolean = False
        If Tabla.Rows.Count > 0 Then
            For Each Row In Tabla.Rows
                'ex dataset se uso para recibir lista de precios con sp, modificado 18.08.07
                With Row
                    ' Producto points at the collection item itself, so every assignment below
                    ' changes the caller's line directly.
                    Producto = ProductosKit(Col)
                    With Producto
                        .swValidaProd = True
                        .producto = FuncGeneral.Sql2Vb(Row("ProductoI"), VariantType.String)
                        .Receta = IdProducto
                        Dim CantidadProdKit As Double = FuncGeneral.Sql2Vb(Row("CantidadI"), VariantType.Double)
                        ' Component quantity per kit times the number of kits: 2 per kit for 3
                        ' kits gives 6.
                        .Cantidad = CantidadProdKit * CantidadProducto
                        ' Costo takes the raw Prod_Costo column, so it does not see the
                        ' standard-cost fallback applied to DefProd below.
                        .Costo = FuncGeneral.Sql2Vb(Row("Prod_Costo"), VariantType.Double)
                        .UnidadIngreso = FuncGeneral.Sql2Vb(Row("UnidadI"), VariantType.String)
                        .FechaEntrega = PrimerProd.FechaEntrega
                        .Fecha = PrimerProd.Fecha
                        .FechaVcto = PrimerProd.FechaVcto
                        .Descripcion = FuncGeneral.Sql2Vb(Row("Descripcion"), VariantType.String)
                        .FactorInventario = curtipodocto.FactorInventario
                        .DefProd.Prod_Unidad = FuncGeneral.Sql2Vb(Row("Prod_Unidad"), VariantType.String)
                        .DefProd.Prod_Decimales = FuncGeneral.Sql2Vb(Row("Prod_Decimales"), VariantType.Long)
                        .DefProd.Prod_UnidadAlt = FuncGeneral.Sql2Vb(Row("Prod_UnidadAlt"), VariantType.String)
                        .DefProd.Prod_DecimalesAlt = FuncGeneral.Sql2Vb(Row("Prod_DecimalesAlt"), VariantType.Long)
                        .DefProd.Prod_FactorAlt = FuncGeneral.Sql2Vb(Row("Prod_FactorAlt"), VariantType.Double)
                        .DefProd.Prod_CostoEstandar = FuncGeneral.Sql2Vb(Row("Prod_CostoEstandar"), VariantType.Double)
                        .DefProd.Prod_Costo = FuncGeneral.Sql2Vb(Row("Prod_Costo"), VariantType.Double)

                        ' Conversion applies only when the document has an account, the row has a
                        ' currency and SwMenuxCtacte is set. The same currency uses
                        ' Documento.Paridad; any other uses the row's ParidadProducto, so price 10
                        ' at ParidadProducto 2 gives 20. Otherwise the row price is used
                        ' unchanged.
                        If Not Documento.IdCtacte = "" And FuncGeneral.Sql2Vb(Row("MonedaProducto"), VariantType.String) <> "" And SwMenuxCtacte = True Then
                            If Documento.Moneda = FuncGeneral.Sql2Vb(Row("MonedaProducto"), VariantType.String) Then
                                .DefProd.Prod_PrecioVenta = FuncGeneral.Sql2Vb(Row("Prod_PrecioVenta"), VariantType.Double) * Documento.Paridad
                            Else
                                .DefProd.Prod_PrecioVenta = FuncGeneral.Sql2Vb(Row("Prod_PrecioVenta"), VariantType.Double) * FuncGeneral.Sql2Vb(Row("ParidadProducto"), VariantType.Double)
                            End If
                        Else
                            .DefProd.Prod_PrecioVenta = FuncGeneral.Sql2Vb(Row("Prod_PrecioVenta"), VariantType.Double)
                        End If

                        .DefProd.Prod_Serie = FuncGeneral.Sql2Vb(Row("Prod_Serie"), VariantType.Boolean)
                        .DefProd.Prod_Lote = FuncGeneral.Sql2Vb(Row("Prod_Lote"), VariantType.Boolean)
                        .DefProd.Prod_FechaVcto = FuncGeneral.Sql2Vb(Row("Prod_FechaVcto"), VariantType.Boolean)
                        .DefProd.Prod_ValidaStock = FuncGeneral.Sql2Vb(Row("Prod_ValidaStock"), VariantType.Boolean)

                        ' The list price is stored as read; the line price below comes from
                        ' Prod_PrecioVenta, not from this column.
                        .DefProd.Prod_LPPrecio = FuncGeneral.Sql2Vb(Row("Prod_LPPrecio"), VariantType.Double)
                        .DefProd.Prod_LPMoneda = FuncGeneral.Sql2Vb(Row("Prod_LPMoneda"), VariantType.String)
                        .DefProd.Prod_LPMaxDesc = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc"), VariantType.Double)
                        .DefProd.Prod_LPMaxDesc1 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc1"), VariantType.Double)
                        .DefProd.Prod_LPMaxDesc2 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc2"), VariantType.Double)
                        .DefProd.Prod_LPMaxDesc3 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc3"), VariantType.Double)
                        .DefProd.Prod_LPMaxDesc4 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc4"), VariantType.Double)
                        .DefProd.Prod_LPMaxDesc5 = FuncGeneral.Sql2Vb(Row("Prod_LPMaxDesc5"), VariantType.Double)
                        .DefProd.Prod_KVirtual = FuncGeneral.Sql2Vb(Row("KitVirtual"), VariantType.Boolean)
                        .DefProd.Prod_MascaraSerie = FuncGeneral.Sql2Vb(Row("Mascara"), VariantType.String)
                        .DefProd.Prod_FechaVigenciaLp = FuncGeneral.Sql2Vb(Row("FechaVigenciaLp"), VariantType.Date)
                        ' A new array for each row, so lines never share one instance; index 0
                        ' stays 0 as above.
                        Dato = New Integer(20) {}
                        For N = 1 To 20
                            Dato(N) = FuncGeneral.Sql2Vb(Row("Factor" & N), VariantType.Long)
                        Next
                        .DefProd.Prod_Factor = Dato

                        If .DefProd.Prod_Costo = 0 Then
                            .DefProd.Prod_Costo = .DefProd.Prod_CostoEstandar
                        End If

                        If .DefProd.Prod_CostoEstandar = 0 Then
                            .DefProd.Prod_CostoEstandar = .DefProd.Prod_Costo
                        End If

                        ' Unlike AsignarDatosKitPrec, the line price here is the converted row
                        ' price, unrounded.
                        .precio = .DefProd.Prod_PrecioVenta

                        If Producto.precio = 0 Then
                            PrecioNoEncontrado = True
                        End If

                        ' Same exclusion rule as in AsignarDatosKitPrec. The price-list override
                        ' uses the item's existing PrecioIngreso, which this method does not set.
                        If SwPrecio = False Then
                            If Len(FuncGeneral.Sql2Vb(Row("FlagTP"), VariantType.String)) = 0 Or (curtipodocto.ListaPrecio And Len(Producto.DefProd.Prod_LPMoneda) = 0) Then
                                ExcludedList = ExcludedList & "," & Producto.producto
                            Else
                                If curtipodocto.ListaPrecio = True Then
                                    Producto.precio = Producto.PrecioIngreso * Documento.Paridad
                                End If
                                Producto.Bodega = idBodega
                                Producto.Ubicacion = idUbicacion
                            End If
                        Else
                            If Producto.precio = 0 Then
                                ExcludedList = ExcludedList & "," & Producto.producto
                            End If
                        End If
                        ' Col advances for every row, excluded or not, so row n always maps to
                        ' item n.
                        Col = Col + 1
                        Producto.swValidaProd = False
                    End With
                End With
            Next
        End If

        ' Same outcome rules as the first method: any excluded code with swVerificarKit set
        ' returns False, and the message depends on whether any price was zero.
        If Len(ExcludedList) <> 0 And swVerificarKit = True Then
            If PrecioNoEncontrado = False Then
                MsgErr = " Los siguientes productos asociados al kit " & IdProducto & " fueron excluidos por no ser aplicables " & vbCrLf & _
                        " a este tipo de documento " & IIf(curtipodocto.ListaPrecio = True, "o por no pertenecer a la lista de precios :", ":") & vbCrLf & _
                        Mid(ExcludedList, 2) & vbCrLf & _
                        " ¿Desea igualmente guardar el documento ?"
                Return False
            Else
                MsgErr = " Los siguientes productos asociados al kit " & IdProducto & " deben tener precio asociado " & vbCrLf & Mid(ExcludedList, 2) & vbCrLf & " "
                Return False
            End If
        Else
            MsgErr = ""
            Return True
        End If
    End Function

#End Region
End Class
