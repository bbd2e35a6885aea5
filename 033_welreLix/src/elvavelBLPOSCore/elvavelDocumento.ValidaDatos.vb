' Validates a point-of-sale document before it is saved and fills in its derived totals.
' ValidaDatos runs its checks in a fixed order: period, warehouse, reference, account, and
' quantities against origin documents. It then calls ValidaDatosProductos for detail lines and
' ValidaDatosPago for payment lines, runs the calc engine and formula adjustments, and finishes
' with credit, virtual kit and stock checks. Most failures set MsgErrorInt or show a message box
' and return False at once. The two helpers renumber their lines and pass back net sums and a
' credit flag through ByRef arguments that ValidaDatos uses later. Option Compare Text makes every
' string comparison here case-insensitive.
Option Compare Text

Imports ElvavelGeneral.FuncionesGlobales.flex
Imports zennoTec.zennoTec

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento, brimeMex.brimeMex.IVigencia

    'Nombre Aplicacion

    Public Function ValidaDatos(ByVal documento As elvavelDocumento) As Boolean
        ' Filled by ValidaDatosFormulas and used near the end to override total when the two
        ' differ.
        Dim totales As Double
        Dim TotalOrigen As Collection 'Totales Asignados en documentos hijos
        Dim Netoasignado As Double
        Dim NetoNew As Double
        Dim LineaSaldo As Object
        Dim Swsolo1vez As Boolean
        ' Set by ValidaDatosPago: True when any payment line reports CkeckCredito, or when there
        ' are no payment lines at all.
        Dim SwCred As Boolean

        'Valida Período
        If documento.CurTipoDocto.FactorInventario <> 0 Then
            ' Only inventory-moving types are checked; a Fecha in March 2024 gives 202403, which
            ' must equal PeriodoLibro exactly.
            If (Year(Fecha) * 100 + Month(Fecha)) <> documento.PeriodoLibro Then
                MsgErrorInt = "Fecha debe corresponder al Período"
                ValidaDatos = False
                Exit Function
            End If
        End If

        If CurTipoDocto.Bodega Then
            If Bodega = "" Then
                MsgErrorInt = "No existe bodega para asignar."
                ValidaDatos = False
                Exit Function
            End If
        End If

        ' When the type takes no reference, any reference already typed in is wiped, so stale
        ' values are never saved.
        If CurTipoDocto.Referencia = "" Then
            RefTipoDocto = ""
            RefNumero = ""
            RefCorrelativo = 0
        Else
            If Not Valida_Referencia(RefTipoDocto, RefNumero, True, False) Then
                ValidaDatos = False
                Exit Function
            End If
        End If

        Dim DA As New zennoTec.elvavelPOSDA_Documentos
        ' The account is validated only when both the id and its type are filled; DA must be
        ' pointed at this document before ValidaCtaCte runs.
        If Not IdCtacte = "" And Not TipoCtaCte = "" Then
            DA.Documento = Me
            If Not DA.ValidaCtaCte("") Then
                ' StrConv with vbProperCase turns a type such as CLIENTE into Cliente for the
                ' message.
                MsgErrorInt = "Debe ingresar " & StrConv(TipoCtaCte, vbProperCase) & " válido."
                ValidaDatos = False
                Exit Function
            End If
        End If

        bErrStockReal = False
        ' Each row of TotalOrigen is read by position: 1 is the quantity available in the origin,
        ' 2 is the quantity assigned, 3 is the line list, 4 is the unit label, 5 marks virtual
        ' lines, 6 marks grouped lines, and 7 is the available quantity used when Save_Vigencia is
        ' "A" and Vigencia is "S".
        Call Get_SaldosOrigen(Me, TotalOrigen, False)
        For Each LineaSaldo In TotalOrigen
            'Valida Saldo no mayor a NO Origen
            If Not LineaSaldo(5) Then 'Saldo se asigna sólo para línea de detalle no virtual
                If Not LineaSaldo(6) Then
                    ' Example: 5 available and 7 assigned gives "Se asignaron 2 …"; a line list
                    ' such as "3,4" contains a comma, so the message uses the plural "líneas".
                    If LineaSaldo(1) < LineaSaldo(2) Then
                        Me.MsgErrorInt = "Se asignaron " & Format(LineaSaldo(2) - LineaSaldo(1), "") & " " & LineaSaldo(4) & " más que las disponibles en documento de origen en " & IIf(InStr(LineaSaldo(3), ",") = 0, "línea ", "líneas ") & LineaSaldo(3)
                        Return False
                    End If
                    If Save_Vigencia = "A" And Vigencia = "S" Then
                        If LineaSaldo(7) < LineaSaldo(2) Then
                            Me.MsgErrorInt = "Se asignaron " & Format(LineaSaldo(2) - LineaSaldo(7), "") & " " & LineaSaldo(4) & " más que las disponibles en documento de origen en " & IIf(InStr(LineaSaldo(3), ",") = 0, "línea ", "líneas ") & LineaSaldo(3)
                            Return False
                        End If
                    End If
                Else  'Si es agrupado no se permiten asignar más cantidades
                    ' For grouped lines the assigned amount must match the available amount
                    ' exactly, unless nothing was assigned (0), which is let through.
                    If LineaSaldo(1) <> LineaSaldo(2) And LineaSaldo(2) <> 0 Then
                        MsgErrorInt = "Al agrupar series se requiere que la cantidad sea la misma que la agrupada desde el documento precedente. "
                        Return False
                    End If
                End If
            End If
        Next


        ' NetoNew starts at 0 here because ValidaDatosProductos adds to it rather than resetting
        ' it.
        If Not ValidaDatosProductos(NetoNew, Swsolo1vez, Netoasignado) Then
            ValidaDatos = False
            Exit Function
        End If

        'Validar Cta.Cte y Pagos
        If Not ValidaDatosPago(SwCred, documento.CurTipoDocto.sistema) Then
            ValidaDatos = False
            Exit Function
        End If

        ' Subtotal in base currency is calc.Subtotal times Paridad; for example, 12.5 at parity
        ' 950 gives 11875. It is set here from the values calc already holds, then again after
        ' recalculation.
        Subtotal = Math.Round(calc.Subtotal * Paridad, ParamG.DecimalesMonedaBase)

        ' calc is wired to this document and to ParamG only if it has not been already, so an
        ' existing binding is kept.
        If calc.DBtable Is Nothing Then calc.DBtable = Me
        If calc.ParamGeneral Is Nothing Then calc.ParamGeneral = ParamG
        If Not calc.CalculateAll() Then
            ' A generic message is written only when calc did not point at a row; otherwise
            ' MsgErrorInt is left as it was.
            If calc.SysErrorRow <= 0 Then
                MsgErrorInt = "Error al calcular valores del documento"

            End If
            ValidaDatos = False
            Exit Function
        End If
        Subtotal = Math.Round(calc.Subtotal * Paridad, ParamG.DecimalesMonedaBase)


        'Validar Ajustes a Totales 
        If Not ValidaDatosFormulas(Swsolo1vez, totales) Then
            ValidaDatos = False
            Exit Function
        End If

        'Valida Límite Credito
        If FCtacte.LimiteCredito = 9999999999 And FCtacte.VigenciaCredito = CDate("01/01/1900") Then
        Else
            ' The credit check needs a type that validates credit, an approved document, Vigencia
            ' other than "A", a credit-type payment (SwCred) and at least one line in Pagos.
            If CurTipoDocto.ValidaCredito And Aprobacion = "S" And Vigencia <> "A" And SwCred And Pagos.Count <> 0 Then
                If FCtacte.Check_Credito(True, Fecha, FCtacte, ParamG.ModoCtaCte, ParamG.AuxCliente, TipoDocto, Numero, Me, ParamG.MonedaBase, ParamG.FormatDecMonedaBase) = False Then
                    MsgErrorInt = FCtacte.MsgErrorInt
                    MsgErrorInt = ""
                    ValidaDatos = False
                    Exit Function
                End If
            End If
        End If
        'Extrae Kit Virtual
        If CurTipoDocto.FactorInventario = 0 And CurTipoDocto.FactorInvProyectado = 0 And Vigencia <> "A" Then
            If CurTipoDocto.KVirtual Then
                SwVerificaKit = True
                If Not Check_StocksVirtualPrecio() Then
                    ValidaDatos = False
                    Exit Function
                End If
                SwVerificaKit = False
            End If
        End If

        If CurTipoDocto.KVirtual Then
            ' Kit components are added for every KVirtual type, after the price check and before
            ' the stock check.
            If Not AgregarProductosKitVirtual() Then
                ValidaDatos = False
                Exit Function
            End If
        End If

        'Valida Stock
        If ((documento.CurTipoDocto.FactorInventario <> 0) Or (documento.CurTipoDocto.FactorInvProyectado <> 0)) And Aprobacion = "S" And Vigencia <> "A" Then
            'Adiciona kit virtual
            documento.ValidaFin = True
            ' When the register's PStockN flag is set, no stock check is made; otherwise
            ' virtual-kit types use Check_StocksVirtual and others use Check_StocksIng.
            If Not documento.CurCajaPOS.PStockN Then
                If CurTipoDocto.KVirtual Then
                    SwVerificaKit = True
                    If Not Check_StocksVirtual(False) Then
                        ValidaDatos = False
                        Exit Function
                    End If
                    SwVerificaKit = False
                Else
                    If Not Check_StocksIng(documento, True, False) Then
                        ValidaDatos = False
                        Exit Function
                    End If
                End If
            End If
        End If
        ' Aprobacion is forced to "S" only after the stock check, so that check uses the value the
        ' document held before.
        If Not documento.CurTipoDocto.Aprobacion Then Aprobacion = "S"


        ' The Ingreso fields keep document-currency amounts at DecimalesMoneda; the fields below
        ' hold base-currency amounts at DecimalesMonedaBase.
        NetoIngreso = FuncGeneral.RoundB(calc.Neto, ParamG.DecimalesMoneda)

        SubtotalIngreso = FuncGeneral.RoundB(calc.Subtotal, ParamG.DecimalesMoneda)
        totalIngreso = FuncGeneral.RoundB(calc.total, ParamG.DecimalesMoneda)


        Subtotal = Math.Round(calc.Subtotal * Paridad, ParamG.DecimalesMonedaBase)

        total = Math.Round(calc.total * Paridad, ParamG.DecimalesMonedaBase)

        'CAS-127-13279 INICIO DEV8920
        If (total - totales) <> 0 Then
            ' Any difference between the calc total and the formula result (totales) is resolved
            ' in favour of the formula result.
            total = Math.Round(totales, ParamG.DecimalesMonedaBase)
        End If
        'CAS-127-13279 FIN DEV8920

        Neto = NetoNew
        ' With a bimoneda currency other than the document's and a positive parity, base amounts
        ' are divided by it; for example, 1000 / 800 gives 1.25. Otherwise the document-currency
        ' amounts are copied.
        If ParamG.Bimoneda <> Moneda And ParidadBimoneda > 0 Then
            SubTotalBimoneda = Math.Round(Subtotal / ParidadBimoneda, ParamG.DecimalesBim)
            NetoBimoneda = Math.Round(Neto / ParidadBimoneda, ParamG.DecimalesBim)
            TotalBimoneda = Math.Round(total / ParidadBimoneda, ParamG.DecimalesBim)
        Else
            SubTotalBimoneda = Math.Round(SubtotalIngreso, ParamG.DecimalesBim)
            NetoBimoneda = Math.Round(NetoIngreso, ParamG.DecimalesBim)
            TotalBimoneda = Math.Round(totalIngreso, ParamG.DecimalesBim)
        End If
        'Calcula (%) de neto asignado  a documentos de origen
        PorcentajeAsignado = 0
        ' Skipped when Neto is 0 to avoid a division by zero. Example: 200 assigned out of a Neto
        ' of 500 gives 40.0.
        If Neto <> 0 Then PorcentajeAsignado = Math.Round(Netoasignado / Neto * 100, 1)

        ' Fields the type does not use are blanked, and FechaVcto falls back to the 01/01/1900
        ' placeholder date.
        If Not CurTipoDocto.Bodega Then Bodega = ""
        If Not CurTipoDocto.CodLocal Then CodLocal = ""
        If Not CurTipoDocto.FechaVcto Then FechaVcto = CDate("01/01/1900")

        FactorMonto = CurTipoDocto.FactorMonto
        FactorMontoProyectado = CurTipoDocto.FactorMontoProyectado

        'Se verifica existencia de Lista de Precios
        If CurTipoDocto.ListaPrecio And ListaPrecio = "" Then
            MsgErrorInt = "Error al ingresar Lista de Precios (No vigente o no existe)"
            Return False
        End If
        Clasificacion = CurTipoDocto.ClasificaDocto
        ValidaDatos = True
    End Function

    ''' <summary>
    ''' ValidaCredPago is an output: it starts False and becomes True when any line reports
    ''' CkeckCredito.
    ''' </summary>
    Public Function ValidaDatosPago(ByRef ValidaCredPago As Boolean, ByVal sistema As String) As Boolean
        Dim i As Int32
        Dim Det As elvavelCondpagoventas
        Dim CodPagoAnt As String
        Dim a As elvavelDocumentoP
        Dim LineaPago As Int32

        ' With no Pagos, PagosT or PagosE lines, this returns at once and sets ValidaCredPago.
        If Pagos.Count = 0 And PagosT.Count = 0 And PagosE.Count = 0 Then
            ValidaCredPago = True
            Return True
        End If
        'Valida Condición de Pago
        CodPagoAnt = ""
        For i = 1 To Pagos.Count
            If CodPagoAnt <> Pagos.Item(i).codigopago Then
                CodPagoAnt = Pagos.Item(i).codigopago
                If (sistema = "VENTAS" And ParamG.CondPagoVentas.Contains(Pagos.Item(i).codigopago)) Or _
                   (sistema = "COMPRAS" And ParamG.CondPagoCompras.Contains(Pagos.Item(i).codigopago)) Then
                    If sistema = "VENTAS" Then
                        Det = CType(ParamG.CondPagoVentas.Item(Pagos.Item(i).codigopago), elvavelCondpagoventas)
                    Else
                        Det = CType(ParamG.CondPagoCompras.Item(Pagos.Item(i).codigopago), elvavelCondpagoventas)
                    End If
                    Details2Recalc(Det, i, False, True)
                Else
                    MsgErrorInt = "No existe Condición de Pago " & Pagos.Item(i).codigopago
                    Return False
                End If
            End If
        Next

        If CurTipoDocto.Tipopago <> "N" And (Len(condpago) <> 0 Or Pagos.Count <> 0) Then
            ' This runs before ValidaDatos recomputes totalIngreso, so the comparison uses the
            ' value from the last pass. A mismatch matters only for a blocked account when
            ' blocking is enabled.
            If Lock_Level <= 1 And Details2Total() <> FuncGeneral.RoundB(Me.totalIngreso, ParamG.DecimalesMoneda) Then
                If ParamG.ClientesBloqueados And FCtacte.IsBloqueado Then
                    MsgErrorInt = "Cuenta Corriente Bloqueado"
                    Return False
                End If
            End If
        End If

        ' LineaPago numbers Linea across Pagos, PagosT and PagosE in turn, while LineaTipo restarts at
        ' 1 in each list. Two cash lines and one card line give Linea 1, 2, 3. On failure,
        ' SysErrorTable 21, SysErrorRow and SysErrorCol 8 point to the cell with the problem.
        LineaPago = 1
        Dim TotalPagos As Double
        Dim nn As Long = 0
        SysErrorTable = 21
        SysErrorRow = 0
        SysErrorCol = 0
        ValidaCredPago = False


        For Each a In Pagos()
            SysErrorRow += 1
            a.LineaTipo = SysErrorRow
            a.Linea = LineaPago
            ' Monto is the base-currency amount; for example, 50 at parity 900 gives 45000.
            a.Monto = Math.Round(a.MontoIngreso * Paridad, ParamG.DecimalesMonedaBase) 'Monto Moneda Base
            a.ValidaPagosSave(a, Me)
            If a.CkeckCredito Then ValidaCredPago = True
            ' A payment with no document type has its number cleared. One with a type must carry a
            ' number, and SysErrorCol 8 then marks the cell.
            If a.TabPago_TipoDoctoPago = "" Then
                a.NroDoctoPago = ""
            Else
                If a.NroDoctoPago = "" Then
                    MsgBox("Debe ingresar Número de documento de pago", MsgBoxStyle.Exclamation, NombreAPP)
                    SysErrorCol = 8
                    Return False
                End If
            End If

            If EsSap Then
                If a.Entidad = "" Then
                    MsgBox("Debe ingresar Entidad bancaria", MsgBoxStyle.Exclamation, Me.NombreAPP)
                    SysErrorCol = 8
                    Return False
                End If
            End If
            TotalPagos = TotalPagos + a.MontoIngreso
            LineaPago += 1
        Next

        SysErrorRow = 0
        For Each a In PagosT()
            SysErrorRow += 1
            a.LineaTipo = SysErrorRow
            a.Linea = LineaPago
            a.Monto = Math.Round(a.MontoIngreso * Paridad, ParamG.DecimalesMonedaBase) 'Monto Moneda Base
            a.ValidaPagosSave(a, Me)
            TotalPagos = TotalPagos + a.MontoIngreso
            ' For SAP, card lines must carry a card type in ValorGenerico and a document number.
            If EsSap Then
                If a.ValorGenerico = "" Then
                    MsgBox("Debe ingresar Tipo de tarjeta de crédito", MsgBoxStyle.Exclamation, Me.NombreAPP)
                    SysErrorCol = 8
                    Return False
                End If
                If a.NroDoctoPago = "" Then
                    MsgBox("Debe ingresar Número de documento de pago", MsgBoxStyle.Exclamation, Me.NombreAPP)
                    SysErrorCol = 8
                    Return False
                End If
            End If

            If a.CkeckCredito Then ValidaCredPago = True
            LineaPago += 1
        Next

        SysErrorRow = 0
        ' Lines in PagosE get numbering, a base amount and save validation, but no field checks.
        For Each a In PagosE()
            SysErrorRow += 1
            a.LineaTipo = SysErrorRow
            a.Linea = LineaPago
            a.Monto = Math.Round(a.MontoIngreso * Paridad, ParamG.DecimalesMonedaBase) 'Monto Moneda Base
            If a.CkeckCredito Then ValidaCredPago = True
            a.ValidaPagosSave(a, Me)
            TotalPagos = TotalPagos + a.MontoIngreso
            LineaPago += 1
        Next
        If Pagos.Count = 0 And PagosE.Count = 0 And PagosT.Count = 0 Then
            ValidaCredPago = True
        End If

        Return True

    End Function

    Public Function ValidaDatosProductos(ByRef NewNeto As Double, ByRef Swsolo1vez As Boolean, ByRef Netoasignado As Double) As Boolean

        ' Netoasignado is reset here, but NewNeto is only added to, so the caller must pass it in
        ' as 0.
        Netoasignado = 0
        Dim i As Int32
        Dim nn As Long
        Dim p As Boolean
        For Each dtmp As elvavelDocumentoD In Productos()
            'Validad D/R:
            With dtmp
                If BNuevo Then .bnuevo = True
                If True Then
                    nn += 1
                    ' Secuencia and Linea both advance once per line, so each line gets the same
                    ' value in both, starting at 1.
                    .Secuencia = nn
                End If
                i += 1
                .Linea = i
                .Documento = Me
                ' Types without product expiry force the 01/01/1900 placeholder. IIf returns
                ' Object, so the string is converted to the date field.
                .FechaVcto = IIf(CurTipoDocto.ProdFechaVcto = False, "01/01/1900", .FechaVcto)
                ' A delivery date earlier than the document date is raised to Fecha, except for
                ' classes whose first 10 characters are Cmonetaria, compared case-insensitively.
                If .FechaEntrega < Fecha And CurTipoDocto.ProdFechaEntrega And Left(CurTipoDocto.Clase, 10) <> "Cmonetaria" Then
                    .FechaEntrega = Fecha
                End If
                If Not .ValidaProductosSave(dtmp, Me) Then
                    MsgErrorInt = .MsgErrorInt
                    Return False
                End If

                ' Assigned net is pro-rated by quantity; for example, 4 of 10 units on a line with
                ' Neto 500 adds 200. Lines with Cantidad 0 add nothing.
                If .Cantidad <> 0 Then Netoasignado = Netoasignado + (.CantidadAsignada / .Cantidad * .Neto)
                NewNeto += .Neto
                If CurCajaPOS.UtilizaDescuentos And (.bnuevo) And CurTipoDocto.DoctoCanje = "" Then
                    Dim bDRManual As Boolean = True 'Indica que es una modifiación manual
                    ' A line counts as manually changed when its D/R percent differs from the
                    ' list's assigned percent or its price differs from the system price.
                    If (.PorcentajeDR <> .DefProd.Prod_LpPorcAsignado) Or (.PrecioIngreso <> .PrecioIngresoSist) Then  'D/R modificado
                        If Not PermisoDSL Then
                            If CurCajaPOS.PmaxLP And ValidaXSuperDSL() And PermisoOK = False Then 'Verifica si debe validarse la lista de precios 
                                If (ValidaNSupervisado(ListaPrecio) And bDRManual) Or (Not ValidaNSupervisado(ListaPrecio)) Then
                                    ' The ChangeValue handler returns the supervisor's answer in
                                    ' p. Once granted, PermisoOK skips the prompt for the
                                    ' remaining lines.
                                    RaiseEvent ChangeValue(p, "DSL", Swsolo1vez, .PorcentajeDR)
                                    If Not p Then
                                        MsgBox("No cuenta con la autorización del supervisor para los D/R asignados.", MsgBoxStyle.Information, Me.NombreAPP)
                                        Return False
                                    Else
                                        PermisoOK = True
                                    End If
                                End If
                            Else
                                If Not PermisoSUPER And PermisoOK = False Then
                                    If (ValidaNSupervisado(ListaPrecio) And bDRManual) Or (Not ValidaNSupervisado(ListaPrecio)) Then
                                        RaiseEvent ChangeValue(p, "SUPER", Swsolo1vez, .PorcentajeDR)
                                        If Not p Then
                                            MsgBox("No cuenta con la autorización del supervisor para los D/R asignados.", MsgBoxStyle.Information, Me.NombreAPP)
                                            Return False
                                        Else
                                            PermisoOK = True
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' With DSL permission, a limit of 0 means no limit. Otherwise
                            ' magnitudes are compared: a limit of 10 rejects -15 because 15 > 10.
                            If PermisoDSLDesc <> 0 And Math.Abs(.PorcentajeDR) > Math.Abs(PermisoDSLDesc) Then
                                MsgBox("% de descuento/recargo excede lo permitido para el supervisor.", MsgBoxStyle.Information, Me.NombreAPP)
                                Return False
                            End If
                        End If
                    End If
                End If
            End With

        Next
        Return True

    End Function

End Class
End Namespace
