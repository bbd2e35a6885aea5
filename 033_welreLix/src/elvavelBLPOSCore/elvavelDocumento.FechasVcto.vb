Option Compare Text

Imports welreLix.elvavelBLComercial.elvavelBLTipoDoc
Imports welreLix.elvavelBLComercial.elvavelBLDebCred
Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento, brimeMex.brimeMex.IVigencia



#Region "IVigencia"
    ''' <summary>
    ''' Sets due dates for ColP from position Linea to its end, each date built on the one before.
    ''' Tipo, Cuotas and pMonto are not read here, and with pFechaVcto False nothing changes.
    ''' </summary>
    Public Function CalculaFechaVCto(ByRef ColP As Collection, ByVal Tipo As String, ByVal Cuotas As Integer, ByVal CondPagoSel As elvavelCondpagoventas, Optional ByVal Linea As Integer = 1, Optional ByVal pMonto As Boolean = True, Optional ByVal pFechaVcto As Boolean = True) As Boolean
        Dim dFechaVcto As Date
        Dim oDocP As elvavelDocumentoP
        Dim DiaCuota As Integer
        Dim ConDiferido As Boolean
        Dim EndFinalMes As Boolean
        If pFechaVcto Then
            ' For a later starting line the chain resumes from the previous line's due date; for
            ' Linea 1 the date stays at its zero default, which the next check lifts to Fecha.
            If Linea > 1 Then
                dFechaVcto = ColP(Linea - 1).FechaVcto
            End If
            ' No due date may fall before the document date Fecha.
            If dFechaVcto < Fecha Then
                dFechaVcto = Fecha
            End If
            DiaCuota = CondPagoSel.DiaCuota
            ' A fixed day of month is first applied through BuscarFecha before any installment
            ' steps.
            If DiaCuota <> 0 Then
                dFechaVcto = BuscarFecha(dFechaVcto, DiaCuota)
            End If
            ConDiferido = False
            ' The running date is shared across iterations, so each line's date depends on every
            ' earlier step in this loop.
            For i = Linea To ColP.Count
                ' Non-zero DiasCuota means a fixed spacing in days; a value of 31 is treated as
                ' one calendar month instead of 31 days.
                If CondPagoSel.DiasCuota <> 0 Then
                    ' The deferral is applied once, to the first line in the loop, and ConDiferido
                    ' stops it repeating. Example: Diferido 15, DiasCuota 30 and a start of 1
                    ' March give 16 March for line Linea, then 15 April for the next line.
                    If CondPagoSel.Diferido <> 0 And Not ConDiferido Then
                        'Se solicita inhibir esta validacion en el calculo de fechas vcto. 16/03/2006
                        If CondPagoSel.Diferido <> 31 Then
                            dFechaVcto = DateAdd("d", CondPagoSel.Diferido, dFechaVcto)
                        Else
                            dFechaVcto = DateAdd("m", 1, dFechaVcto)
                        End If
                        ConDiferido = True
                    Else
                        ' Without a deferral the first line keeps the start date and only later
                        ' lines advance by DiasCuota.
                        If i <> Linea Then
                            If CondPagoSel.DiasCuota <> 31 Then
                                dFechaVcto = DateAdd("d", Val(CondPagoSel.DiasCuota), dFechaVcto)
                            Else
                                dFechaVcto = DateAdd("m", 1, dFechaVcto)
                            End If
                        End If
                    End If
                Else
                    ' With no day spacing, the deferral only applies when the condition has
                    ' NroCuotas 0.
                    If CondPagoSel.Diferido <> 0 And Not ConDiferido And CondPagoSel.NroCuotas = 0 Then
                        'Se solicita inhibir esta validacion en el calculo de fechas vcto. 16/03/2006
                        If CondPagoSel.Diferido <> 31 Then
                            dFechaVcto = DateAdd("d", CondPagoSel.Diferido, dFechaVcto)
                        Else
                            dFechaVcto = DateAdd("m", 1, dFechaVcto)
                        End If
                        ConDiferido = True
                    Else
                        ' Days of month below 29 exist in every month, so one month is added per
                        ' line, including the first; DiaCuota 0 leaves every line on the same
                        ' date.
                        If DiaCuota < 29 Then
                            If DiaCuota > 0 Then dFechaVcto = DateAdd("m", 1, dFechaVcto)
                            '03/02/2006 Para cubrir fechas al final de cada mes independiente del mes
                        ElseIf EndFinalMes Then
                            If Day(dFechaVcto) < DiaCuota Then
                                dFechaVcto = DateAdd("m", 1, dFechaVcto)
                                dFechaVcto = DateAdd("d", DiaCuota - Day(dFechaVcto), dFechaVcto)
                            Else
                                dFechaVcto = DateAdd("m", 1, dFechaVcto)
                            End If
                        Else
                            ' For DiaCuota 29 to 31 the date is first moved onto that day by the
                            ' day difference. For example, 28 January with DiaCuota 30 moves 2
                            ' days to 30 January, and 31 January moves back one day.
                            If Day(dFechaVcto) <> DiaCuota Then
                                dFechaVcto = DateAdd("d", DiaCuota - Day(dFechaVcto), dFechaVcto)
                            Else
                                ' When the day already matches, a month is added. If that month is
                                ' too short, DateAdd clamps to its last day and one more day rolls
                                ' into the next month: 30 January plus one month gives 28 February
                                ' in a non-leap year, then 1 March.
                                dFechaVcto = DateAdd("m", 1, dFechaVcto)
                                If Day(dFechaVcto) < DiaCuota Then
                                    dFechaVcto = DateAdd("d", 1, dFechaVcto)
                                End If
                            End If
                        End If
                    End If
                End If
                ' The typed reference and the late-bound ColP(i) both receive the date, and
                ' FechaVctoDocto gets the same value.
                oDocP = ColP.Item(i)
                oDocP.Documento = Me
                oDocP.FechaVcto = dFechaVcto

                ColP(i).FechaVcto = oDocP.FechaVcto
                ColP(i).FechaVctoDocto = dFechaVcto
            Next
            If Me.FechaVcto = CDate("01/01/1900") Then
                Me.FechaVcto = CDate(ColP.Item(1).FechaVcto)
            End If

        End If
    End Function

    Public Function CalculaFechaVCtoP(ByRef ColP As Collection, ByVal Tipo As String, ByVal Cuotas As Integer, ByVal CondPagoSel As elvavelCondpagoventas, Optional ByVal Linea As Integer = 1, Optional ByVal pMonto As Boolean = True, Optional ByVal pFechaVcto As Boolean = True) As Boolean
        Dim dFechaVcto As Date
        Dim oDocP As elvavelDocumentoP
        Dim DiaCuota As Integer
        Dim ConDiferido As Boolean
        Dim EndFinalMes As Boolean
        If pFechaVcto Then

            If Linea > 1 Then

                dFechaVcto = ColP(Linea - 1).FechaVcto
            End If
            If dFechaVcto < Fecha Then dFechaVcto = Fecha

            DiaCuota = CondPagoSel.DiaCuota
            If DiaCuota <> 0 Then dFechaVcto = BuscarFecha(dFechaVcto, DiaCuota)

            ConDiferido = False
            For i = 1 To ColP.Count
                ' The loop visits every position, but this window test decides which lines advance
                ' the running date, so lines outside it neither change nor move the date.
                If i >= Linea And i <= Linea + (Cuotas - 1) Then
                    If CondPagoSel.DiasCuota <> 0 Then
                        If CondPagoSel.Diferido <> 0 And Not ConDiferido Then
                            'Se solicita inhibir esta validacion en el calculo de fechas vcto. 16/03/2006
                            If CondPagoSel.Diferido <> 31 Then
                                dFechaVcto = DateAdd("d", CondPagoSel.Diferido, dFechaVcto)
                            Else
                                dFechaVcto = DateAdd("m", 1, dFechaVcto)
                            End If
                            ConDiferido = True
                        ElseIf i <> Linea Then
                            If CondPagoSel.DiasCuota <> 31 Then
                                dFechaVcto = DateAdd("d", Val(CondPagoSel.DiasCuota), dFechaVcto)
                            Else
                                dFechaVcto = DateAdd("m", 1, dFechaVcto)
                            End If
                        End If
                    ElseIf CondPagoSel.Diferido <> 0 And Not ConDiferido And CondPagoSel.NroCuotas = 0 Then
                        'Se solicita inhibir esta validacion en el calculo de fechas vcto. 16/03/2006
                        If CondPagoSel.Diferido <> 31 Then
                            dFechaVcto = DateAdd("d", CondPagoSel.Diferido, dFechaVcto)
                        Else
                            dFechaVcto = DateAdd("m", 1, dFechaVcto)
                        End If
                        ConDiferido = True
                    Else
                        If DiaCuota < 29 Then
                            If DiaCuota > 0 Then dFechaVcto = DateAdd("m", 1, dFechaVcto)
                            '03/02/2006 Para cubrir fechas al final de cada mes independiente del mes
                        ElseIf EndFinalMes Then
                            If Day(dFechaVcto) < DiaCuota Then
                                dFechaVcto = DateAdd("m", 1, dFechaVcto)
                                dFechaVcto = DateAdd("d", DiaCuota - Day(dFechaVcto), dFechaVcto)
                            Else
                                dFechaVcto = DateAdd("m", 1, dFechaVcto)
                            End If
                        Else
                            If Day(dFechaVcto) <> DiaCuota Then
                                dFechaVcto = DateAdd("d", DiaCuota - Day(dFechaVcto), dFechaVcto)
                            Else
                                dFechaVcto = DateAdd("m", 1, dFechaVcto)
                                If Day(dFechaVcto) < DiaCuota Then
                                    dFechaVcto = DateAdd("d", 1, dFechaVcto)
                                End If
                            End If
                        End If
                    End If
                    oDocP = ColP.Item(i)
                    oDocP.Documento = Me
                    oDocP.FechaVcto = dFechaVcto

                    ColP(i).FechaVcto = oDocP.FechaVcto
                    ColP(i).FechaVctoDocto = dFechaVcto
                End If

            Next
            If Me.FechaVcto = CDate("01/01/1900") Then
                Me.FechaVcto = CDate(ColP.Item(1).FechaVcto)
            End If

        End If

    End Function

    ''' <summary>
    ''' Splits calc.total into equal shares over the Pagos, PagosT and PagosE lines and loads the
    ''' remainder onto line Linea of the first non-empty collection. Tipo, CondPagoSel and
    ''' pFechaVcto are not read.
    ''' </summary>
    Public Function CalculaMontoPendienteMenos(ByRef ColP As Collection, ByVal Tipo As String, ByVal Cuotas As Integer, ByVal CondPagoSel As elvavelCondpagoventas, Optional ByVal Linea As Integer = 1, Optional ByVal pMonto As Boolean = True, Optional ByVal pFechaVcto As Boolean = True) As Boolean


        Dim MontoPend As Double, MontoCalc As Double, j As Integer, MontoAlPrimero As Double
        Dim ColCapturada As Collection

        ' Cuotas 0 means one share per payment line across all three collections. A Cuotas value
        ' that differs from that line count still fixes the share size, and the residue step below
        ' absorbs the gap.
        If Cuotas = 0 Then Cuotas = Pagos.Count + PagosE.Count + PagosT.Count
        If pMonto Then
            MontoPend = calc.total
            ' A negative total is treated as zero, so every line gets 0.
            If MontoPend < 0 Then MontoPend = 0
            MontoCalc = FuncGeneral.roundb(MontoPend / Cuotas, 0)

            ' If the rounded share multiplied back overshoots the total by more than a whole
            ' share, the share is truncated to its integer part instead.
            If MontoPend > 0 And ((MontoCalc * Cuotas) - MontoPend) > MontoCalc Then
                MontoCalc = Int(MontoPend / Cuotas * 1.0) / 1.0
            End If

            For j = 1 To Pagos.Count
                Pagos(j).MontoIngreso = MontoCalc
                ' MontoIngreso stays in the document currency. For a payment in another currency,
                ' MontoPago converts via Paridad divided by the line's Paridadpago, with a zero
                ' Paridadpago read as 1.
                If Pagos(j).MonedaPago <> Moneda Then
                    Pagos(j).MontoPago = FuncGeneral.roundb((MontoCalc * Paridad) / IIf(Pagos(j).Paridadpago = 0, 1, Pagos(j).Paridadpago), 0)
                Else
                    Pagos(j).MontoPago = MontoCalc
                End If

                ' MontoPend ends as the total minus all shares handed out, which can be negative
                ' when shares were rounded up.
                MontoPend = MontoPend - MontoCalc
            Next j
            For j = 1 To PagosT.Count
                PagosT(j).MontoIngreso = MontoCalc
                If PagosT(j).MonedaPago <> Moneda Then
                    PagosT(j).MontoPago = FuncGeneral.roundb((MontoCalc * Paridad) / IIf(PagosT(j).Paridadpago = 0, 1, PagosT(j).Paridadpago), 0)
                Else
                    PagosT(j).MontoPago = MontoCalc
                End If

                MontoPend = MontoPend - MontoCalc
            Next j
            For j = 1 To PagosE.Count
                PagosE(j).MontoIngreso = MontoCalc
                If PagosE(j).MonedaPago <> Moneda Then
                    PagosE(j).MontoPago = FuncGeneral.roundb((MontoCalc * Paridad) / IIf(PagosE(j).Paridadpago = 0, 1, PagosE(j).Paridadpago), 0)
                Else
                    PagosE(j).MontoPago = MontoCalc
                End If

                MontoPend = MontoPend - MontoCalc
            Next j
            ' The residue goes to Pagos first, then PagosE, then PagosT, which is not the order
            ' the loops above filled them. Linea must be a valid index in the chosen collection.
            If Pagos.Count <> 0 Then
                ColCapturada = Pagos

            ElseIf PagosE.Count <> 0 Then
                ColCapturada = PagosE
            Else
                ColCapturada = PagosT

            End If
            ' Example: if the share for 100 over 3 lines comes out as 34, the loops leave -2, and
            ' line Linea ends with 32.
            If MontoPend <> 0 Then

                ColCapturada.Item(Linea).MontoIngreso = FuncGeneral.roundb(ColCapturada.Item(Linea).MontoIngreso + MontoPend, 0)
            End If
            If MontoPend <> 0 Then
                ' For a foreign currency only the converted residue is added to MontoPago, so the
                ' line's earlier conversion is kept. In the document currency, MontoPago simply
                ' mirrors the corrected MontoIngreso.
                If ColCapturada.Item(Linea).MonedaPago <> Moneda Then
                    MontoAlPrimero = FuncGeneral.roundb((MontoPend * Paridad) / IIf(ColCapturada.Item(Linea).Paridadpago = 0, 1, ColCapturada.Item(Linea).Paridadpago), 0)
                    ColCapturada.Item(Linea).MontoPago = FuncGeneral.roundb(ColCapturada.Item(Linea).MontoPago + MontoAlPrimero, 0)
                Else
                    ColCapturada.Item(Linea).MontoPago = ColCapturada.Item(Linea).MontoIngreso
                End If
            End If
        End If


    End Function
#End Region


    ''' <summary>
    ''' Adds MontoIngreso across all three payment collections, the same lines
    ''' CalculaMontoPendienteMenos fills, so it reads back what that split assigned.
    ''' </summary>
    Public Function ObtenerTotal() As Double
        Dim j As Integer
        Dim Total As Double = 0
        For j = 1 To Pagos.Count
            Total += Pagos.Item(j).MontoIngreso
        Next j
        For j = 1 To PagosT.Count
            Total += PagosT.Item(j).MontoIngreso
        Next j
        For j = 1 To PagosE.Count
            Total += PagosE.Item(j).MontoIngreso
        Next j
        Return Total
    End Function


End Class
End Namespace
