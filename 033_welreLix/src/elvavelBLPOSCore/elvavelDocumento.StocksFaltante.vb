' Checks whether the document's quantities, including virtual kit components, are covered by real
' and projected stock, and builds the shortage message. Check_StocksKitIng has Get_StocksIng fill
' one collection of two-dimensional arrays, first with each virtual kit's components and then with
' the document's own products. It then compares requested quantity with the smaller of two stock
' figures in each array column. A shortage goes to Check_Stocks_GetMsg for products found in the
' document and to Check_Stocks_KitGetMsg otherwise; both write MsgErrorInt, and a False return
' ends the check.
Option Compare Text

Imports System.Math
Imports brimeMex.brimeMex
Imports ElvavelGeneral.General
Imports ElvavelGeneral.General.ProcCE
Imports elvavelBLComercial.flxblComercial
Imports elvavelBLComercialSpec.elvavelBlcomercialSpec
Imports elvavelBLComercial.flxblComercial.elvavelBLComercialFx
Imports welreLix.elvavelBLPOSCore.elvavelPOSBLFX
Imports welreLix.elvavelBLPOSCore.elvavelPOSBLFxTipos
Imports zennoTec
Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento, brimeMex.brimeMex.IVigencia

    ''' <summary>
    ''' Returns True when nothing is short, or when shortages exist but SysAllowStockP is set; any
    ''' early exit leaves the default False. ProductoK only names the kit in kit messages.
    ''' </summary>
    Public Function Check_StocksKitIng(ByVal IsUpdate As Boolean, Optional ByVal ProductoK As String = "") As Boolean
        Dim pdoc1 As elvavelDocumentoD
        Dim Lineas As Integer
        Dim xi As Integer
        Dim Lineax As Integer
        Dim ustock As Double
        Dim IsReal As Boolean
        Dim IsFuturo As Boolean
        Dim SwOk As Boolean = True
        Dim Cest As Boolean
        Dim xSwStockR As Boolean
        Dim Col As New Collection 'de arreglos
        Dim vKit As Boolean
        Dim UStockP As Double
        Dim CantFaltante As Double
        Dim UFila As Boolean
        Dim IStock As Object

        'Verifica Stock por los componentes --
        For Each pdoc1 In Me.Productos
            vKit = pdoc1.DefProd.Prod_KVirtual
            If vKit Then
                ' Kit arrays share the collection with product arrays and are checked first; a
                ' failed fill clears SysErrorRow and returns False.
                If Not Get_StocksIng(Me, Col, True, pdoc1.ProductosKit, Not IsUpdate) Then
                    SysErrorRow = 0
                    Exit Function
                End If
            End If
        Next

        If Not Get_StocksIng(Me, Col, False, Me.Productos, Not IsUpdate) Then
            SysErrorRow = 0
            Exit Function
        End If

        'la grilla es la serie tiempo
        Lineas = 0
        UFila = False
        For Each IStock In Col
            Lineas += 1
            ' UStockP is reset per array, not per column: -1 after a real shortage skips projected
            ' checks for the remaining columns, otherwise it holds the largest projected shortage
            ' reported so far.
            UStockP = 0
            ' UFila marks the last array so the kit message omits the prompt to continue
            ' verifying.
            If Lineas = Col.Count Then UFila = True
            ' Each column xi is one point of the time series; element (0,0) holds the product key.
            For xi = 0 To UBound(IStock, 2)
                '--primero si cantidad total es mayor 0=Stock Real --
                If CurTipoDocto.FactorInvProyectado = 0 Then
                    ' Real check, only when FactorInvProyectado is zero: Lineax picks the row with
                    ' the smaller real stock, the istock_stock row on a tie.
                    Lineax = IIf(IStock(elvavelDocumento.IStock_Case.istock_stock, xi) <= IStock(elvavelDocumento.IStock_Case.iStock_StockF, xi), _
                        elvavelDocumento.IStock_Case.istock_stock, elvavelDocumento.IStock_Case.iStock_StockF)
                    ' Rounding to 8 decimals keeps floating-point residue from counting as a
                    ' shortage; quantity 10 against stocks 7 and 9 gives 3.
                    ustock = Math.Round(IStock(elvavelDocumento.IStock_Case.istock_ctdad, xi) - _
                          IStock(Lineax, xi), 8)
                    'verifica stock sólo de productos de ventas
                    If ustock > 0 Then
                        SwOk = False
                        UStockP = -1
                        If Buscarproducto(IStock(0, 0)) Then
                            ' A column index of 3 flags the message as future and dates it with
                            ' ParamG.Sysdate. With IsReal True the builder returns False, so a
                            ' real shortage ends the check.
                            If Not Check_Stocks_GetMsg(Me, ustock, IStock(0, 0), IStock(elvavelDocumento.IStock_Case.iStock_Unidad, xi), _
                                   IIf(Lineax = 3, Format(ParamG.Sysdate, "short date"), IStock(elvavelDocumento.IStock_Case.iStock_Fecha, xi)), _
                                   IStock(elvavelDocumento.IStock_Case.istock_linea, xi), True, Lineax = 3, IsUpdate, Cest, CantFaltante) Then GoTo SaleSinFoco

                        Else
                            ' Keys matching no document line are kit components;
                            ' Check_Stocks_KitGetMsg always returns False, so any kit shortage
                            ' ends the check.
                            If Not Check_Stocks_KitGetMsg(ustock, IStock(0, 0), _
                               IStock(elvavelDocumento.IStock_Case.iStock_Unidad, xi), IStock(elvavelDocumento.IStock_Case.iStock_Fecha, xi), _
                                   IStock(elvavelDocumento.IStock_Case.istock_linea, xi), True, _
                                Lineax = 3, ProductoK, IsUpdate, UFila) Then GoTo SaleSinFoco
                        End If
                    End If
                End If

                '---- si pstock = 0 no existe verificacion de pstock
                If Not UStockP = -1 Then
                    ' Projected check, run regardless of FactorInvProyectado while no real
                    ' shortage was found in this array.
                    Lineax = IIf(IStock(elvavelDocumento.IStock_Case.istock_stockP, xi) <= IStock(elvavelDocumento.IStock_Case.iStock_StockPF, xi), _
                        elvavelDocumento.IStock_Case.istock_stockP, elvavelDocumento.IStock_Case.iStock_StockPF)
                    ustock = Math.Round(IStock(elvavelDocumento.IStock_Case.istock_ctdad, xi) - _
                          IStock(Lineax, xi), 8)
                    'verifica stock sólo de productos de ventas
                    If ustock > UStockP Then
                        ' Only a shortage larger than the largest already reported for this array
                        ' is reported: quantity 10 with projected stocks 6 and 8 gives 4, and a
                        ' later column short by 3 is passed over.
                        SwOk = False
                        UStockP = ustock
                        If Buscarproducto(IStock(0, 0)) Then
                            ' With IsReal False the builder returns True when SysAllowStockP is
                            ' set, so the loop continues.
                            If Not Check_Stocks_GetMsg(Me, ustock, IStock(0, 0), IStock(elvavelDocumento.IStock_Case.iStock_Unidad, xi), _
                                   IIf(Lineax = 3, Format(ParamG.Sysdate, "short date"), IStock(elvavelDocumento.IStock_Case.iStock_Fecha, xi)), _
                                   IStock(elvavelDocumento.IStock_Case.istock_linea, xi), False, Lineax = 3, IsUpdate, Cest, CantFaltante) Then GoTo SaleSinFoco
                        Else
                            If Not Check_Stocks_KitGetMsg(ustock, IStock(0, 0), _
                              IStock(elvavelDocumento.IStock_Case.iStock_Unidad, xi), IStock(elvavelDocumento.IStock_Case.iStock_Fecha, xi), _
                                  IStock(elvavelDocumento.IStock_Case.istock_linea, xi), False, Lineax = 3, ProductoK, IsUpdate, UFila) Then GoTo SaleSinFoco
                        End If
                    End If
                End If
            Next
        Next

        ' And binds tighter than Or, so this reads SwOk Or (Not SwOk And SysAllowStockP).
        If SwOk Or Not SwOk And SysAllowStockP Then  'cuando la aprobacion es pendiente
            Check_StocksKitIng = True
        End If
