' Builds installment payment rows for a sales document and spreads its outstanding balance across
' them. Details2Append appends one payment object per installment to the caller's collection,
' copying codes, accounts and currency from the chosen payment condition. It then hands the new
' rows to CalculaMontoPendiente and CalculaFechaVCto, starting just after the rows that were
' already there. Both balance methods start from the document total and deduct payments held in
' the other payment collections and in rows not being recalculated. They split what is left evenly
' and push the rounding remainder onto the first recalculated row.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.data.SqlClient
Imports ElvavelGeneral
Imports brimeMex.brimeMex

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements Idocumento, IVigencia

    ''' <summary>
    ''' Returns True once rows are appended. When the document type's Tipopago is "N" it exits with
    ''' the default False and adds nothing. NroCuotas is ByRef, so a caller passing 0, or a
    ''' condition whose NroCuotas is 0, gets it back as 1.
    ''' </summary>
    Public Function Details2Append(ByRef colPago As Collection, ByVal Tipo As String, ByVal CondpagoSel As elvavelCondpagoventas, ByVal condpago As String, ByRef NroCuotas As Integer) As Boolean
        Dim Monto As Double
        Dim DePago As elvavelDocumentoP
        Dim j As Integer
        Dim ind As Integer
        Dim i As Integer

        If CurTipoDocto.Tipopago = "N" Then Exit Function
        ' Count before appending. i + 1 is the index of the first new row, so earlier rows are
        ' treated as already paid when amounts are split.
        i = colPago.Count
        If CondpagoSel.NroCuotas = 0 Or NroCuotas < 1 Then NroCuotas = 1

        For j = 1 To NroCuotas
            DePago = New elvavelDocumentoP
            DePago.BNuevo = True
            DePago.ConexionGL = Me.ConexionGL
            DePago.Paramg = ParamG
            DePago.Documento = Me
            DePago.TabPago_Idx = ind
            DePago.CodigoPago = CondpagoSel.Codigo
            DePago.TabPago_TipoDoctoPago = CondpagoSel.TipoDoctoPago
            DePago.TabPago_CuentaDeclaracion = CondpagoSel.CuentaDeclaracion
            DePago.TabPago_CuentaPago = CondpagoSel.CuentaPago
            DePago.CkeckCredito = CondpagoSel.credito
            ' An empty TipoDoctoPago marks both the document and each row with "S", whatever
            ' condition text is passed. Otherwise only the document becomes "T", and the row keeps
            ' its initial Tipopago.
            If CondpagoSel.TipoDoctoPago = "" Then
                If condpago = "CONTADO" Then
                    DePago.Tipopago = "S"
                Else
                    DePago.Tipopago = "S"
                End If
                Me.Tipopago = "S"
            Else
                Me.Tipopago = "T"
            End If

            'Ajusta la moneda de pago del tipo de pago
            If CondpagoSel.Moneda <> "" And CondpagoSel.Moneda <> Me.Moneda Then
                DePago.MonedaPago = CondpagoSel.Moneda
                ' Paridadpago is set only when Setea_MonedaPago returns True; otherwise it keeps
                ' the value elvavelDocumentoP starts with.
                If ParamG.Setea_MonedaPago(ParamComercial, DePago.MonedaPago, Me.Fecha, Monto) Then
                    DePago.Paridadpago = Monto
                End If
            Else
                ' With the same currency, or none set on the condition, the row pays in the
                ' document currency at the document's parity. CalculaMontoPendiente then copies
                ' MontoIngreso straight into MontoPago.
                DePago.MonedaPago = Me.Moneda
                DePago.Paridadpago = Me.Paridad
            End If


            colPago.Add(DePago)
        Next

        Me.DrCondPago = CondpagoSel.Porc
        ' Passing NroCuotas as the divisor and i + 1 as Linea splits the balance only over the
        ' rows just added.
        CalculaMontoPendiente(colPago, Tipo, NroCuotas, i + 1, True, True)
        CalculaFechaVCto(colPago, Tipo, NroCuotas, CondpagoSel, i + 1, True, True)
        Return True
    End Function

    ''' <summary>
    ''' Always returns False, since no value is ever assigned to the result. Cuotas is only the
    ''' divisor: every row from Linea to the end of ColP receives the share. If more rows follow
    ''' than Cuotas, the remainder goes negative and is taken from row Linea. When pMonto is False
    ''' nothing changes.
    ''' </summary>
    Public Function CalculaMontoPendiente(ByRef ColP As Collection, ByVal Tipo As String, ByVal Cuotas As Integer _
    , Optional ByVal Linea As Integer = 1, Optional ByVal pMonto As Boolean = True, Optional ByVal pFechaVcto As Boolean = True) As Boolean

        Dim iCnt As Integer
        Dim Monto As Double
        Dim montoP As Double
        ' Zero installments means all rows from Linea onward; for example, 5 rows and Linea 3 give
        ' 3.
        If Cuotas = 0 Then Cuotas = ColP.Count - Linea + 1
        If pMonto Then
            Monto = Me.calc.total
            ' CHEQUE deducts PagosT and PagosE, TARJETA deducts Pagos and PagosE, and EFECTIVO
            ' deducts Pagos and PagosT. Any other Tipo deducts none of them. The balance is
            ' clamped at zero after every subtraction, so overpayments never make it negative.
            If Tipo = "CHEQUE" Then
                For iCnt = 1 To PagosT.Count
                    Monto = Monto - PagosT(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
                For iCnt = 1 To PagosE.Count
                    Monto = Monto - PagosE(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
            End If
            If Tipo = "TARJETA" Then
                For iCnt = 1 To Pagos.Count
                    Monto = Monto - Pagos(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
                For iCnt = 1 To PagosE.Count
                    Monto = Monto - PagosE(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
            End If
            If Tipo = "EFECTIVO" Then
                For iCnt = 1 To Pagos.Count
                    Monto = Monto - Pagos(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
                For iCnt = 1 To PagosT.Count
                    Monto = Monto - PagosT(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
            End If
            ' Rows before Linea count as settled and reduce the balance. The items are read
            ' late-bound, which Option Strict Off allows.
            For iCnt = 1 To Linea - 1
                Monto = Monto - ColP(iCnt).MontoIngreso
                If Monto < 0 Then Monto = 0
            Next
            If Monto < 0 Then Monto = 0
            ' The share is rounded to the currency's decimals. With 100 over 3 at 2 decimals the
            ' share is 33.33, and a 0.01 remainder is left for row Linea.
            montoP = FuncGeneral.RoundB(Monto / Cuotas, ParamG.DecimalesMoneda)
            ' If rounding up makes the shares overshoot the balance by more than one share, the
            ' share is truncated instead. For example, 0.15 over 20 is 0.0075; if RoundB yields
            ' 0.01, the shares total 0.20, which is 0.05 over. The share then drops to 0.00, and
            ' row Linea takes all 0.15.
            If Monto > 0 And ((montoP * Cuotas) - Monto) > montoP Then
                montoP = Int(Monto / Cuotas * (10 ^ ParamG.DecimalesMoneda)) / (10 ^ ParamG.DecimalesMoneda)
            End If
            For iCnt = Linea To ColP.Count
                ColP(iCnt).MontoIngreso = montoP
                If ColP(iCnt).MonedaPago <> Me.Moneda Then
                    ' Foreign-currency rows are converted by multiplying by the document parity
                    ' and dividing by the row's parity, using 1 when the row parity is 0.
                    ColP(iCnt).MontoPago = FuncGeneral.RoundB(((montoP * Me.Paridad) / IIf(ColP(iCnt).Paridadpago = 0, 1, ColP(iCnt).Paridadpago)), ParamG.DecimalesPago)
                Else
                    ColP(iCnt).MontoPago = montoP
                End If

                Monto = Monto - montoP
            Next
            ' The leftover from rounding, positive or negative, is added to row Linea, so the
            ' rows' MontoIngreso values sum to the balance.
            If Monto <> 0 Then ColP(Linea).MontoIngreso = FuncGeneral.RoundB(ColP(Linea).MontoIngreso + Monto, ParamG.DecimalesMoneda)
            If Monto <> 0 Then
                If ColP(Linea).MonedaPago <> Me.Moneda Then
                    ' Only the converted remainder is added here, so MontoPago stays consistent
                    ' with the share that was already converted in the loop.
                    montoP = FuncGeneral.RoundB(((Monto * Me.Paridad) / IIf(ColP(Linea).Paridadpago = 0, 1, ColP(Linea).Paridadpago)), ParamG.DecimalesPago)
                    ColP(Linea).MontoPago = FuncGeneral.RoundB(ColP(Linea).MontoPago + montoP, ParamG.DecimalesPago)
                Else
                    ColP(Linea).MontoPago = ColP(Linea).MontoIngreso
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Variant that recalculates only the window from Linea to Linea + Cuotas - 1. Every row
    ''' outside it, before or after, is deducted from the balance, and only rows inside receive the
    ''' share. It also always returns False.
    ''' </summary>
    Public Function CalculaMontoPendienteR(ByRef ColP As Collection, ByVal Tipo As String, ByVal Cuotas As Integer _
    , Optional ByVal Linea As Integer = 1, Optional ByVal pMonto As Boolean = True, Optional ByVal pFechaVcto As Boolean = True) As Boolean

        Dim iCnt As Integer
        Dim Monto As Double
        Dim montoP As Double
        If Cuotas = 0 Then Cuotas = ColP.Count - Linea + 1
        If pMonto Then
            Monto = Me.calc.total
            If Tipo = "CHEQUE" Then
                For iCnt = 1 To PagosT.Count
                    Monto = Monto - PagosT(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
                For iCnt = 1 To PagosE.Count
                    Monto = Monto - PagosE(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
            End If
            If Tipo = "TARJETA" Then
                For iCnt = 1 To Pagos.Count
                    Monto = Monto - Pagos(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
                For iCnt = 1 To PagosE.Count
                    Monto = Monto - PagosE(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
            End If
            If Tipo = "EFECTIVO" Then
                For iCnt = 1 To Pagos.Count
                    Monto = Monto - Pagos(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
                For iCnt = 1 To PagosT.Count
                    Monto = Monto - PagosT(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                Next
            End If
            For iCnt = 1 To ColP.Count
                ' The empty Then branch skips the window rows, so only rows outside the window
                ' reduce the balance.
                If iCnt >= Linea And iCnt <= Linea + (Cuotas - 1) Then
                Else
                    Monto = Monto - ColP(iCnt).MontoIngreso
                    If Monto < 0 Then Monto = 0
                End If
            Next

            If Monto < 0 Then Monto = 0
            montoP = FuncGeneral.RoundB(Monto / Cuotas, ParamG.DecimalesMoneda)
            If Monto > 0 And ((montoP * Cuotas) - Monto) > montoP Then
                montoP = Int(Monto / Cuotas * (10 ^ ParamG.DecimalesMoneda)) / (10 ^ ParamG.DecimalesMoneda)
            End If
            For iCnt = 1 To ColP.Count
                If iCnt >= Linea And iCnt <= Linea + (Cuotas - 1) Then
                    ColP(iCnt).MontoIngreso = montoP
                    If ColP(iCnt).MonedaPago <> Me.Moneda Then
                        ColP(iCnt).MontoPago = FuncGeneral.RoundB(((montoP * Me.Paridad) / IIf(ColP(iCnt).Paridadpago = 0, 1, ColP(iCnt).Paridadpago)), ParamG.DecimalesPago)
                    Else
                        ColP(iCnt).MontoPago = montoP
                    End If
                    Monto = Monto - montoP
                End If
            Next
            ' The rounding remainder lands on row Linea, the first row of the window, matching
            ' CalculaMontoPendiente.
            If Monto <> 0 Then ColP(Linea).MontoIngreso = FuncGeneral.RoundB(ColP(Linea).MontoIngreso + Monto, ParamG.DecimalesMoneda)
            If Monto <> 0 Then
                If ColP(Linea).MonedaPago <> Me.Moneda Then
                    montoP = FuncGeneral.RoundB(((Monto * Me.Paridad) / IIf(ColP(Linea).Paridadpago = 0, 1, ColP(Linea).Paridadpago)), ParamG.DecimalesPago)
                    ColP(Linea).MontoPago = FuncGeneral.RoundB(ColP(Linea).MontoPago + montoP, ParamG.DecimalesPago)
                Else
                    ColP(Linea).MontoPago = ColP(Linea).MontoIngreso
                End If
            End If
        End If
    End Function


End Class
End Namespace
