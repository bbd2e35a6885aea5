' Completes a detail line of a document after it is inserted, after its product is read, or when
' it is removed, working from the product definition in DefProd and the document type in
' Documento.CurTipoDocto. Both setup paths clear fields the document type does not use, make the
' two cost fields fall back on each other and fill the tax table. They then take the price from
' the price list through LPrecio_SetValues or LPrecio_SetValuesVol and read the result back from
' DefProd.Prod_LPPrecioI. swValidaProd is True while they adjust the line and is set False just
' before Calc_Update runs. Option Compare Text makes every string comparison here
' case-insensitive, so unit codes and flags such as "L" and "l" match.
Option Compare Text

#Region "Imports"

Imports VB = Microsoft.VisualBasic
Imports System
Imports zennoTec.zennoTec
Imports welreLix.elvavelBLPOSCore.elvavelBLComercialCore
Imports ElvavelGeneralFra.ElvavelGeneral
Imports ElvavelGeneralFra
Imports brimeMex.brimeMex
#End Region

Namespace elvavelBLPOSCore
    Partial Public Class elvavelDocumentoD
        Implements brimeMex.brimeMex.IDocumentoD

#Region "Friend Variables"


#End Region

#Region "Keep Synced with BL_DTE"


        'Idem BL_DTE


