' Checks, before a document is saved, whether its lines can be supplied from available stock. Both
' functions first have a Get_Stocks helper fill a collection with stock data per product, and
' Check_StocksKit also adds the components of virtual kit products. Each requested quantity is
' then compared with the smaller of current and future stock: first normal stock, when the
' document type has no projected-inventory factor, then projected stock. Shortages are reported
' through Check_Stocks_GetMsg, and a False result from it stops the check. Check_StocksIng also
' handles deletions and minimum-stock warnings through message boxes.
Option Compare Text
Imports System.Data.SqlClient
Imports elvavelBLComercialCore
Imports zennoTec


Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento, brimeMex.brimeMex.IVigencia

#Region "Check Stock antes de actualizar "

    ''' <summary>
    ''' Returns True when there is no shortage, or when there is one and SysAllowStockP is set. Any
    ''' stop, such as a failed stock load or a refused message, leaves the default False. IsUpdate
    ''' goes negated to Get_Stocks and unchanged to Check_Stocks_GetMsg; ProductoK is not read here.
    ''' </summary>
    Function Check_StocksKit(IsUpdate As Boolean, Optional ByVal ProductoK As String = "") As Boolean
        Dim ProductoActualizaStock As Collection
        Dim CurProdData As Object
        Dim Cant, cantidad, CtrlCant As Double
        Dim UsaStockFuturo, NewoKITuSARIOFUTURO, StockP, OkStock As Boolean
        Dim O As elvavelDocumentoD
        Dim CtrlLineKit As Integer
        OkStock = True   ' Flag --> Si False significa que se detuvo porqué no hay stock para uno de los productos
        ' Y SysAllowStockP = False

        ProductoActualizaStock = New Collection
        ' Kit components are added first, flagged True, to the same collection the regular lines
        ' join next, so the loop below checks components and ordinary products alike.
        For Each O In Productos
            If O.DefProd.Prod_KVirtual Then
                If Not Get_Stocks(Me, ProductoActualizaStock, True, O.ProductosKit, Not IsUpdate) Then
                    ' Both load failures set SysErrorRow to 0 and return False.
                    SysErrorRow = 0
                    Exit Function
                End If
            End If
        Next


        If Not Get_Stocks(Me, ProductoActualizaStock, False, Productos, Not IsUpdate) Then
            SysErrorRow = 0
            Exit Function
        End If

        CtrlLineKit = 0
        StockP = False

        ' CtrlCant is reset for each entry; -1 marks a normal-stock shortage already reported,
        ' which skips the projected check for that entry.
        For Each CurProdData In ProductoActualizaStock
            CtrlLineKit = CtrlLineKit + 1

            CtrlCant = 0

            ' StockP is True only for the last entry and is passed as CInt(StockP), which in VB
            ' gives -1 for True and 0 otherwise.
            If CtrlLineKit = ProductoActualizaStock.Count Then StockP = True

            If CurTipoDocto.FactorInvProyectado = 0 Then
                '-- Stock Normal
                If CurProdData.stock <= CurProdData.stockFuturo Then
                    Cant = CurProdData.stock
                    UsaStockFuturo = False
                Else
                    UsaStockFuturo = True
                    Cant = CurProdData.stockfuturo
                End If

                ' Rounding to 8 decimals keeps floating-point residue from turning an exact fit
                ' into a tiny positive shortage.
                cantidad = System.Math.Round(CurProdData.cantidad - Cant, 8)

                If cantidad > 0 Then
                    ' Check Stocks_GetMsg --> Verifica si se producen stock negativos
                    OkStock = False
                    CtrlCant = -1
                    If Not Check_Stocks_GetMsg(Me, cantidad, CurProdData.key, CurProdData.unidad,
                                             IIf(UsaStockFuturo, Format(ParamG.Sysdate, "short date"), CurProdData.fecha),
                                             CurProdData.linea, True, UsaStockFuturo, IsUpdate, False, CInt(StockP)) Then
                        Exit Function
                    End If
                End If
            End If

                ' Runs unless the normal check already found a shortage, including when
                ' FactorInvProyectado is nonzero and the normal check was skipped.
                If CtrlCant <> -1 Then
                    '---Stock Proyectado
                    If CurProdData.stockp <= CurProdData.stockpFuturo Then
                        Cant = CurProdData.stockp
                        NewoKITuSARIOFUTURO = False
                    Else
                        Cant = CurProdData.stockpfuturo
                        NewoKITuSARIOFUTURO = True
                    End If

                    cantidad = System.Math.Round(CurProdData.cantidad - Cant, 8)

                    ' CtrlCant is 0 here, so any positive projected shortage is reported.
                    If cantidad > CtrlCant Then
                        OkStock = False
                        CtrlCant = cantidad
                        If Not Check_Stocks_GetMsg(Me, cantidad, CurProdData.key, CurProdData.unidad,
                                                  IIf(NewoKITuSARIOFUTURO, Format(ParamG.Sysdate, "short date"), CurProdData.fecha),
                                                  CurProdData.linea, False, NewoKITuSARIOFUTURO,
                                                  IsUpdate, False, CInt(StockP)) Then
                            Exit Function
                        End If
                    End If
                End If
        Next

        ' And binds tighter than Or, so this reads OkStock Or (Not OkStock And SysAllowStockP);
        ' otherwise the function falls through returning False.
        If OkStock Or Not OkStock And SysAllowStockP Then Return True
    End Function


    ''' <summary>
    ''' Each collection item is a two-dimensional array: its first index is an IStock_Case field,
    ''' its second a stock row j, and the product key sits at (0, 0). Returns False on a load
    ''' failure, a refused message or a blocked deletion.
    ''' </summary>
    Function Check_StocksIng(documento As elvavelDocumento, IsUpdate As Boolean, Optional ByVal elimina As Boolean = False) As Boolean
        Dim ProductoActualizaStock As Collection
        Dim CurProdData As Object
        ' Cant holds an IStock_Case index, not a quantity: it selects which array row supplies the
        ' stock being compared.
        Dim Cant As Integer
        Dim cantidad, stockminimou, stockMinimo, CtrlCant As Double
        Dim UsaStockFuturo, NewoKITuSARIOFUTURO, OkStock, stockMinimoFlag As Boolean


        Dim Msg As String

        ProductoActualizaStock = New Collection

        OkStock = True   ' Flag --> Si False significa que se detuvo porqué no hay stock para uno de los productos
        ' Y SysAllowStockP = False

        Msg = "Se generarán saldos negativos, esto puede ocasionar inconsistencia en los datos "
        If Not Get_StocksIng(documento, ProductoActualizaStock, False, Productos, Not IsUpdate) Then
            SysErrorRow = 0
            Exit Function
        End If

        For Each CurProdData In ProductoActualizaStock
            ' Reset per product, not per row, so after one row reports a normal shortage the
            ' projected check is skipped for that product's later rows, and after a projected
            ' shortage only a larger one is reported.
            CtrlCant = 0
            For j As Integer = 0 To UBound(CurProdData, 2)
                If CurTipoDocto.FactorInvProyectado = 0 Then
                    '-- Stock Normal
                    Cant = IIf(CurProdData(IStock_Case.istock_stock, j) <= CurProdData(IStock_Case.iStock_StockF, j), IStock_Case.istock_stock, IStock_Case.iStock_StockF)


                    cantidad = Math.Round(CurProdData(IStock_Case.istock_ctdad, j) - CurProdData(Cant, j), 8)

                    ' On deletion only the available stock matters: cantidad is its negation,
                    ' positive only when that stock is already negative.
                    If elimina Then
                        cantidad = Math.Round(-CurProdData(Cant, j), 8)
                        If cantidad > 0 Then
                            ' ValStockN forbids the operation outright; otherwise the user may
                            ' confirm, and Yes sets swMensajeElStockN and returns True at once
                            ' without checking remaining rows.
                            If CurTipoDocto.ValStockN Then
                                MsgBox(Msg & vbCrLf & "No puede" & IIf(AnulaDocto, " anular ", " eliminar ") & IIf(EliminaDocto Or AnulaDocto, "el documento", "la linea"), MsgBoxStyle.Critical, NombreAPP)
                                Return False
                            End If

                            If MsgBox(Msg & vbCrLf & "¿ realmente desea " & IIf(AnulaDocto, "anular ", "eliminar ") & IIf(EliminaDocto Or AnulaDocto, "el documento", "la linea") & " ? ", MsgBoxStyle.Information + MsgBoxStyle.YesNo, NombreAPP) = MsgBoxResult.No Then
                                Return False
                            Else
                                swMensajeElStockN = True
                                Return True
                            End If

                        Else
                            ' Sets the result without returning, so later rows are still checked.
                            Check_StocksIng = True
                        End If

                    Else

                        stockMinimoFlag = False
                        If CurTipoDocto.advstockminimo Then
                            ' stockminimou is what remains in the warehouse after this line, and
                            ' stockMinimo how far that falls short of the minimum; e.g. bodega 20,
                            ' ctdad 15, minimo 10 leaves 5, a gap of 5, flag set.
                            stockminimou = Math.Round(CurProdData(IStock_Case.iStock_Bodega, j) - CurProdData(IStock_Case.istock_ctdad, j), 8)

                            stockMinimo = CurProdData(IStock_Case.iStock_Minimo, j) - stockminimou
                            If stockminimou < CurProdData(IStock_Case.iStock_Minimo, j) Then
                                stockMinimoFlag = True
                            End If
                        End If


                        If cantidad > 0 Then
                            OkStock = False
                            CtrlCant = -1
                            If Not Check_Stocks_GetMsg(Me, cantidad, CurProdData(0, 0), CurProdData(IStock_Case.iStock_Unidad, j), IIf(Cant = 3, Format(ParamG.Sysdate, "short date"), CurProdData(IStock_Case.iStock_Fecha, j)), CurProdData(IStock_Case.istock_linea, j), True, Cant = 3, IsUpdate, stockMinimoFlag, stockMinimo) Then
                                ' When the message check fails, PStockN lets the user continue
                                ' despite negative balances; without it, or on No, the function
                                ' returns False.
                                If CurCajaPOS.PStockN Then
                                    If MsgBox("Se generarán saldos negativos, esto puede ocasionar inconsistencia en los datos" & vbCrLf & "¿ desea continuar ? ", MsgBoxStyle.Information + MsgBoxStyle.YesNo, NombreAPP) = MsgBoxResult.No Then
                                        Exit Function
                                    End If
                                Else
                                    Exit Function
                                End If

                            End If
                        Else
                            ' With enough stock the minimum-stock warning is shown here; on a
                            ' shortage the flag and gap go to Check_Stocks_GetMsg instead.
                            If stockMinimoFlag Then
                                MsgBox("Cantidad bajo stock mínimo " & CStr(stockMinimo) & " productos en línea " & CurProdData(IStock_Case.istock_linea, j) & "", MsgBoxStyle.Information)
                            End If
                        End If

                    End If

                End If

                If CtrlCant <> -1 Then

                    ' Runs whatever FactorInvProyectado is, unless a normal shortage was already
                    ' reported, and always passes the line date and no minimum-stock data.
                    Cant = IIf(CurProdData(IStock_Case.istock_stockP, j) <= CurProdData(IStock_Case.iStock_StockPF, j), IStock_Case.istock_stockP, IStock_Case.iStock_StockPF)

                    cantidad = Math.Round(CurProdData(IStock_Case.istock_ctdad, j) - CurProdData(Cant, j), 8)
                    If cantidad > CtrlCant Then
                        OkStock = False
                        CtrlCant = cantidad
                        If Not Check_Stocks_GetMsg(Me, cantidad, CurProdData(0, 0), CurProdData(IStock_Case.iStock_Unidad, j), CurProdData(IStock_Case.iStock_Fecha, j), CurProdData(IStock_Case.istock_linea, j), False, Cant = 5, IsUpdate, False, 0) Then
                            Exit Function
                        End If
                    End If
                End If
            Next

        Next
        ' The confirmation appears only on a non-update check with no shortage; True is returned
        ' even when the user accepted shortages.
        If Not IsUpdate And OkStock Then
            MsgBox("Existe stock suficiente para los productos", MsgBoxStyle.Information, NombreAPP)
        End If
        Return True

    End Function


#End Region


End Class
End Namespace
