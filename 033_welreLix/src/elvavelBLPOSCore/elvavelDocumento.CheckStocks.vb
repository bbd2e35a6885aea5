' Checks real and projected stock for a POS document's lines and virtual-kit recipes, and writes
' the updates to source documents that its lines were copied from. Check_Stocks takes per-line
' balances from Get_Stocks, warns on shortfalls, and blocks or asks the user to confirm.
' Check_StocksVirtual relies on Check_StocksKitIng for kit ingredients. AgregarProductosKitVirtual
' and Check_StocksVirtualPrecio expand each virtual-kit line through BuscarRecetaKit.
' Program_Write_Previo sends deleted and changed lines with a source to the data-access object,
' then writes the source headers. Option Compare Text makes string comparisons here
' case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports ElvavelGeneral
Imports brimeMex.brimeMex
Imports zennoTec
Imports elvavelBLComercialCore.elvavelBLComercialCore

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements Idocumento, IVigencia


    ''' <summary>
    ''' Returns True at the first current line whose source type and correlative match the
    ''' arguments. Under Option Compare Text, the type match ignores case. DeletedProductos is not
    ''' searched.
    ''' </summary>
    Public Function BuscaDoctoDetails(ByVal TipodoctoO As String, ByVal CorrelativoO As Double) As Boolean
        For Each Det As elvavelDocumentoD In Productos
            With Det
                If .TipodoctoOrigen = TipodoctoO And .CorrelativoOrigen = CorrelativoO Then Return True
            End With
        Next

        Return False
    End Function

    Private Function Program_Write_Previo(ByVal Documento As elvavelDocumento, ByRef DataAccessDocumento As elvavelPOSDA_Documentos, ByVal IsDelete As Boolean, ByRef Msgerr As String, Optional ByVal Anula As Boolean = False, Optional ByVal canje As Boolean = False) As Boolean
        Dim LineaP As New elvavelDocumentoD
        Dim Previos As New Collection
        ' SavePrevios and SavePreviosEncabezado work against this document, so it is bound before
        ' either is called.
        DataAccessDocumento.Documento = Documento

        ' Deleted lines with a source are sent first, always as deletions and with row 0. Both
        ' branches of the inner If make the same call.
        For Each LineaP In Documento.DeletedProductos

            If LineaP.CorrelativoOrigen <> 0 Then
                If CurTipoDocto.DetalleSimple And LineaP.DetalleSimple Then
                    If Not DataAccessDocumento.SavePrevios(LineaP, Previos, True, 0, Msgerr, Anula, False) Then
                        Return False
                    End If
                Else
                    If Not DataAccessDocumento.SavePrevios(LineaP, Previos, True, 0, Msgerr, Anula, False) Then
                        Return False
                    End If
                End If
            End If
        Next

        For Each LineaP In Documento.Productos
            ' The counter advances for every line, skipped ones included, so the row passed to
            ' SavePrevios keeps pace with the line's position in Productos.
            SysErrorRow += 1
            If CurTipoDocto.DetalleSimple And LineaP.DetalleSimple Then Continue For
            If LineaP.CorrelativoOrigen <> 0 Then
                ' On save, only lines whose Cantidad differs from Save_Cantidad are sent. On
                ' delete, lines not flagged bnuevo are sent, or every line when canje is set.
                If (Not IsDelete And LineaP.Cantidad <> LineaP.Save_Cantidad) Or (IsDelete And Not LineaP.bnuevo) Or (IsDelete And canje) Then
                    If Not DataAccessDocumento.SavePrevios(LineaP, Previos, IsDelete, SysErrorRow, Msgerr, Anula, canje) Then
                        Return False
                    End If
                End If
            End If

        Next

        ' SavePrevios fills Previos. Element 3 of each entry holds its row and element 4 its
        ' delete flag. Headers are written only for non-delete entries, and SysErrorRow is left at
        ' the row of the entry being handled.
        For li_j = 1 To Previos.Count
            Dim li_oprevio, bIsDelete As Object
            li_oprevio = Previos.Item(li_j)
            Me.SysErrorRow = li_oprevio(3)
            bIsDelete = li_oprevio(4)
            If Not bIsDelete Then
                DataAccessDocumento.SavePreviosEncabezado(Msgerr, li_oprevio)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns True when Check_StocksKitIng passes, or when the user accepts a projected shortfall.
    ''' Every other path leaves by Exit Function with the default False.
    ''' </summary>
    Function Check_StocksVirtual(Optional ByVal DisplayMsg As Boolean = True) As Boolean
        Dim bResp As Boolean
        Dim msgerr As String = ""
        If Not Check_StocksKitIng(True, "") Then
            ' The prompt is offered only when projected shortages are allowed and bErrStockReal,
            ' which is not declared in this method, is False. Otherwise bResp is set and the
            ' method returns False.
            If Me.SysAllowStockP And Not bErrStockReal Then
                If (MsgBox(MsgErrorInt & ControlChars.CrLf & ControlChars.CrLf & "¿ Desea grabar dejando Stock Proyectado FALTANTE ?" & ControlChars.CrLf & "   (Si acepta afectará a pedidos ya comprometidos)", MsgBoxStyle.Question + MsgBoxStyle.YesNo, NombreAPP) = MsgBoxResult.No) Then
                    Exit Function
                End If
                Return True
            Else
                bResp = True
            End If
        End If
        If bResp Then
            Exit Function
        End If

        If DisplayMsg Then
            MsgBox("Existe stock suficiente para las recetas de Kit virtual", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
        End If

        Return True
    End Function

    Function AgregarProductosKitVirtual() As Boolean
        Dim bResp As Boolean
        Dim msgerr As String = ""
        'Recorre los productos del documento
        bResp = False
        ' DBDetailsKit is rebuilt on each call, so components from an earlier run do not
        ' accumulate. If the document type is not KVirtual, it stays empty and the method returns
        ' True.
        DBDetailsKit = New Collection
        ' Verifica si el tipo de documento es de tipo Kit Virtual 
        If CurTipoDocto.KVirtual Then
            'Recorre los productos cuando se hizo venta desde POS con cobro normal
            For Each item As elvavelDocumentoD In Me.Productos
                'Si el producto del item es un kit se captura la cantidad del documento y multiplando 
                'por la cantidad en cada uno de los kit
                If item.DefProd.Prod_KVirtual = True Then
                    item.ProductosKit = New Collection
                    If Me.BuscarRecetaKit(item.TabRecetas, item.producto) Then 'Si hay Det Recet
                        ' Components from every kit line go into the one shared DBDetailsKit,
                        ' built from the first recipe entry and the line's Cantidad. If a call
                        ' fails, the method returns False and leaves DBDetailsKit partly filled.
                        If Not Me.AsignarProductosKitaColeccion(DBDetailsKit, item.TabRecetas(1), item.producto, item.Cantidad, item.Bodega, item.Ubicacion, item, False) Then 'Si no hay Det Recet
                            Return False
                        End If

                    Else
                        Return False
                    End If

                End If
            Next
        End If
        Return True

    End Function


    ''' <summary>
    ''' Walks the same kit lines as AgregarProductosKitVirtual, but fills each line's own
    ''' ProductosKit and passes True as the last flag. ProductosKit is reset only after a recipe is
    ''' found.
    ''' </summary>
    Function Check_StocksVirtualPrecio() As Boolean
        Dim bResp As Boolean
        Dim msgerr As String = ""
        'Recorre los productos del documento
        bResp = False
        ' Verifica si el tipo de documento es de tipo Kit Virtual 
        If CurTipoDocto.KVirtual Then
            'Recorre los productos cuando se hizo venta desde POS con cobro normal
            For Each item As elvavelDocumentoD In Me.Productos
                'Si el producto del item es un kit se captura la cantidad del documento y multiplando 
                'por la cantidad en cada uno de los kit
                If item.DefProd.Prod_KVirtual = True Then
                    If Me.BuscarRecetaKit(item.TabRecetas, item.producto) Then 'Si hay Det Recet
                        item.ProductosKit = New Collection
                        With item
                            If Not Me.AsignarProductosKitaColeccion(.ProductosKit, item.TabRecetas(1), item.producto, item.Cantidad, item.Bodega, item.Ubicacion, item, True) Then 'Si no hay Det Recet
                                Return False
                            End If
                        End With
                    Else
                        Return False
                    End If

                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses a fresh data-access object bound to this document to fill tabreceta by reference. On
    ''' failure it shows the returned message and gives False.
    ''' </summary>
    Function BuscarRecetaKit(ByRef tabreceta As Object, ByVal producto As String) As Boolean
        Dim msgerr As String = ""
        Dim grabar As New elvavelPOSDA_Documentos
        grabar.Documento = Me
        If grabar.RecetaListKit(tabreceta, producto, msgerr) Then
            Return True
        Else
            MsgBox(msgerr, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, NombreAPP)
            Return False
        End If


    End Function


    ''' <summary>
    ''' For each balance from Get_Stocks, it checks real stock when the document type has no
    ''' projected factor, then projected stock. It shows the "sufficient stock" message only on a
    ''' new document with no shortfall.
    ''' </summary>
    Function Check_Stocks(ByVal documento As elvavelDocumento, ByVal IsUpdate As Boolean, Optional ByVal elimina As Boolean = False) As Boolean

        Dim Previos As New Collection
        Dim bResp As Boolean = True
        Dim msg As String
        Dim stockini As Double, cantidad As Double, stoAnt As Double, stoAntP As Double, CantidadDif As Double, stockinip As Double


        Dim nmensaje As String = "Se generarán saldos negativos, esto puede ocasionar inconsistencia en los datos "
        Dim bErrStockReal As Boolean
        Dim CantidadVal As Double
        Dim bEsProdFuturo As Boolean, bEsProdFuturop As Boolean

        ' The last argument is the inverse of IsUpdate. On failure, SysErrorRow is reset before
        ' returning.
        If Not Get_Stocks(documento, Previos, False, Me.Productos, Not IsUpdate) Then
            Me.SysErrorRow = 0
            Return False
        End If

        'verifica si hay cantidades negativas
        For Each item In Previos
            stoAntP = 0
            If CurTipoDocto.FactorInvProyectado = 0 Then
                ' The smaller of the current and future stock is the amount available. Example:
                ' stock 7 and stockFuturo 9 give cantidad 7, and a requested 10 gives CantidadVal
                ' 3, a shortfall flagged as not future.
                If item.stock <= item.stockFuturo Then
                    cantidad = item.stock
                    bEsProdFuturo = False
                Else
                    bEsProdFuturo = True
                    cantidad = item.stockfuturo
                End If
                CantidadVal = Math.Round(item.cantidad() - cantidad, 8)
                If elimina Then
                    ' When removing, only an already negative balance matters. Example: stock -2
                    ' gives CantidadVal 2, which is greater than 0.
                    CantidadVal = Math.Round(-cantidad, 8)
                    If CantidadVal > 0 Then
                        If documento.CurTipoDocto.ValStockN Then
                            MsgBox(nmensaje & ControlChars.CrLf & "No puede" & IIf(AnulaDocto, " anular ", " eliminar ") & IIf(AnulaDocto Or EliminaDocto, "el documento", "la linea"), MsgBoxStyle.Critical, NombreAPP)
                            Return False
                        End If

                        If (MsgBox(nmensaje & ControlChars.CrLf & "¿ realmente desea " & IIf(AnulaDocto, "anular ", "eliminar ") & IIf(AnulaDocto Or EliminaDocto, "el documento", "la linea") & " ? ", MsgBoxStyle.Information + MsgBoxStyle.YesNo, NombreAPP) = MsgBoxResult.No) Then
                            Return False
                        End If
                        ' Confirming returns True at once, so the remaining items are not checked.
                        Return True
                    End If
                    ' This sets the function's return value, which the Exit Function in the
                    ' projected check will then return instead of False.
                    Check_Stocks = True
                Else
                    bErrStockReal = False
                    If documento.CurTipoDocto.advstockminimo Then
                        ' Example: bodega 20, cantidad 15 and stockminimo 8 give stockini 5 and
                        ' stockinip 3. Because 5 is below 8, the line is flagged as below the
                        ' minimum.
                        stockini = Math.Round(item.bodega() - item.cantidad(), 8)
                        stockinip = CDbl(item.stockminimo - stockini)
                        If stockini < item.stockminimo Then
                            bErrStockReal = True
                        End If
                    End If

                    'si hay negativo
                    If CantidadVal > 0 Then
                        bResp = False
                        ' The value -1 records that a real shortfall was reported, so this item
                        ' skips the projected check below.
                        stoAntP = -1
                        ' When future stock was the limiting amount, today's date is passed in
                        ' place of the line's date.
                        If Not Check_Stocks_GetMsg(documento, CantidadVal, item.key(), item.unidad(), IIf(bEsProdFuturo, Format(ParamG.Sysdate, "short date"), item.fecha()), item.linea(), True, bEsProdFuturo, IsUpdate, bErrStockReal, stockinip) Then
                            ' If Check_Stocks_GetMsg rejects the line, the cash register's PStockN
                            ' setting decides whether the user may continue with negative
                            ' balances.
                            If CurCajaPOS.PStockN Then
                                If (MsgBox("Se generarán saldos negativos, esto puede ocasionar inconsistencia en los datos" & ControlChars.CrLf & "¿ desea continuar ? ", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.No) Then
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        End If
                    ElseIf bErrStockReal Then
                        MsgBox("Cantidad bajo stock mínimo " & CStr(stockinip) & " productos en línea " & item.linea() & "", MsgBoxStyle.Information, NombreAPP)
                    End If
                End If
            End If
            If stoAntP <> -1 Then
                ' Projected stock uses the same smaller-of-two rule as real stock. It runs
                ' whenever no real shortfall was flagged, and stoAntP is 0 at that point.
                If item.stockp <= item.stockpFuturo Then
                    cantidad = item.stockp
                    bEsProdFuturop = False
                Else
                    cantidad = item.stockpfuturo
                    bEsProdFuturop = True
                End If
                CantidadVal = Math.Round(item.cantidad() - cantidad, 8)

                If CantidadVal > stoAntP Then
                    bResp = False
                    stoAntP = CantidadVal
                    If Not Check_Stocks_GetMsg(documento, CantidadVal, item.key(), item.unidad(), item.fecha(), item.linea(), False, bEsProdFuturop, IsUpdate, False, 0) Then
                        ' Exit Function returns False, unless the elimina branch has already set
                        ' the return value to True.
                        Exit Function
                    End If
                End If
            End If

        Next
        ' bResp is cleared by any real or projected shortfall, so the message appears only when
        ' every item passed.
        If Not IsUpdate And bResp Then
            MsgBox("Existe stock suficiente para los productos", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, NombreAPP)
        End If
        Return True


    End Function

End Class
End Namespace