#End Region


        ''' <summary>
        ''' Sets up a line right after insertion. IsRetainPrecio lets the discount be worked back
        ''' from the price already entered. Callreceta stops the alternate-unit quantity conversion.
        ''' The order is: clean the fields, set the quantity, set the base price, add tax, apply the
        ''' price list or offer, then recalculate.
        ''' </summary>
        Public Sub PostInsertFrom(Optional IsRetainPrecio As Boolean = False, Optional Callreceta As Boolean = False)

            ' An alternate unit equal to the base unit is cleared so the UnidadIngreso =
            ' Prod_UnidadAlt tests below do not divide or multiply a base-unit line by the
            ' alternate factor.
            If DefProd.Prod_UnidadAlt = DefProd.Prod_Unidad Then
                DefProd.Prod_UnidadAlt = ""
            End If

            Dim Tdocto As ElvavelTipoDocumento
            Tdocto = Documento.CurTipoDocto

            Vigente = "S"

            If Not Tdocto.ProdSerie Then
                Serie = ""
            End If
            If Not Tdocto.ProdLote Then
                Lote = ""
            End If
            If Not Tdocto.ProdFechaVcto Then
                ' 01/01/1900 serves as the "no date" value for fields the document type does not
                ' use, as in PostReadProductos.
                FechaVcto = CDate("01/01/1900")
            End If
            If Not Tdocto.ProdFechaEntrega Then
                FechaEntrega = CDate("01/01/1900")
            End If
            If Not Tdocto.ProdCentroCosto Then
                CentroCosto = ""
            End If
            If Not Tdocto.UniMedDynamic Then
                UniMedDynamic = 0
            End If
            If Not Tdocto.ProdBodega Then
                Bodega = ""
            End If
            If Not Tdocto.ProdUbicacion Then
                Ubicacion = ""
            End If
            FactorInventario = Tdocto.FactorInventario
            FactorInvProyectado = Tdocto.FactorInvProyectado
            ' A simple-detail line keeps only the base unit and a quantity of 0 or 1. It also
            ' folds the first discount into the price: precio 100 with PorcentajeDR1 -10 becomes
            ' 90, and the discount becomes 0. IsRetainPrecio is turned off, so the discount is not
            ' worked back later.
            If Tdocto.DetalleSimple Then
                IsRetainPrecio = False
                UnidadIngreso = DefProd.Prod_Unidad
                If Not Cantidad = 0 Then
                    Cantidad = 1
                End If
                If Not PorcentajeDR1 = 0 Then
                    precio = precio * (1 + (PorcentajeDR1 / 100))
                End If
                PorcentajeDR1 = 0
            End If
            Tdocto = Nothing
            ' The two cost fields fill each other when one is zero. When both are zero, both stay
            ' zero.
            If DefProd.Prod_Costo = 0 Then
                DefProd.Prod_Costo = DefProd.Prod_CostoEstandar
            End If

            If DefProd.Prod_CostoEstandar = 0 Then
                DefProd.Prod_CostoEstandar = DefProd.Prod_Costo
            End If
            ' Runs before the TabImpto(0) reads below, which take the accumulated rate and fixed
            ' amount from it.
            Get_TabImpto(True, True)

            swValidaProd = True

            ' In the alternate unit, the quantity is divided by the factor: Cantidad 24 with
            ' factor 12 gives 2, rounded to Prod_DecimalesAlt. A zero factor skips the division
            ' and uses the base-unit rounding.
            If UnidadIngreso = DefProd.Prod_UnidadAlt And Not DefProd.Prod_FactorAlt = 0 And Not Callreceta Then
                CantidadIngreso = Math.Round(Cantidad / DefProd.Prod_FactorAlt, DefProd.Prod_DecimalesAlt)
            Else
                CantidadIngreso = Math.Round(Cantidad, DefProd.Prod_Decimales)
            End If
            If Not ConservaValores Then
                ' Converts the product's sale price into the document currency. Prod_PrecioVenta
                ' 1000 at Paridad 800 gives 1.25. In the alternate unit, without dynamic units, a
                ' factor of 12 makes this 15.
                PrecioIngreso = Math.Round(DefProd.Prod_PrecioVenta / Documento.Paridad, ParamGeneral.DecimalesPrecioMoneda)

                If UnidadIngreso = DefProd.Prod_UnidadAlt Then
                    If Not Documento.CurTipoDocto.UniMedDynamic Then
                        PrecioIngreso = PrecioIngreso * DefProd.Prod_FactorAlt
                    End If
                End If
            End If
            ' With tax included, the net price is grossed up. 100 at TasaAcum 0.19 and FijoAcum 0
            ' gives 119. Values kept by ConservaValores are left untouched.
            If Documento.CurTipoDocto.ImptoIncluido And Not ConservaValores Then
                PrecioIngreso = PrecioIngreso * (1 + TabImpto(0).TasaAcum) + TabImpto(0).FijoAcum
            End If

            PrecioIngreso = Math.Round(PrecioIngreso, ParamGeneral.DecimalesPrecioMoneda)

            DefProd.Prod_LPId = Documento.ListaPrecioID

            ' Lines whose product comes with values from an origin document skip the list and
            ' offer pricing and take the branch at the end instead.
            If Not DefProd.Prod_DoctoOrigenVal Then
                If DefProd.Prod_PrecioOferta > 0 Then
                    'Si el precio es distinto, este precio queda protegido ...
                    If Not DefProd.Prod_DoctoOrigenVal Then
                        If Documento.CurTipoDocto.ListaPrecio Then
                            Call LPrecio_SetValues(PrecioIngreso,
                                                   PorcentajeDR,
                                                   PorcentajeDR1,
                                                   PorcentajeDR2,
                                                   PorcentajeDR3,
                                                   PorcentajeDR4,
                                                   PorcentajeDR5,
                                                   UnidadIngreso,
                                                   CantidadIngreso)
                            ' Stores the list price in the base currency, rounded to the
                            ' base-currency decimals.
                            DefProd.Prod_PrecioListaP = Math.Round(DefProd.Prod_LPPrecioI * Documento.Paridad, ParamGeneral.DecimalesMonedaBase)
                        End If

                        ' The offer price goes through the volume routine and becomes the entry
                        ' price. With tax included, PrecioIngreso is grossed up from
                        ' Prod_LPPrecioI, and precio keeps the net list value.
                        Call LPrecio_SetValuesVol(DefProd.Prod_PrecioOferta, PorcentajeDR1, UnidadIngreso, CantidadIngreso)
                        PrecioIngreso = DefProd.Prod_LPPrecioI
                        If Documento.CurTipoDocto.ImptoIncluido Then
                            PrecioIngreso = Math.Round(PrecioIngreso * (1 + TabImpto(0).TasaAcum) + TabImpto(0).FijoAcum, ParamGeneral.DecimalesPrecioMoneda)
                            precio = DefProd.Prod_LPPrecioI
                        End If
                    End If
                Else
                    If Documento.CurTipoDocto.ListaPrecio Then
                        Dim PrecioTmp As Double
                        ' Holds the price with its current discount before the list overwrites
                        ' PrecioIngreso, so the discount can be worked back below.
                        PrecioTmp = PrecioIngreso * (1 + (PorcentajeDR1 / 100))
                        ' Above the volume threshold, and only when a volume type is set, the
                        ' volume price replaces the normal list values.
                        If CantidadIngreso > DefProd.Prod_LPCantVol And DefProd.Prod_LPTipoVol <> "" Then
                            'cambio producto lleva a nueva cantidad y precio (porque estan unidimensionates)
                            Call LPrecio_SetValuesVol(DefProd.Prod_LPPrecioVol, PorcentajeDR1, UnidadIngreso, CantidadIngreso)
                        Else
                            'cambio producto lleva a nueva cantidad y precio (porque estan unidimensionates)
                            Call LPrecio_SetValues(PrecioIngreso,
                                               PorcentajeDR,
                                               PorcentajeDR1,
                                               PorcentajeDR2,
                                               PorcentajeDR3,
                                               PorcentajeDR4,
                                               PorcentajeDR5,
                                               UnidadIngreso,
                                               CantidadIngreso)
                        End If

                        ' Offer products keep their existing list price. Others take
                        ' Prod_LPPrecioI converted to the base currency.
                        DefProd.Prod_PrecioListaP = Math.Round(IIf(DefProd.Prod_IsOferta, DefProd.Prod_PrecioListaP, DefProd.Prod_LPPrecioI) * Documento.Paridad, ParamGeneral.DecimalesMonedaBase)

                        ' An empty list currency means the product was not found in the list. The
                        ' user is told, and pricing continues.
                        If DefProd.Prod_LPMoneda = "" Then
                            VB.MsgBox("Producto '" & producto & "' no está en la lista de precios",
                                      MsgBoxStyle.Information)
                        End If
                        ' Recomputes the first discount so the list price reproduces the price
                        ' entered before: PrecioTmp 95 over Prod_LPPrecioI 100 gives -5.00. The
                        ' Prod_LPPrecioI > 0 test guards that division.
                        If IsRetainPrecio And DefProd.Prod_LPPrecioI > 0 And DefProd.Prod_LPMaxDesc <> 0 And Not DefProd.Prod_IsOferta Then ' Permito cambiar porc descuento

                            PorcentajeDR1 = Math.Round((PrecioTmp / DefProd.Prod_LPPrecioI - 1) * 100, 2)
                            PrecioIngreso = DefProd.Prod_LPPrecioI
                            ' A positive maximum caps the percentage from above. A negative
                            ' maximum bounds it from below: with a maximum of -10, a computed -15
                            ' becomes -10.
                            If DefProd.Prod_LPMaxDesc > 0 Then
                                If PorcentajeDR1 > DefProd.Prod_LPMaxDesc Then
                                    PorcentajeDR1 = DefProd.Prod_LPMaxDesc
                                End If
                            Else
                                If PorcentajeDR1 < DefProd.Prod_LPMaxDesc Then
                                    PorcentajeDR1 = DefProd.Prod_LPMaxDesc
                                End If
                            End If
                        End If
                    End If
                End If


                ' Without an offer, the list values are applied again. isPrecioNeto is then False,
                ' so the tax step below does not add tax a second time.
                If Documento.CurTipoDocto.ListaPrecio And DefProd.Prod_PrecioOferta = 0 Then
                    Call LPrecio_SetValues(PrecioIngreso,
                                           PorcentajeDR,
                                           PorcentajeDR1,
                                           PorcentajeDR2,
                                           PorcentajeDR3,
                                           PorcentajeDR4,
                                           PorcentajeDR5,
                                           UnidadIngreso,
                                           CantidadIngreso)
                    isPrecioNeto = False

                    ' In the base currency, a missing list price falls back to Prod_LPPrecio
                    ' unconverted. Otherwise Prod_LPPrecioI is converted: 2.5 at Paridad 800 gives
                    ' 2000.
                    If DefProd.Prod_LPMoneda = ParamGeneral.MonedaBase Then

                        DefProd.Prod_PrecioListaP = IIf(DefProd.Prod_PrecioListaP = 0, DefProd.Prod_LPPrecio, DefProd.Prod_PrecioListaP)
                    Else
                        DefProd.Prod_PrecioListaP = FuncGeneral.RoundB(IIf(DefProd.Prod_PrecioListaP = 0, DefProd.Prod_LPPrecioI, DefProd.Prod_PrecioListaP) * Documento.Paridad, ParamGeneral.DecimalesMonedaBase)
                    End If

                End If
                ' When the reapply step above did not run, isPrecioNeto keeps whatever value it
                ' already had on the line.
                If isPrecioNeto And Documento.CurTipoDocto.ImptoIncluido Then
                    PrecioIngreso = Math.Round(PrecioIngreso * (1 + TabImpto(0).TasaAcum) + TabImpto(0).FijoAcum, ParamGeneral.DecimalesPrecioMoneda)
                End If
            Else
                ' Lines valued from an origin document rerun the list with their stored list price
                ' and no discounts, only to refresh the base-currency list price. PrecioIngreso is
                ' not changed here.
                If Documento.CurTipoDocto.ListaPrecio And Not DefProd.Prod_IsOferta Then
                    Call LPrecio_SetValues(DefProd.Prod_PrecioListaP,
                                           0,
                                           0,
                                           0,
                                           0,
                                           0,
                                           0,
                                           UnidadIngreso,
                                           CantidadIngreso)
                    DefProd.Prod_PrecioListaP = Math.Round(DefProd.Prod_PrecioListaP * Documento.Paridad, ParamGeneral.DecimalesMonedaBase)

                End If
            End If
            If Documento.CurTipoDocto.IsFiscal Then
                ' Fiscal documents use whole-number prices. Math.Round without a mode rounds
                ' halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
                PrecioIngreso = Math.Round(PrecioIngreso)
            End If

            ' The flag is cleared before the totals are recalculated. The insert path also runs
            ' CalculateAll afterwards, which PostReadProductos does not.
            swValidaProd = False
            Call Calc_Update(Me, Documento, calc, False)
            calc.CalculateAll()

        End Sub

        ''' <summary>
        ''' Checks a line after its product data is read. It enforces the simple-detail rules, then
        ''' compares the line's price and discount against the price list and, unless values are
        ''' kept, resets what differs.
        ''' </summary>
        Public Sub PostReadProductos()
            swValidaProd = True
            Dim Msg As String
            Dim PorcentajeDRTmp As Double
            ' Any per-level maximum means the product sets its own discount limits, so the
            ' no-discount check below is skipped.
            Dim HandlePorcDRByProduct As Boolean = (DefProd.Prod_LPMaxDesc1 <> 0 Or DefProd.Prod_LPMaxDesc2 <> 0 Or DefProd.Prod_LPMaxDesc3 <> 0 Or DefProd.Prod_LPMaxDesc4 <> 0 Or DefProd.Prod_LPMaxDesc5 <> 0)

            With Documento.CurTipoDocto
                If Not .ProdSerie Then
                    Serie = ""
                End If
                If Not .ProdLote Then
                    Lote = ""
                End If
                If Not .ProdFechaVcto Then
                    FechaVcto = CDate("01/01/1900")
                End If
                ' Warns when the unit, the quantity or PorcentajeDR breaks the simple-detail
                ' rules, then forces them in all cases. Here the first discount is folded into
                ' PrecioIngreso rather than into precio.
                If .DetalleSimple Then
                    If UnidadIngreso <> DefProd.Prod_Unidad Or ((CantidadIngreso <> 0 And CantidadIngreso <> 1) Or PorcentajeDR <> 0) Then
                        VB.MsgBox("Producto " & producto & " con datos inválidos o no permitidos para este tipo de documento (Unidad, Cantidad, %DR)" & vbCrLf & vbCrLf & "Se ajustarán los valores", MsgBoxStyle.Exclamation, Documento.NombreAPP)
                    End If
                    UnidadIngreso = DefProd.Prod_Unidad
                    If Not CantidadIngreso = 0 Then
                        CantidadIngreso = 1
                    End If
                    If Not PorcentajeDR1 = 0 Then
                        PrecioIngreso = PrecioIngreso * (1 + (PorcentajeDR1 / 100))
                    End If
                    PorcentajeDR1 = 0
                End If
            End With

            If DefProd.Prod_Costo = 0 Then
                DefProd.Prod_Costo = DefProd.Prod_CostoEstandar
            End If

            If DefProd.Prod_CostoEstandar = 0 Then
                DefProd.Prod_CostoEstandar = DefProd.Prod_Costo
            End If


            DefProd.Prod_LPId = Documento.ListaPrecioID
            If DefProd.Prod_UnidadAlt = DefProd.Prod_Unidad Then
                DefProd.Prod_UnidadAlt = ""
            End If
            Get_TabImpto(True, True)
            If Documento.CurTipoDocto.ListaPrecio And Not DefProd.Prod_DoctoOrigenVal Then


                Dim Unidad As String
                Dim CantIng As Double
                Dim PrecioLista As Double
                Dim PorcDRLista As Double

                Unidad = UnidadIngreso
                CantIng = CantidadIngreso
                ' With dynamic-unit invoicing, the dynamic unit value stands in for the quantity
                ' in the list lookup and the interval discount.
                If Documento.CurTipoDocto.UniMedDynamicFac Then
                    CantIng = UniMedDynamic
                End If
                ' Passes locals in the price and discount slots rather than the line's own fields.
                ' This keeps PrecioIngreso and PorcentajeDR1 out of the call, so the checks below
                ' can compare them with the list.
                Call LPrecio_SetValues(PrecioLista, 0, PorcDRLista, 0, 0, 0, 0,
                                       Unidad,
                                       CantIng)
                'sw de mensaje porc dr
                Dim swChangePorcDRInGrid As Integer
                Dim swChangePrecioInGrid As Integer
                Dim swChangeRecPrecioInGrid As Integer
                Dim swChangeIntervaloInGrid As Integer
                swChangePorcDRInGrid = 0
                swChangePrecioInGrid = 0
                swChangeRecPrecioInGrid = 0
                swChangeIntervaloInGrid = 0
                ' The checks run only for a document being issued and not yet issued, or for a
                ' non-issuing, valued document that is not centralized.
                If (Documento.Emision And Not Documento.Emitido) Or (Not Documento.Emision And Documento.centraliza <> "S" And Documento.CurTipoDocto.Valorizado) Then
                    Msg = "Producto " & producto & " ha sufrido las siguientes modificaciones" & vbNewLine
                    CambiaPorc = True
                    ' A set price list with no maximum discount and no per-level maximums means
                    ' the product accepts no discount. Any nonzero first discount is flagged.
                    If Documento.ListaPrecio <> "" And DefProd.Prod_LPMaxDesc = 0 And PorcentajeDR1 <> 0 And Not HandlePorcDRByProduct Then ' No Permito cambiar porc descuento
                        swChangePorcDRInGrid = 1
                        Msg = " - Producto no acepta Descuentos o Recargos " & vbNewLine
                    End If
                    If DefProd.Prod_PrecioOferta > 0 Then
                        'Si el precio es distinto, este precio queda protegido ...
                        Call LPrecio_SetValuesVol(DefProd.Prod_PrecioOferta, PorcentajeDR1, UnidadIngreso, CantidadIngreso)
                        PrecioIngreso = DefProd.Prod_LPPrecioI
                    Else
                        ' With a volume type, TipoTramo "L" compares the entered quantity against
                        ' the threshold. "D" first fetches the bracket price for CantIng, which
                        ' needs Prod_TipoTramoDif, and compares CantIng. Any other value leaves
                        ' the list price unchanged.
                        If Len(DefProd.Prod_LPTipoVol) <> 0 Then
                            'cambio producto lleva a nueva cantidad y precio (porque estan unidimensionates)
                            If DefProd.Prod_TipoTramo = "L" Then
                                If CantidadIngreso > DefProd.Prod_LPCantVol And DefProd.Prod_LPTipoVol <> "" Then
                                    'cambio producto lleva a nueva cantidad y precio (porque estan unidimensionates)
                                    Call LPrecio_SetValuesVol(DefProd.Prod_LPPrecioVol, PorcentajeDR1, UnidadIngreso, CantidadIngreso)
                                Else
                                    Call LPrecio_SetValuesVol(DefProd.Prod_LPPrecio, PorcentajeDR1, UnidadIngreso, CantidadIngreso)
                                End If
                            ElseIf DefProd.Prod_TipoTramo = "D" Then
                                If DefProd.Prod_TipoTramoDif <> "" Then
                                    DefProd.Prod_LPPrecioVol = Me.LisPrecioObtieneTramo(Me.producto, DefProd.Prod_LPId, DefProd.Prod_TipoTramoDif, CantIng, DefProd.Prod_PrecioListaP, DefProd.Prod_FechaVigenciaLp)
                                    If CantIng > DefProd.Prod_LPCantVol And DefProd.Prod_LPTipoVol <> "" Then
                                        'cambio producto lleva a nueva cantidad y precio (porque estan unidimensionates)
                                        Call LPrecio_SetValuesVol(DefProd.Prod_LPPrecioVol, PorcentajeDR1, UnidadIngreso, CantidadIngreso)
                                    Else
                                        Call LPrecio_SetValuesVol(DefProd.Prod_LPPrecio, PorcentajeDR1, UnidadIngreso, CantidadIngreso)
                                    End If
                                End If
                            End If
                            PrecioIngreso = DefProd.Prod_LPPrecioI
                        End If
                        ' When the volume branch ran, PrecioIngreso was just set to
                        ' Prod_LPPrecioI. This flag can therefore fire only on the path without a
                        ' volume type.
                        If Documento.ListaPrecio <> "" And PrecioIngreso <> DefProd.Prod_LPPrecioI Then ' Permito cambiar porc descuento
                            swChangePrecioInGrid = 1
                            Msg = Msg & " - Precio distinto al de lista de Precios " & vbNewLine
                        End If
                        If DefProd.Prod_LpIntervalo <> 0 Then
                            ' The interval discount is whole intervals times the percentage.
                            ' CantIng 25 with interval 10 and 2 per interval gives Int(2.5) × 2 =
                            ' 4.
                            PorcentajeDRTmp = VB.Int((CantIng) / DefProd.Prod_LpIntervalo) * DefProd.Prod_LPPorcInt
                            If Documento.ListaPrecio <> "" And (PorcentajeDRTmp <> PorcentajeDR1 And PorcentajeDR1 <> DefProd.Prod_LPMaxDesc) Then ' Permito cambiar porc descuento
                                swChangeIntervaloInGrid = 1
                                Msg = Msg & " - Intervalo o Porcentaje Intervalo modificado." & vbNewLine
                            End If
                        End If
                    End If
                End If

                ' Flagged changes are applied only when the line does not keep its values. An
                ' interval change puts the interval discount in the first level and clears levels
                ' two to five.
                If swChangePorcDRInGrid + swChangePrecioInGrid + swChangeIntervaloInGrid + swChangeRecPrecioInGrid > 0 Then
                    If Not ConservaValores Then
                        If swChangePorcDRInGrid = 1 Then
                            PorcentajeDR1 = 0
                        End If

                        If swChangePrecioInGrid = 1 Or swChangeRecPrecioInGrid = 1 Then
                            ' Resets to Prod_LPPrecio, not to Prod_LPPrecioI as compared above.
                            PrecioIngreso = DefProd.Prod_LPPrecio
                        End If

                        If swChangeIntervaloInGrid = 1 Then
                            PorcentajeDR1 = PorcentajeDRTmp
                            PorcentajeDR2 = 0
                            PorcentajeDR3 = 0
                            PorcentajeDR4 = 0
                            PorcentajeDR5 = 0
                        End If

                        CambiaPorc = True
                    End If
                End If

            End If

            ' Recalculates without CalculateAll, unlike PostInsertFrom.
            swValidaProd = False
            Call Calc_Update(Me, Documento, calc, False)
        End Sub

        ''' <summary>
        ''' Removal needs no field cleanup and only delegates to Calc_Remove.
        ''' </summary>
        Public Sub PostRemove()
            Calc_Remove()
        End Sub

    End Class

End Namespace