SaleSinFoco:
    End Function

    ''' <summary>
    ''' Text from the first comma on is dropped, so a key "P1,x" matches product P1, compared
    ''' case-insensitively under Option Compare Text.
    ''' </summary>
    Private Function Buscarproducto(ByVal prod As String) As Boolean
        Dim pdoc1 As elvavelDocumentoD
        Dim PosComa As Integer

        PosComa = InStr(prod, ",", CompareMethod.Text)
        If PosComa <> 0 Then
            prod = Mid(prod, 1, PosComa - 1)
        End If
        For Each pdoc1 In Me.Productos
            If prod = pdoc1.producto Then
                Return (True)
            End If
        Next
        Return (False)
    End Function

    ''' <summary>
    ''' Returns True only for a projected shortage while SysAllowStockP is set. The caller passes
    ''' Cest and CantFaltante as swminimo and CantMinimo.
    ''' </summary>
    Private Function Check_Stocks_GetMsg(ByVal documento As elvavelDocumento, ByVal pFaltante As Double, ByVal pProducto As String, ByVal pUnidad As String, ByVal pFecha As Date, ByVal pLineas As String, ByVal IsReal As Boolean, ByVal IsFuturo As Boolean, ByVal IsUpdate As Boolean, Optional ByVal swminimo As Boolean = False, Optional ByVal CantMinimo As Double = 0) As Boolean
        Dim Msgc As String = "Faltan $FALTANTE$ $UNIDAD$ del producto $PRODUCTO$\\Stock $REAL$ $FECHA$ en $LINEA$$BODEGA$"
        Dim swa As Boolean

        Msgc = Replace(Msgc, "$FALTANTE$", Format(pFaltante))
        Msgc = Replace(Msgc, "$UNIDAD$", pUnidad)
        Msgc = Replace(Msgc, "$PRODUCTO$", pProducto)
        Msgc = Replace(Msgc, "$REAL$", IIf(IsReal, "Real", "Proyectado"))
        Msgc = Replace(Msgc, "$FECHA$", IIf(IsFuturo, "Futuro", "") & " a la fecha " & Format(pFecha, "SHORT DATE"))
        ' Plural wording is used when the line list contains a comma.
        Msgc = Replace(Msgc, "$LINEA$", IIf(InStr(pLineas, ",", CompareMethod.Text) = 0, "línea ", "líneas ") & pLineas)
        ' Keys without "serie" get a warehouse label, others a series label, taken from the text
        ' after the first "=": "ABC=02" gives "02", and a key without "=" is used whole.
        If InStr(1, pProducto, "serie", CompareMethod.Text) = 0 And documento.CurTipoDocto.Bodega Then
            Msgc = Replace(Msgc, "$BODEGA$", IIf(documento.CurTipoDocto.Bodega, "\(para Bodega " & Mid(pProducto, InStr(1, pProducto, "=", CompareMethod.Text) + 1, Len(pProducto) - InStr(1, pProducto, "=", CompareMethod.Text)) & ")", ""))
        Else
            Msgc = Replace(Msgc, "$BODEGA$", IIf(documento.CurTipoDocto.Bodega, "\(para Serie= " & Mid(pProducto, InStr(1, pProducto, "=", CompareMethod.Text) + 1, Len(pProducto) - InStr(1, pProducto, "=", CompareMethod.Text)) & ")", ""))
        End If

        ' Each backslash becomes a line break, so the doubled one leaves a blank line; the replace
        ' is repeated after the minimum-stock text is appended.
        Msgc = Replace(Msgc, "\", vbNewLine)

        If swminimo Then Msgc = Msgc & "\Cantidad bajo stock mínimo " & CantMinimo & " "

        Msgc = Replace(Msgc, "\", vbNewLine)

        ' Real shortages, or any shortage when SysAllowStockP is off, set the message; otherwise
        ' swa marks the shortage as tolerable.
        If IsReal Or Not SysAllowStockP Then
            Me.MsgErrorInt = Msgc
        Else
            swa = True
        End If

        ' A nonzero shortage stores the message and bErrStockReal even when tolerable, so
        ' MsgErrorInt holds the text in both branches.
        Me.faltanteS = pFaltante
        If Not Me.faltanteS = 0 Then
            Me.MsgErrorInt = Msgc
            Me.bErrStockReal = IsReal
        End If

        Check_Stocks_GetMsg = swa
    End Function
    ''' <summary>
    ''' Builds the message for a short virtual kit component, naming the kit ProductoK.
    ''' </summary>
    Private Function Check_Stocks_KitGetMsg(ByVal pFaltante As Double, ByVal pProducto As String, ByVal pUnidad As String, ByVal pFecha As Date, ByVal pLineas As String, ByVal IsReal As Boolean, ByVal IsFuturo As Boolean, ByVal ProductoK As String, ByVal IsUpdate As Boolean, ByVal isUltimo As Boolean) As Boolean
        Dim Msgc As String = "Faltan $FALTANTE$ $UNIDAD$ del producto $PRODUCTO$ componentes del Kit Virtual $ProductoK$ \\Stock $REAL$ $FECHA$ en $LINEA$$BODEGA$"

        Msgc = Replace(Msgc, "$FALTANTE$", Format(pFaltante))
        Msgc = Replace(Msgc, "$UNIDAD$", pUnidad)
        Msgc = Replace(Msgc, "$PRODUCTO$", pProducto)
        Msgc = Replace(Msgc, "$ProductoK$", ProductoK)
        Msgc = Replace(Msgc, "$REAL$", IIf(IsReal, "Real", "Proyectado"))
        ' Unlike the product message, a future shortage shows no date.
        Msgc = Replace(Msgc, "$FECHA$", IIf(IsFuturo, "Futuro", "a la fecha " & Format(pFecha, "SHORT DATE")))
        Msgc = Replace(Msgc, "$LINEA$", IIf(InStr(pLineas, ",", CompareMethod.Text) = 0, "línea ", "líneas ") & pLineas)
        Msgc = Replace(Msgc, "$BODEGA$", IIf(CurTipoDocto.Bodega, "\(para Bodega " & Mid(pProducto, InStr(1, pProducto, "=", CompareMethod.Text) + 1, Len(pProducto) - InStr(1, pProducto, "=", CompareMethod.Text)) & ")", ""))
        Msgc = Replace(Msgc, "\", vbNewLine)

        ' Outside an update it asks whether to continue unless this is the last array; during an
        ' update it points to pending approval when the document type uses approval and Aprobacion
        ' is "S", or asks whether to save leaving projected stock short.
        If Not IsUpdate Then
            If Not isUltimo Then
                Msgc = Msgc & vbNewLine & vbNewLine & "¿ Desea continuar verificando ?"
            End If
            Me.MsgErrorInt = Msgc
        Else
            If IsReal Or Not SysAllowStockP Then
                If CurTipoDocto.Aprobacion And Aprobacion = "S" Then
                    Msgc = Msgc & vbNewLine & vbNewLine & "(podrá grabar el documento si cambia el estado de Aprobación a Pendiente)"
                End If
                Me.MsgErrorInt = Msgc
            Else
                Msgc = Msgc & vbNewLine & vbNewLine & "¿ Desea grabar dejando Stock Proyectado FALTANTE ?" + vbNewLine + vbNewLine + "(Si acepta afectará a pedidos ya comprometidos)"
                Me.MsgErrorInt = Msgc
            End If
        End If

        Check_Stocks_KitGetMsg = False
    End Function


End Class
End Namespace
