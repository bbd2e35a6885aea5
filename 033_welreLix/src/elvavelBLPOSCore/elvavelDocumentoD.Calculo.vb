' Option Compare Text makes the "Neto" and "Subtotal" tests below case-insensitive. Calc_Update
' works out one document line's quantity, discount and surcharge amounts, subtotal, included tax
' and each tax, then reports the changes to the shared calculator as deltas. Calc_Remove takes the
' line's stored totals back out of that calculator by sending them negated. TextValue shows
' selected line fields as text. Calc_Update assigns the calc field that Calc_Remove uses, so the
' calculator only learns of a line through these deltas.
Option Compare Text

#Region "Imports"

Imports brimeMex.brimeMex
Imports zennoTec.zennoTec
Imports ElvavelGeneral.ElvavelGeneral
Imports welreLix.elvavelBLComercial.elvavelBLComercialCore.FLLocalService
Imports System.Math

#End Region

Namespace elvavelBLPOSCore
    ''' <summary>
    ''' Define el documento travez de la clase que lo referencia. Y ademas el ojbeto para 
    ''' obtener o grabar la informaciones a la base de datos.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class elvavelDocumentoD
        Implements IDocumentoD

#Region "Variables del detalle"
#End Region

#Region "Definiciones de instancias varias"


#End Region

#Region "Para manejo del detalle"

        'controla que llego hasta el impuesto
        Dim SWVAL As Boolean

        ''' <summary>
        ''' When true, it stops the automatic price-list percentages in Calc_Update from filling any
        ''' discount slot that is still zero.
        ''' </summary>
        Dim PosicionPorcentaje As Boolean
        ''' <summary>
        ''' Price-list percentages are worked out again only when this is true or the document is
        ''' new; otherwise the percentages already on the line are kept.
        ''' </summary>
        Public CambiaPorc As Boolean

#End Region

#Region "Calculo del detalle"

        ''' <summary>
        ''' The calc2 calculator is stored in the calc field and receives the deltas. With
        ''' WithFormulas False the new totals are stored on the line but the calculator is not told.
        ''' </summary>
        Public Function Calc_Update(ByVal Producto As IDocumentoD, ByVal DOCUMENTO As elvavelDocumento, ByRef calc2 As DBCAlc, Optional ByVal WithFormulas As Boolean = True) As Char
            Dim swPrecioLista As Boolean, swUniMedDyn As Boolean
            Dim wCantVol As Double
            Dim swMaxDesc As Boolean
            ' Holds 21 slots to match VImpuesto. Slot 0 holds the change in total tax and each
            ' other slot is addressed by TabImpto(k).idx.
            Dim wDeltaImpto As Object = New Object(20) {}
            ' It stays true for the whole calculation and is set back to False just before the
            ' deltas are sent.
            swValidaProd = True
            ' True if any of the five per-slot maximum discounts is set. It decides whether the
            ' single Prod_LPMaxDesc goes to DR1 or each slot takes its own maximum.
            swMaxDesc = DefProd.Prod_LPMaxDesc1 <> 0 Or DefProd.Prod_LPMaxDesc2 <> 0 Or DefProd.Prod_LPMaxDesc3 <> 0 Or DefProd.Prod_LPMaxDesc4 <> 0 Or DefProd.Prod_LPMaxDesc5 <> 0
            Dim idx, k As Integer
            ' Converts the quantity to base units and rounds it to the product's decimals. For
            ' example, 2 entered in the alternate unit with Prod_FactorAlt 12 gives 24.
            Dim wCantidad As Double = CDbl(IIf(UnidadIngreso = DefProd.Prod_UnidadAlt, CantidadIngreso * DefProd.Prod_FactorAlt, CantidadIngreso))
            wCantidad = Round(wCantidad, DefProd.Prod_Decimales)
            Dim wNeto, wNetoBase, wDR1, wDR2, wDR3, wDR4, wDR5, wSubTotal, wSubTotalBase, wSubTotalSR, wPorc As Double
            Dim wSignoPorc, wSignoMax As Integer

            ' Dynamic unit mode needs an alternate unit, a positive factor and both document-type
            ' flags. The amount is then based on UniMedDynamic instead of the entered quantity.
            ' For example, price 10, UniMedDynamic 3.5 and DR1 -10 give 10*3.5*0.9 = 31.5.
            If DefProd.Prod_UnidadAlt <> "" And DefProd.Prod_FactorAlt > 0 And DOCUMENTO.CurTipoDocto.UniMedDynamic And DOCUMENTO.CurTipoDocto.UniMedDynamicFac Then
                wSubTotal = PrecioIngreso * UniMedDynamic * (1 + PorcentajeDR1 / 100)
                swUniMedDyn = True
            Else
                wSubTotal = PrecioIngreso * CantidadIngreso * (1 + PorcentajeDR1 / 100)
            End If
            wNeto = wSubTotal

            If CambiaPorc Or DOCUMENTO.BNuevo Then
                ' A positive offer price on a line with no origin sequence, or whose origin is not
                ' validated, leaves every percentage unchanged.
                If DefProd.Prod_PrecioOferta > 0 And (SecuenciaOrigen = 0 Or Not DefProd.Prod_DoctoOrigenVal) Then
                Else
                    If Not DefProd.Prod_IsOferta And Not DefProd.Prod_DoctoOrigenVal Then
                        ' Quantity-interval rule: each full interval adds Prod_LPPorcInt. With
                        ' interval 10, rate -2 and quantity 35, Int(3.5)=3 gives -6. The cap
                        ' Prod_LPMaxDesc is applied only when it has the same sign as the rate and
                        ' a smaller magnitude.
                        If DefProd.Prod_LpIntervalo <> 0 And DefProd.Prod_LPPorcInt <> 0 Then
                            If DefProd.Prod_LPMaxDesc > 0 Then
                                wSignoMax = 1
                            Else
                                wSignoMax = -1
                            End If
                            If DefProd.Prod_LPPorcInt > 0 Then
                                wSignoPorc = 1
                            Else
                                wSignoPorc = -1
                            End If
                            If wCantidad / DefProd.Prod_LpIntervalo >= 1 Then
                                If wSignoMax <> wSignoPorc Then
                                    PorcentajeDR1 = Int(wCantidad / DefProd.Prod_LpIntervalo) * DefProd.Prod_LPPorcInt
                                Else
                                    wPorc = Int(wCantidad / DefProd.Prod_LpIntervalo) * DefProd.Prod_LPPorcInt
                                    If Abs(wPorc) > Abs(DefProd.Prod_LPMaxDesc) Then
                                        PorcentajeDR1 = DefProd.Prod_LPMaxDesc
                                    Else
                                        PorcentajeDR1 = wPorc
                                        ' Prod_LpPorcAsignado is recorded only when the interval
                                        ' percentage was not capped.
                                        DefProd.Prod_LpPorcAsignado = PorcentajeDR1
                                    End If
                                End If
                            Else
                                ' Below one full interval the percentage is cleared, but only for
                                ' lines that have no origin sequence.
                                If SecuenciaOrigen = 0 Then PorcentajeDR1 = 0
                            End If
                            ' Marks that a price-list rule set the price or percentage, so the
                            ' default maximum discounts below are skipped.
                            swPrecioLista = True
                        End If

                        ' Unlike wCantidad, this conversion also requires a nonzero factor and is
                        ' not rounded.
                        If UnidadIngreso = DefProd.Prod_UnidadAlt And DefProd.Prod_FactorAlt <> 0 Then
                            wCantVol = CantidadIngreso * DefProd.Prod_FactorAlt
                        Else
                            wCantVol = CantidadIngreso
                        End If

                        ' Volume pricing passes the volume price when the converted quantity
                        ' exceeds Prod_LPCantVol, and the regular list price otherwise.
                        ' PrecioIngreso is then read back from Prod_LPPrecioI.
                        If Len(DefProd.Prod_LPTipoVol) <> 0 Then
                            If wCantVol > DefProd.Prod_LPCantVol And DefProd.Prod_LPTipoVol <> "" Then
                                LPrecio_SetValuesVol(DefProd.Prod_LPPrecioVol, PorcentajeDR, UnidadIngreso, wCantVol)
                            Else
                                LPrecio_SetValuesVol(DefProd.Prod_LPPrecio, PorcentajeDR, UnidadIngreso, wCantVol)
                            End If
                            PrecioIngreso = DefProd.Prod_LPPrecioI
                            swPrecioLista = True
                        End If
                    End If

                    ' Each slot is filled only if it is still zero, the quantity is positive,
                    ' SWVAL is false and no rule, offer or origin validation applies. Without
                    ' per-slot maximums, Prod_LPMaxDesc goes to DR1. Otherwise slots 1 to 5 take
                    ' their own maximum, and slots 2 to 5 only when the document type defines that
                    ' slot.
                    If Not swMaxDesc And DOCUMENTO.CurTipoDocto.PorcLista And Not SWVAL And DOCUMENTO.CurTipoDocto.ListaPrecio And (PorcentajeDR1 = 0 And Not PosicionPorcentaje) And CantidadIngreso > 0 And Not swPrecioLista And Not DefProd.Prod_IsOferta And Not DefProd.Prod_DoctoOrigenVal Then PorcentajeDR1 = DefProd.Prod_LPMaxDesc
                    If swMaxDesc And DOCUMENTO.CurTipoDocto.PorcLista And Not SWVAL And DOCUMENTO.CurTipoDocto.ListaPrecio And (PorcentajeDR1 = 0 And Not PosicionPorcentaje) And CantidadIngreso > 0 And Not swPrecioLista And Not DefProd.Prod_IsOferta And Not DefProd.Prod_DoctoOrigenVal Then PorcentajeDR1 = DefProd.Prod_LPMaxDesc1
                    If swMaxDesc And DOCUMENTO.CurTipoDocto.TipoPorcentajeDr2 <> "" And DOCUMENTO.CurTipoDocto.PorcLista And Not SWVAL And DOCUMENTO.CurTipoDocto.ListaPrecio And (PorcentajeDR2 = 0 And Not PosicionPorcentaje) And CantidadIngreso > 0 And Not swPrecioLista And Not DefProd.Prod_IsOferta And Not DefProd.Prod_DoctoOrigenVal Then PorcentajeDR2 = DefProd.Prod_LPMaxDesc2
                    If swMaxDesc And DOCUMENTO.CurTipoDocto.TipoPorcentajeDr3 <> "" And DOCUMENTO.CurTipoDocto.PorcLista And Not SWVAL And DOCUMENTO.CurTipoDocto.ListaPrecio And (PorcentajeDR3 = 0 And Not PosicionPorcentaje) And CantidadIngreso > 0 And Not swPrecioLista And Not DefProd.Prod_IsOferta And Not DefProd.Prod_DoctoOrigenVal Then PorcentajeDR3 = DefProd.Prod_LPMaxDesc3
                    If swMaxDesc And DOCUMENTO.CurTipoDocto.TipoPorcentajeDr4 <> "" And DOCUMENTO.CurTipoDocto.PorcLista And Not SWVAL And DOCUMENTO.CurTipoDocto.ListaPrecio And (PorcentajeDR4 = 0 And Not PosicionPorcentaje) And CantidadIngreso > 0 And Not swPrecioLista And Not DefProd.Prod_IsOferta And Not DefProd.Prod_DoctoOrigenVal Then PorcentajeDR4 = DefProd.Prod_LPMaxDesc4
                    If swMaxDesc And DOCUMENTO.CurTipoDocto.TipoPorcentajeDr5 <> "" And DOCUMENTO.CurTipoDocto.PorcLista And Not SWVAL And DOCUMENTO.CurTipoDocto.ListaPrecio And (PorcentajeDR5 = 0 And Not PosicionPorcentaje) And CantidadIngreso > 0 And Not swPrecioLista And Not DefProd.Prod_IsOferta And Not DefProd.Prod_DoctoOrigenVal Then PorcentajeDR5 = DefProd.Prod_LPMaxDesc5
                End If
            End If

            wCantidad = CDbl(IIf(UnidadIngreso = DefProd.Prod_UnidadAlt, CantidadIngreso * DefProd.Prod_FactorAlt, CantidadIngreso))
            wCantidad = Round(wCantidad, DefProd.Prod_Decimales)
            wDR1 = 0
            wDR2 = 0
            wDR3 = 0
            wDR4 = 0
            wDR5 = 0

            ' Multi-slot mode applies when the document type defines any of slots 2 to 5. DR1 is
            ' always taken on price times quantity, and UniMedDynamic is not used in this mode.
            ' Example: price 100, qty 1, DR1 -10 gives -10; a "Subtotal" DR2 of -5 gives -4.5 on
            ' 90; the subtotal is 85.5.
            If DOCUMENTO.CurTipoDocto.TipoPorcentajeDr2 <> "" Or DOCUMENTO.CurTipoDocto.TipoPorcentajeDr3 <> "" Or DOCUMENTO.CurTipoDocto.TipoPorcentajeDr4 <> "" Or DOCUMENTO.CurTipoDocto.TipoPorcentajeDr5 <> "" Then
                wDR1 = PorcentajeDR1 * PrecioIngreso * CantidadIngreso / 100
                ValPorcentajeDR1Ingreso = FuncGeneral.RoundB(wDR1, ParamGeneral.DecimalesMoneda)

                ' A "Neto" slot is taken on price times quantity only. A "Subtotal" slot also
                ' includes the amounts of the earlier slots. Any other type leaves that slot's
                ' amount at zero.
                If DOCUMENTO.CurTipoDocto.TipoPorcentajeDr2 = "Neto" Then
                    wDR2 = PorcentajeDR2 * PrecioIngreso * CantidadIngreso / 100
                ElseIf DOCUMENTO.CurTipoDocto.TipoPorcentajeDr2 = "Subtotal" Then
                    wDR2 = PorcentajeDR2 * (PrecioIngreso * CantidadIngreso + wDR1) / 100
                End If
                ValPorcentajeDR2Ingreso = FuncGeneral.RoundB(wDR2, ParamGeneral.DecimalesMoneda)

                If DOCUMENTO.CurTipoDocto.TipoPorcentajeDr3 = "Neto" Then
                    wDR3 = PorcentajeDR3 * PrecioIngreso * CantidadIngreso / 100
                ElseIf DOCUMENTO.CurTipoDocto.TipoPorcentajeDr3 = "Subtotal" And PorcentajeDR3 <> 0 Then
                    wDR3 = PorcentajeDR3 * (PrecioIngreso * CantidadIngreso + (wDR1 + wDR2)) / 100
                End If
                ValPorcentajeDR3Ingreso = FuncGeneral.RoundB(wDR3, ParamGeneral.DecimalesMoneda)

                If DOCUMENTO.CurTipoDocto.TipoPorcentajeDr4 = "Neto" Then
                    wDR4 = PorcentajeDR4 * PrecioIngreso * CantidadIngreso / 100
                ElseIf DOCUMENTO.CurTipoDocto.TipoPorcentajeDr4 = "Subtotal" And PorcentajeDR4 <> 0 Then
                    wDR4 = PorcentajeDR4 * (PrecioIngreso * CantidadIngreso + (wDR1 + wDR2 + wDR3)) / 100
                End If
                ValPorcentajeDR4Ingreso = FuncGeneral.RoundB(wDR4, ParamGeneral.DecimalesMoneda)

                If DOCUMENTO.CurTipoDocto.TipoPorcentajeDr5 = "Neto" Then
                    wDR5 = PorcentajeDR5 * PrecioIngreso * CantidadIngreso / 100
                ElseIf DOCUMENTO.CurTipoDocto.TipoPorcentajeDr5 = "Subtotal" And PorcentajeDR5 <> 0 Then
                    wDR5 = PorcentajeDR5 * (PrecioIngreso * CantidadIngreso + (wDR1 + wDR2 + wDR3 + wDR4)) / 100
                End If
                ValPorcentajeDR5Ingreso = FuncGeneral.RoundB(wDR5, ParamGeneral.DecimalesMoneda)

                ' wSubTotalSR keeps the unrounded value for the percentage rebuild below. The
                ' base-currency subtotal uses Paridad and rounds to its own decimals.
                wSubTotal = PrecioIngreso * CantidadIngreso + (wDR1 + wDR2 + wDR3 + wDR4 + wDR5)
                wSubTotalSR = wSubTotal
                wSubTotalBase = wSubTotal * DOCUMENTO.Paridad
                wSubTotal = FuncGeneral.RoundB(wSubTotal, ParamGeneral.DecimalesMoneda)
                wSubTotalBase = FuncGeneral.RoundB(wSubTotalBase, ParamGeneral.DecimalesMonedaBase)
            Else
                ' Single-slot mode: the subtotal is price times quantity, or times UniMedDynamic
                ' in dynamic mode, scaled by (1 + DR1/100).
                wDR1 = PorcentajeDR1 * PrecioIngreso * CantidadIngreso / 100
                ValPorcentajeDR1Ingreso = FuncGeneral.RoundB(wDR1, ParamGeneral.DecimalesMoneda)
                If swUniMedDyn Then
                    wSubTotal = PrecioIngreso * UniMedDynamic * (1 + PorcentajeDR1 / 100)
                    wSubTotalSR = wSubTotal
                    wSubTotalBase = PrecioIngreso * UniMedDynamic * DOCUMENTO.Paridad * (1 + PorcentajeDR1 / 100)
                    wSubTotal = FuncGeneral.RoundB(wSubTotal, ParamGeneral.DecimalesMoneda)
                    wSubTotalBase = FuncGeneral.RoundB(wSubTotalBase, ParamGeneral.DecimalesMonedaBase)
                Else
                    wSubTotal = PrecioIngreso * CantidadIngreso * (1 + PorcentajeDR1 / 100)
                    wSubTotalSR = wSubTotal
                    wSubTotalBase = PrecioIngreso * CantidadIngreso * DOCUMENTO.Paridad * (1 + PorcentajeDR1 / 100)
                    wSubTotal = FuncGeneral.RoundB(wSubTotal, ParamGeneral.DecimalesMoneda)
                    wSubTotalBase = FuncGeneral.RoundB(wSubTotalBase, ParamGeneral.DecimalesMonedaBase)
                End If
            End If

            ' PorcentajeDR is rebuilt as the overall effective percentage whenever it differs from
            ' the plain sum of the slots. In the 85.5 example this gives 85.5*100/100 - 100 =
            ' -14.5, not -15. The wSubTotal > 0 test also keeps a zero price out of the divisor.
            If PorcentajeDR <> PorcentajeDR1 + PorcentajeDR2 + PorcentajeDR3 + PorcentajeDR4 + PorcentajeDR5 Then
                If wSubTotal > 0 And (PorcentajeDR1 <> 0 Or PorcentajeDR2 <> 0 Or PorcentajeDR3 <> 0 Or PorcentajeDR4 <> 0 Or PorcentajeDR5 <> 0) Then
                    PorcentajeDR = Round(wSubTotalSR * 100 / (PrecioIngreso * CDbl(IIf(swUniMedDyn And DOCUMENTO.CurTipoDocto.TipoPorcentajeDr2 = "" And DOCUMENTO.CurTipoDocto.TipoPorcentajeDr3 = "" And DOCUMENTO.CurTipoDocto.TipoPorcentajeDr4 = "" And DOCUMENTO.CurTipoDocto.TipoPorcentajeDr5 = "", UniMedDynamic, CantidadIngreso))), 2) - 100
                Else
                    PorcentajeDR = 0
                End If
            End If

            ' With tax included, TabImpto(0) gives the combined rate and the fixed amount per
            ' unit. The net is (subtotal - units*fixed)/(1+rate). For example, 119 at a rate of
            ' 0.19 with no fixed part gives net 100 and tax 19. DOCUMENTO.TasaAcum keeps the
            ' net-to-gross factor 1/1.19, and 1 when tax is not included.
            If DOCUMENTO.CurTipoDocto.ImptoIncluido Then
                If swUniMedDyn Then
                    wNeto = (wSubTotal - UniMedDynamic * TabImpto(0).FijoAcum) / (1 + TabImpto(0).TasaAcum)
                    wNeto = Round(wNeto, ParamGeneral.DecimalesMoneda)
                    wNetoBase = (wSubTotalBase - UniMedDynamic * TabImpto(0).FijoAcum * DOCUMENTO.Paridad) / (1 + TabImpto(0).TasaAcum)
                    wNetoBase = Round(wNetoBase, ParamGeneral.DecimalesMonedaBase)
                Else
                    wNeto = (wSubTotal - wCantidad * TabImpto(0).FijoAcum) / (1 + TabImpto(0).TasaAcum)
                    wNeto = Round(wNeto, ParamGeneral.DecimalesMoneda)
                    wNetoBase = (wSubTotalBase - wCantidad * TabImpto(0).FijoAcum * DOCUMENTO.Paridad) / (1 + TabImpto(0).TasaAcum)
                    wNetoBase = Round(wNetoBase, ParamGeneral.DecimalesMonedaBase)
                End If
                ImpuestoIngreso = Round(wSubTotal - wNeto, ParamGeneral.DecimalesMoneda)
                DOCUMENTO.TasaAcum = 1 / (1 + TabImpto(0).TasaAcum)
            Else
                DOCUMENTO.TasaAcum = 1
                ImpuestoIngreso = 0
                wNeto = wSubTotal
                wNetoBase = wSubTotalBase
            End If

            ' Each tax from index 1 is recalculated as net times rate plus units times fixed
            ' amount, and VImpuesto(0) collects their sum. For each slot, wDeltaImpto keeps the
            ' new value minus the old one so the calculator receives only the change.
            If DOCUMENTO.CurTipoDocto.ImptosCalculate Then
                wDeltaImpto(0) = VImpuesto(0)
                VImpuesto(0) = 0.0
                For k = 1 To UBound(TabImpto, 1)
                    idx = TabImpto(k).idx
                    wDeltaImpto(idx) = VImpuesto(idx)
                    If swUniMedDyn Then
                        VImpuesto(idx) = wNeto * TabImpto(k).TasaAcum + UniMedDynamic * TabImpto(k).FijoAcum
                    Else
                        VImpuesto(idx) = wNeto * TabImpto(k).TasaAcum + wCantidad * TabImpto(k).FijoAcum
                    End If
                    VImpuesto(0) = VImpuesto(0) + VImpuesto(idx)
                    wDeltaImpto(idx) = VImpuesto(idx) - wDeltaImpto(idx)
                Next
                wDeltaImpto(0) = VImpuesto(0) - wDeltaImpto(0)
            End If

            ' Later calls, including Calc_Remove, use this calculator.
            calc = calc2
            calc.DBtable = DOCUMENTO
            calc.documento = DOCUMENTO
            calc.decMB = ParamGeneral.DecimalesMoneda
            calc.MonedaBase = ParamGeneral.MonedaBase
            calc.ParamGeneral = ParamGeneral
            swValidaProd = False

            ' The deltas are sent only when the subtotal, net or quantity changed; a tax change
            ' alone is not reported. Neto is first rebuilt from the previous NetoIngreso at the
            ' current Paridad, so the base delta compares like with like.
            If SubTotalIngreso <> wSubTotal Or NetoIngreso <> wNeto Or Cantidad <> wCantidad Then
                If WithFormulas Then
                    Neto = Round(NetoIngreso * DOCUMENTO.Paridad, ParamGeneral.DecimalesMonedaBase)
                    calc.CalculateDelta(wSubTotal - SubTotalIngreso, wNeto - NetoIngreso, wNetoBase - Neto, wCantidad - Cantidad, Factor, wDeltaImpto)
                End If
                SubTotalIngreso = wSubTotal
                NetoIngreso = wNeto
                Cantidad = wCantidad
            End If
        End Function

        ''' <summary>
        ''' The taxes are negated first so VImpuesto can be passed directly as the reversing delta.
        ''' When any stored total is nonzero, the negated totals go to calc and every stored value
        ''' is cleared, which keeps a second call from subtracting the line again.
        ''' </summary>
        Public Sub Calc_Remove()
            Dim i As Integer
            For i = 0 To 20
                VImpuesto(i) = -VImpuesto(i)
            Next
            If SubTotalIngreso <> 0 Or NetoIngreso <> 0 Or Cantidad <> 0 Or VImpuesto(0) <> 0.0 Then
                ' The base net is rebuilt at the current Paridad so the amount removed matches the
                ' conversion Calc_Update used.
                Neto = Round(NetoIngreso * Documento.Paridad, ParamGeneral.DecimalesMonedaBase)
                calc.CalculateDelta(-SubTotalIngreso, -NetoIngreso, -Neto, -Cantidad, Factor, VImpuesto)
                SubTotalIngreso = 0
                NetoIngreso = 0
                Neto = 0
                Cantidad = 0
                For i = 0 To 20
                    VImpuesto(i) = 0.0
                Next
            End If
        End Sub

        ''' <summary>
        ''' This default property returns Nothing for columns not listed. Numbers are converted with
        ''' CStr, which follows the current culture's format.
        ''' </summary>
        Default Public ReadOnly Property TextValue(ByVal Column As fdc_Columns) As String
            Get
                Dim texto As String = Nothing
                Select Case Column
                    Case fdc_Columns.fdc_Producto
                        texto = producto
                    Case fdc_Columns.fdc_Descripcion
                        texto = Descripcion
                    Case fdc_Columns.fdc_UnidadIngreso
                        texto = UnidadIngreso
                    Case fdc_Columns.fdc_CantidadIngreso
                        texto = CStr(CantidadIngreso)
                    Case fdc_Columns.fdc_precioingreso
                        texto = CStr(PrecioIngreso)
                    Case fdc_Columns.fdc_PorcentajeDR1
                        texto = CStr(PorcentajeDR1)
                    Case fdc_Columns.fdc_SubTotalIngreso
                        texto = CStr(SubTotalIngreso)
                End Select
                Return texto
            End Get
        End Property

#End Region

    End Class

End Namespace
