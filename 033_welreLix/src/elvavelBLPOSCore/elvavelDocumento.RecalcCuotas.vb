' Splits a document's total into installment payments, schedules their due dates, reads keys from
' a key string, removes detail lines, and looks up previous documents. Details2Recalc spreads
' calc.total over Pagos from a given line onward, converting each share to the payment's currency.
' It then walks the same lines to set due dates, using the payment condition found for each line,
' and BuscarFecha to move the start date to a chosen day of the month. SetKeyByString reads
' semicolon-separated "Key=value" pairs through ObtenerValorString. DetailsRemove checks with
' DetailsAllowRemove first, then removes product lines and keeps lines not flagged bnuevo in
' DeletedProductos.
Option Compare Text
Imports ElvavelGeneral
Imports zennoTec
Imports brimeMex.brimeMex
Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento : Implements Idocumento, IVigencia

    Public Function Details2Recalc(ByVal CondPagoSel As elvavelCondpagoventas, Optional ByVal Linea As Integer = 1, Optional ByVal pMonto As Boolean = True, Optional ByVal pFechaVcto As Boolean = True) As Boolean
        Dim swFinMes As Boolean 'este se activa si se da la opción de vencimientos a partir de fin de mes.
        Dim lFechaVctoTmp As Date
        Dim DiaCuota As Integer
        Dim i As Integer
        Dim monto As Double
        Dim vad As Double
        Dim RestoPago As Double
        Dim swDiferido As Boolean
        Dim NumPagos As Integer
        Dim x As Integer
        ' Linea values of zero or less are treated as the first payment.
        If Linea <= 0 Then Linea = 1
        i = 0
        If pMonto Then
            vad = calc.total
            ' Clamping at zero means earlier payments larger than the total leave nothing to
            ' spread, so later lines get 0.
            For x = 1 To Linea - 1 Step 1
                vad = vad - Pagos.Item(x).MontoIngreso
                If vad < 0 Then vad = 0
            Next
            If vad < 0 Then vad = 0
            monto = FuncGeneral.RoundB(vad / (Pagos.Count - Linea + 1), 0)
            ' If rounding up overshoots the total by more than a whole share, the share is
            ' truncated instead of rounded.
            If vad > 0 And Monto * (Pagos.Count - Linea + 1) - vad > monto Then Monto = Int(vad / (Pagos.Count - Linea + 1) * 1) / 1

            For x = Linea To Pagos.Count
                Pagos(x).MontoIngreso = monto
                If Pagos(x).MonedaPago <> Moneda Then
                    ' Foreign-currency amount is monto * Paridad / Paridadpago, with a zero
                    ' payment parity treated as 1; for example 100 * 2 / 4 gives 50.
                    Pagos(x).MontoPago = FuncGeneral.RoundB(monto * Paridad / IIf(Pagos(x).Paridadpago = 0, 1, Pagos(x).Paridadpago), 0)
                Else
                    Pagos(x).MontoPago = monto
                End If
                vad = vad - monto
            Next
            ' The rounding remainder, which may be negative, is added to the first recalculated
            ' line only.
            If vad <> 0 Then
                Pagos(Linea).MontoIngreso = FuncGeneral.RoundB(Pagos(Linea).MontoIngreso + vad, 0)
            End If
            If vad <> 0 Then
                If Pagos(Linea).MonedaPago <> Moneda Then
                    ' The remainder is converted separately and added to MontoPago, so MontoPago
                    ' is not recomputed from the new MontoIngreso.
                    RestoPago = FuncGeneral.RoundB((vad * Paridad) / IIf(Pagos(Linea).Paridadpago = 0, 1, Pagos(Linea).Paridadpago), 0)
                    Pagos(Linea).MontoPago = FuncGeneral.RoundB(Pagos(Linea).MontoPago + RestoPago, 0)
                Else
                    Pagos(Linea).MontoPago = Pagos(Linea).MontoIngreso
                End If
            End If
        End If
        If pFechaVcto Then
            ' The start is the previous line's due date only when recalculating from a later line
            ' and FechaVctoDocto dating is off; otherwise the Date stays at its default minimum
            ' and the next line lifts it to the document date.
            If Linea > 1 And Not ParamG.FechaDoctoCP Then lFechaVctoTmp = Pagos(Linea - 1).FechaVcto
            If lFechaVctoTmp < Fecha Then lFechaVctoTmp = Fecha
            ' DiaCuota comes from the condition passed in and stays fixed for the loop, even
            ' though CondPagoSel is reassigned per line below.
            DiaCuota = CondPagoSel.DiaCuota
            If DiaCuota <> 0 Then
                lFechaVctoTmp = BuscarFecha(lFechaVctoTmp, DiaCuota)
            End If
            swDiferido = False
            For x = Linea To Pagos.Count
                NumPagos = Pagos(x).TabPago_Idx
                ' Each line's own payment code selects its condition from the sales or purchases
                ' table, depending on the document type's sistema.
                If CurTipoDocto.sistema = "VENTAS" Then
                    CondPagoSel = ParamG.CondPagoVentas(Pagos(x).codigopago)
                Else
                    CondPagoSel = ParamG.CondPagoCompras(Pagos(x).codigopago)
                End If
                ' With a day interval, 31 means one calendar month; the first recalculated line
                ' keeps the start date unless a deferral applies.
                If CondPagoSel.DiasCuota <> 0 Then
                    ' swDiferido limits the deferral offset to the first line that qualifies in
                    ' this recalculation.
                    If CondPagoSel.Diferido <> 0 And Not swDiferido Then 'hay porcentaje de diferido
                        If CondPagoSel.Diferido <> 31 Then
                            lFechaVctoTmp = DateAdd("d", CondPagoSel.Diferido, lFechaVctoTmp)
                        Else
                            lFechaVctoTmp = DateAdd("m", 1, lFechaVctoTmp)
                        End If
                        swDiferido = True  ' si tiene diferido  solo ese tendra diferido
                    Else
                        If x <> Linea Then
                            If CondPagoSel.DiasCuota <> 31 Then
                                lFechaVctoTmp = DateAdd("d", Val(CondPagoSel.DiasCuota), lFechaVctoTmp)
                            Else
                                lFechaVctoTmp = DateAdd("m", 1, lFechaVctoTmp)
                            End If
                        End If
                    End If
                Else
                    ' Without a day interval, deferral applies only when the condition has no
                    ' installment count.
                    If CondPagoSel.Diferido <> 0 And Not swDiferido And CondPagoSel.NroCuotas = 0 Then 'hay porcentaje de diferido
                        If CondPagoSel.Diferido <> 31 Then
                            lFechaVctoTmp = DateAdd("d", CondPagoSel.Diferido, lFechaVctoTmp)
                        Else
                            lFechaVctoTmp = DateAdd("m", 1, lFechaVctoTmp)
                        End If
                        swDiferido = True  ' si tiene diferido  solo ese tendra diferido
                    Else
                        ' For a fixed day below 29 each line advances one month; a DiaCuota of 0
                        ' leaves the date unchanged, so those lines share it.
                        If DiaCuota < 29 Then
                            If DiaCuota > 0 Then
                                lFechaVctoTmp = DateAdd("m", 1, lFechaVctoTmp)
                            End If
                        Else
                            If swFinMes Then
                                If Day(lFechaVctoTmp) < DiaCuota Then
                                    lFechaVctoTmp = DateAdd("m", 1, lFechaVctoTmp)
                                    lFechaVctoTmp = DateAdd("d", DiaCuota - Day(lFechaVctoTmp), lFechaVctoTmp)
                                Else
                                    lFechaVctoTmp = DateAdd("m", 1, lFechaVctoTmp)
                                End If
                            Else
                                ' For days 29 to 31, a date on another day is shifted by the day
                                ' difference, which can cross into the next month: Feb 28 with
                                ' DiaCuota 30 becomes Mar 2.
                                If Day(lFechaVctoTmp) <> DiaCuota Then
                                    lFechaVctoTmp = DateAdd("d", DiaCuota - Day(lFechaVctoTmp), lFechaVctoTmp)
                                Else
                                    ' DateAdd clamps to the month's last day, so Jan 30 plus one
                                    ' month gives Feb 28 in a non-leap year; that is below 30, so
                                    ' one day is added, giving Mar 1.
                                    lFechaVctoTmp = DateAdd("m", 1, lFechaVctoTmp)
                                    If Day(lFechaVctoTmp) < DiaCuota Then lFechaVctoTmp = DateAdd("d", 1, lFechaVctoTmp)
                                End If
                            End If
                        End If
                    End If
                End If
                ' The payment's own due date and its document due date are always set to the same
                ' value.
                Pagos(x).FechaVcto = lFechaVctoTmp
                Pagos(x).FechaVctoDocto = lFechaVctoTmp
            Next
            ' A document due date still at 1/1/1900 takes the first payment's due date.
            If [FechaVcto] = CDate("01/01/1900") Then FechaVcto = Pagos(1).FechaVcto

        End If

        Return True
    End Function
    ''' <summary>
    ''' Builds a day/month/year string and converts it implicitly, so the result depends on a
    ''' day-first date culture. A DiaCuota longer than the month is clamped: 31 in a 30-day month
    ''' becomes 30, and 29 to 31 in February become 29 in leap years and 28 otherwise. The leap test
    ''' (Year - 1992) Mod 4 = 0 holds for every year divisible by 4.
    ''' </summary>
    Public Function BuscarFecha(ByVal fdesde As Date, ByVal DiaCuota As Integer) As Date
        Dim swAñoBis As Boolean
        swAñoBis = ((Year(fdesde) - 1992) Mod 4 = 0) ' años bisiesto
        Select Case Month(fdesde)
            Case 1, 3, 5, 7, 8, 10, 12
                ' Months of 31 days take DiaCuota as is.
                fdesde = DiaCuota & "/" & Month(fdesde) & "/" & Year(fdesde)
            Case 4, 6, 9, 11
                Select Case DiaCuota
                    Case 29, 30  ' = 29 O 30
                        fdesde = DiaCuota & "/" & Month(fdesde) & "/" & Year(fdesde)
                    Case 31
                        fdesde = DiaCuota - 1 & "/" & Month(fdesde) & "/" & Year(fdesde)
                    Case Else
                        fdesde = DiaCuota & "/" & Month(fdesde) & "/" & Year(fdesde)
                End Select

            Case 2
                Select Case DiaCuota
                    Case 29
                        If swAñoBis Then
                            fdesde = DiaCuota & "/" & Month(fdesde) & "/" & Year(fdesde)
                        Else
                            fdesde = DiaCuota - 1 & "/" & Month(fdesde) & "/" & Year(fdesde)
                        End If
                    Case 30
                        If swAñoBis Then
                            fdesde = DiaCuota - 1 & "/" & Month(fdesde) & "/" & Year(fdesde)
                        Else
                            fdesde = DiaCuota - 2 & "/" & Month(fdesde) & "/" & Year(fdesde)
                        End If
                    Case 31
                        If swAñoBis Then
                            fdesde = DiaCuota - 2 & "/" & Month(fdesde) & "/" & Year(fdesde)
                        Else
                            fdesde = DiaCuota - 3 & "/" & Month(fdesde) & "/" & Year(fdesde)
                        End If
                    Case Else
                        fdesde = DiaCuota & "/" & Month(fdesde) & "/" & Year(fdesde)
                End Select
        End Select
        Return fdesde
    End Function
    ''' <summary>
    ''' TipoDocto, Cliente and Numero are read in that order; when Cliente is empty and the document
    ''' type is not DoctoPropio, IdCtaCte is used as the account instead.
    ''' </summary>
    Public Function SetKeyByString(ByVal StrKeys As String) As Boolean
        TipoDocto = ObtenerValorString(StrKeys, "TipoDocto")
        ctacte = ObtenerValorString(StrKeys, "Cliente")
        If Len(ctacte) = 0 And Not CurTipoDocto.DoctoPropio Then ctacte = ObtenerValorString(StrKeys, "IdCtaCte")
        Numero = ObtenerValorString(StrKeys, "Numero")
        Return (True)
    End Function
    ''' <summary>
    ''' Prepending ";" lets the first key match and stops a key from matching the end of a longer
    ''' key name; matching ignores case. Example: "TipoDocto=FV;Numero=12" with key Numero finds the
    ''' match at 14, so n becomes 13 + 6 + 2 = 21; with no later ";", N2 is 23 and the result is
    ''' "12". A missing key returns "".
    ''' </summary>
    Public Function ObtenerValorString(ByVal StrKeys As String, ByVal Key As String) As String
        Dim n As Integer
        Dim N2 As Integer
        n = InStr(1, ";" & StrKeys, ";" & Key & "=", vbTextCompare) - 1
        If n < 0 Then
            Return ""
        End If
        n = n + Len(Key) + 2
        N2 = InStr(n, StrKeys, ";", vbTextCompare)
        If N2 = 0 Then
            N2 = Len(StrKeys) + 1
        End If
        ObtenerValorString = Mid(StrKeys, n, N2 - n)
    End Function
    ''' <summary>
    ''' Removal is skipped when the lock level is above 1, unless the lock is level 2 "DOCUMENTO
    ''' Emitido" with ModifE set, Vigencia "S" and centraliza not "S". Each removal shifts later
    ''' items up, so the same Index is removed nRows times; items not flagged bnuevo are kept in
    ''' delcol.
    ''' </summary>
    Public Function Details2Remove(ByVal Index As Integer, ByVal col As Collection, ByVal delcol As Collection, Optional ByVal nRows As Integer = 1) As Object
        Dim i As Integer
        If Lock_Level > 1 And Not (ModifE And Lock_Level = 2 And Lock_Info = "DOCUMENTO Emitido" And Vigencia = "S" And centraliza <> "S") Then
        Else
            For i = 1 To nRows
                If Not col.Item(Index).bnuevo Then delcol.Add(col.Item(Index))
                col.Remove(Index)
            Next
        End If
    End Function
    ''' <summary>
    ''' The permission check is skipped while swMensajeElStockN is set; each line's PostRemove runs
    ''' before it leaves the collection.
    ''' </summary>
    Public Function DetailsRemove(ByVal Index As Integer, Optional ByVal nRows As Integer = 1, Optional ByVal ForceOP1 As Boolean = False) As Boolean
        Dim i As Integer
        If Not swMensajeElStockN Then
            If Not DetailsAllowRemove(Index, nRows, True, (False), ForceOP1) Then Exit Function
        End If
        For i = 1 To nRows
            If Not Productos.Item(Index).bnuevo Then DeletedProductos.Add(Productos.Item(Index))
            Productos.Item(Index).PostRemove()
            Productos.Remove(Index)
        Next
        DetailsRemove = True
    End Function
    ''' <summary>
    ''' Returns False when the document is locked above level 1 or closed by user or system, when a
    ''' saved line has HavePost, or when the stock check fails. IsNotNull becomes True if any
    ''' checked line has SysProductosNull False. The line number appears in the message only when
    ''' more than one row is checked.
    ''' </summary>
    Public Function DetailsAllowRemove(ByVal Index As Long, Optional ByVal nRows As Integer = 1, Optional ByVal ShowMsg As Boolean = True, Optional ByRef IsNotNull As Boolean = False, Optional ByVal ForceOP1 As Boolean = False, Optional ByRef StockN As Boolean = False) As Boolean
        Dim Producto As elvavelDocumentoD
        Dim i As Integer
        Dim LinTN As String
        IsNotNull = False
        If Lock_Level > 1 Then
            Exit Function
        End If
        If Me.VigenciaLevel = VigenciaLevel_Case.VigenciaLevel_CloseUser Or Me.VigenciaLevel = VigenciaLevel_Case.VigenciaLevel_CloseSystem Then Exit Function
        For i = Index To Index + nRows - 1
            If nRows > 1 Then LinTN = Trim(i)
            Producto = Productos.Item(i)
            If Not Producto.bnuevo Then
                If Producto.HavePost Then
                    If ShowMsg Then MsgBox("No se puede eliminar línea" & LinTN & " porque está relacionada a otros documentos", vbExclamation, NombreAPP)
                    Exit Function
                End If
            End If

            If CurTipoDocto.FactorInventario = 1 And Not Me.BNuevo Then
                ' ProductoVS is set to this line's product just before Check_StocksIng runs for
                ' the document; this happens only for inventory-affecting types on documents that
                ' are not new.
                ProductoVS = Producto.producto
                If Not Check_StocksIng(Me, True, True) Then Exit Function
            End If
            If Not Producto.SysProductosNull Then IsNotNull = True

        Next
        DetailsAllowRemove = True
    End Function
    ''' <summary>
    ''' PreviosGet fills VecDoc using this document's TipoDocto, Correlativo and
    ''' TipoProductosPrevios together with the given type and number range; on failure a message is
    ''' shown and False is returned.
    ''' </summary>
    Public Function ConsultarDoctosPrevios(ByVal Documento As elvavelDocumento, ByRef VecDoc As Object, ByVal TipodoctoMarc As String, ByVal TipoProductoMarc As String, ByVal NumeroIni As String, ByVal NumeroFin As String, ByVal tresmeses As Boolean) As Boolean
        Dim dadoc As elvavelPOSDA_Documentos

        dadoc = New elvavelPOSDA_Documentos
        dadoc.Documento = Documento
        If Not dadoc.PreviosGet(VecDoc, TipoDocto, Correlativo, TipodoctoMarc, TipoProductosPrevios, NumeroIni, NumeroFin, tresmeses) Then
            MsgBox("No existen documentos Previos", MsgBoxStyle.Information, "Ingreso de movimientos de venta")
            Return (False)
        End If

        Return (True)
    End Function

    ''' <summary>
    ''' Delegates to LoadTipoProductosPrevios on the given document's ConexionGL.
    ''' </summary>
    Public Function BuscarTipoProductoPrevios(ByVal Documento As elvavelDocumento, ByVal TipodoctoJ As String) As String
        Dim da As zennoTec.elvavelPOSDA_Documentos


        da = New zennoTec.elvavelPOSDA_Documentos
        da.Documento = Documento
        Return da.LoadTipoProductosPrevios(Documento.ConexionGL, TipodoctoJ)

    End Function
End Class
End Namespace
