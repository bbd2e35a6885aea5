' Validates one field of a document detail line before it is accepted. The column name passed in
' picks the rules, which read the line's own state (entered price, entry unit, stored
' discount/surcharge slots, posted quantities) along with the document, its document type, its POS
' register and the product definition in DefProd. Each rejection writes a Spanish message into the
' shared MsgErrorInt field, and the Boolean result is whether MsgErrorInt is empty at the end.
' Percentage and price columns are compared with the list price or the offer price, where the
' product's maximum percentage is a ceiling when positive and a floor when zero or negative.
' Option Compare Text makes every string comparison here case-insensitive, including the Select
' Case column names and the document-type names.
Option Compare Text

Imports System.Data.OleDb
Imports elvavelBLComercialCore.elvavelBLComercialCore
Imports elvavelFunctionsUtil.elvavelFunctionsUtil
Imports elvavelFunctionsParameters.elvavelFunctionsParameters
Imports elvavelFunctionsMatemat.elvavelFunctionsMatemat
Imports brimeMex.brimeMex

Namespace elvavelBLPOSCore
    Partial Public Class elvavelDocumentoD : Implements brimeMex.brimeMex.IDocumentoD
        ''' <summary>
        ''' Returns True when varValue is acceptable for Column and False otherwise; an Exit
        ''' Function inside a case leaves the Boolean default, False, as the result. For percentage
        ''' columns, descLinN picks the path: True applies only the per-line cap on the value's
        ''' magnitude, False applies the price checks against list or offer price. NotNull marks the
        ''' field as required, so empty text, a zero price or quantity, or the no-date sentinel
        ''' count as missing only when it is True. varValue is late-bound, so comparisons follow the
        ''' type the caller passes.
        ''' </summary>
        Private Function Valida_Col(ByVal descLinN As Boolean, ByVal Column As String, ByVal varValue As Object, Optional ByVal NotNull As Boolean = False) As Boolean
            ' Local buffer read only by the Len test in the CantidadIngreso case; it is separate
            ' from MsgErrorInt, so messages written to MsgErrorInt do not change that test.
            Dim MsgError As String = ""
            ' Information text, not an error: only the Bodega case fills it, and it is shown in a
            ' message box at the end only when validation passed.
            Dim bodyMsg As String = ""

            ' Column names match case-insensitively under Option Compare Text; a name with no Case
            ' here runs no check, and the result then reflects only what MsgErrorInt already
            ' holds.
            Select Case Column
                ' Single percentage for the whole line; in the formula PrecioIngreso * (1 + v /
                ' 100) negative values lower the price and positive values raise it.
                Case "Porcentaje"
                    ' Accepts values strictly above -101 up to and including 9999: -101 fails,
                    ' -100.5 and 9999 pass, 9999.01 fails. This range test runs before any price
                    ' arithmetic, so the later checks never see values outside it.
                    If varValue <= -101 Or varValue > 9999 Then
                        MsgErrorInt = "% Descuento/Recargo Inválido"
                        ' Leaving here returns False and skips the information box at the end of
                        ' the function.
                        Exit Function
                    End If
                    ' Per-line path (descLinN True on a price-list document type): only the
                    ' magnitude is capped, so with Prod_LPMaxDesc 15 both -20 and +20 fail (20 >
                    ' 15) while -15 passes. All the price checks below require descLinN False, so
                    ' they never run on this path.
                    If CBool((Documento.CurTipoDocto.ListaPrecio And descLinN) _
                                And Math.Abs(varValue) > Math.Abs(DefProd.Prod_LPMaxDesc)) Then
                        ' The message quotes the product's cap as stored, so a cap of 15 reads as
                        ' 15 %.
                        MsgErrorInt = "% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc & " % "
                        Exit Function
                    End If

                    'Valida Precio minimo y maximo
                    If CBool(Documento.CurTipoDocto.ListaPrecio And DefProd.Prod_PrecioOferta = 0 _
                             And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                             And descLinN = False) Then

                        ' Reached for list-price document types when the product has no offer
                        ' price, the line is not locked to a source document (Prod_DoctoOrigenVal
                        ' False or SecuenciaOrigen 0), and descLinN is False; PrecioIngreso here
                        ' is the line's stored entered price, not the value being validated.
                        Dim PrecioIngresoCalc As Double

                        ' Example: PrecioIngreso 1000 with varValue -25 gives 1000 * 0.75 = 750.
                        PrecioIngresoCalc = PrecioIngreso * (1 + (varValue / 100))
                        ' Limit derived from the list price: Prod_LPPrecioI 1000 with
                        ' Prod_LPMaxDesc 10 gives a ceiling of 1100, and with Prod_LPMaxDesc -20 a
                        ' floor of 800. The same field acts as ceiling or floor depending on its
                        ' sign, as chosen next.
                        Dim Precio As Double = DefProd.Prod_LPPrecioI * (1 + (DefProd.Prod_LPMaxDesc / 100))

                        ' A positive Prod_LPMaxDesc bounds only surcharges: against the 1100
                        ' ceiling, varValue 15 on 1000 gives 1150 and fails, while any discount
                        ' passes this test.
                        If DefProd.Prod_LPMaxDesc > 0 Then
                            ' Both sides are rounded to 8 decimals so floating-point noise from
                            ' the multiplications cannot raise the message when the computed price
                            ' equals the limit exactly.
                            If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(Precio, 8)) Then
                                ' An empty format string renders the limit in its general form,
                                ' while the list price uses the configured price format.
                                MsgErrorInt = "Recargo no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        Else
                            ' A zero or negative Prod_LPMaxDesc makes the limit a floor: against
                            ' the 800 floor, varValue -25 on 1000 gives 750 and fails unless the
                            ' register's PmaxLP flag is set. PmaxLP waives only this floor, never
                            ' the ceiling above. With Prod_LPMaxDesc 0 the floor equals the list
                            ' price, so any discount is refused.
                            If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(Precio, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                MsgErrorInt = "Descuento no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        End If
                    Else
                        'Valida Precio minimo y maximo
                        If CBool(DefProd.Prod_PrecioOferta > 0 _
                                 And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                                 And descLinN = False) Then
                            ' The Else is reached whenever the list-price test fails, including
                            ' document types without ListaPrecio. The outer test still admits a
                            ' locked-origin product when SecuenciaOrigen is 0, but this inner test
                            ' limits the offer check to products with Prod_DoctoOrigenVal False.
                            If DefProd.Prod_DoctoOrigenVal = False Then
                                Dim Precio As Double, PrecioIngresoCalc As Double

                                ' The offer price starts in the product's base unit.
                                Precio = DefProd.Prod_PrecioOferta
                                ' When the line is entered in the alternate unit and the factor is
                                ' nonzero, the offer price is scaled up. Example: offer 500 with
                                ' Prod_FactorAlt 12 becomes 6000.
                                If UnidadIngreso = DefProd.Prod_UnidadAlt And DefProd.Prod_FactorAlt <> 0 Then
                                    ' Document types with UniMedDynamic skip the scaling and keep
                                    ' the base-unit offer price.
                                    If Not Documento.CurTipoDocto.UniMedDynamic Then
                                        Precio *= DefProd.Prod_FactorAlt
                                    End If
                                End If
                                ' The offer price is divided by the document's Paridad and then by
                                ' its TasaAcum, with rounding to DecimalesPrecioMoneda after each
                                ' division so the comparison uses the same decimals as displayed
                                ' prices. With both at 1, the 6000 stays 6000.
                                Precio = Math.Round(Precio / Documento.Paridad, ParamGeneral.DecimalesPrecioMoneda)
                                Precio = Math.Round(Precio / Documento.TasaAcum, ParamGeneral.DecimalesPrecioMoneda)

                                ' Same adjusted-price formula as the list path, applied to the
                                ' line's stored entered price.
                                PrecioIngresoCalc = PrecioIngreso * (1 + (varValue / 100))

                                Dim PrecioLista As Double
                                ' Offer-based limit with the same sign rule: offer 6000 and
                                ' Prod_LPMaxDesc 5 give a 6300 ceiling, and -10 gives a 5400
                                ' floor.
                                PrecioLista = Precio * (1 + (DefProd.Prod_LPMaxDesc / 100))

                                If DefProd.Prod_LPMaxDesc > 0 Then
                                    ' Against the 6300 ceiling, PrecioIngreso 6000 with varValue 8
                                    ' gives 6480 and fails.
                                    If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(PrecioLista, 8)) Then
                                        ' The offer messages quote the converted Precio rather
                                        ' than Prod_PrecioOferta, so the user sees the price in
                                        ' the line's unit and precision.
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de Oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                Else
                                    ' Floor case, waived by PmaxLP: PrecioIngreso 6000 with
                                    ' varValue -15 gives 5100, below the 5400 floor, and fails.
                                    If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(PrecioLista, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la Oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Slot 1 of five discount/surcharge slots. Unlike Porcentaje, the price checks
                ' apply the sum of all five slots, with the candidate standing in for slot 1. The
                ' range and per-line cap checks look only at the candidate.
                Case "PorcentajeDR1"
                    ' SumaDR is declared Object, so the additions are late-bound and follow the
                    ' runtime types of the stored slot values.
                    Dim SumaDR As Object, PrecioIngresoCalc As Double
                    ' Slots add rather than compound: candidate -5 with slot 2 at -10 and the rest
                    ' at 0 gives -15, so a price of 1000 is tested as 850, not as 1000 * 0.95 *
                    ' 0.90 = 855.
                    SumaDR = varValue + PorcentajeDR2 + PorcentajeDR3 + PorcentajeDR4 + PorcentajeDR5
                    ' Same accepted range as Porcentaje, applied to the candidate alone; five
                    ' slots each at -100 would each pass here.
                    If varValue <= -101 Or varValue > 9999 Then
                        MsgErrorInt = "% Descuento/Recargo Inválido"
                        Exit Function
                    End If
                    ' The per-line cap for slot 1 comes from Prod_LPMaxDesc1, not Prod_LPMaxDesc,
                    ' and again compares magnitudes only.
                    If CBool((Documento.CurTipoDocto.ListaPrecio And descLinN) _
                                And Math.Abs(varValue) > Math.Abs(DefProd.Prod_LPMaxDesc1)) Then
                        MsgErrorInt = "% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc1 & " % "
                        Exit Function
                    End If

                    'Valida Precio minimo y maximo
                    If CBool(Documento.CurTipoDocto.ListaPrecio And DefProd.Prod_PrecioOferta = 0 _
                             And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                             And descLinN = False) Then
                        ' The adjusted price uses the summed percentage: PrecioIngreso 1000 with
                        ' SumaDR -15 gives 850.
                        PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))
                        ' The list-price limit still uses the product-wide Prod_LPMaxDesc, so the
                        ' combined adjustment of all slots is held to one limit. The slot-specific
                        ' caps apply only on the per-line path.
                        Dim Precio As Double = DefProd.Prod_LPPrecioI * (1 + (DefProd.Prod_LPMaxDesc / 100))

                        If DefProd.Prod_LPMaxDesc > 0 Then
                            If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(Precio, 8)) Then
                                MsgErrorInt = "Recargo no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        Else
                            ' With Prod_LPMaxDesc -10 the floor is 900, so the 850 from the
                            ' example fails unless PmaxLP is set.
                            If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(Precio, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                MsgErrorInt = "Descuento no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        End If
                    Else
                        'Valida Precio minimo y maximo
                        If CBool(DefProd.Prod_PrecioOferta > 0 _
                                 And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                                 And descLinN = False) Then
                            ' The offer check for slot 1 follows the Porcentaje offer path step
                            ' for step, with SumaDR in place of the single percentage.
                            If DefProd.Prod_DoctoOrigenVal = False Then
                                Dim Precio As Double

                                Precio = DefProd.Prod_PrecioOferta
                                If UnidadIngreso = DefProd.Prod_UnidadAlt And DefProd.Prod_FactorAlt <> 0 Then
                                    If Not Documento.CurTipoDocto.UniMedDynamic Then
                                        Precio *= DefProd.Prod_FactorAlt
                                    End If
                                End If
                                Precio = Math.Round(Precio / Documento.Paridad, ParamGeneral.DecimalesPrecioMoneda)
                                Precio = Math.Round(Precio / Documento.TasaAcum, ParamGeneral.DecimalesPrecioMoneda)

                                ' Example: offer-based Precio 6000 and SumaDR -15 give 5100, which
                                ' fails against a 5400 floor.
                                PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))

                                Dim PrecioLista As Double
                                ' The offer limit, like the list limit, comes from Prod_LPMaxDesc
                                ' rather than this slot's own cap.
                                PrecioLista = Precio * (1 + (DefProd.Prod_LPMaxDesc / 100))

                                If DefProd.Prod_LPMaxDesc > 0 Then
                                    If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(PrecioLista, 8)) Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de Oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                Else
                                    If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(PrecioLista, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la Oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Slot 2: the sum replaces PorcentajeDR2 with the candidate and adds the stored
                ' slots 1, 3, 4 and 5. The checks otherwise match slot 1, with Prod_LPMaxDesc2 as
                ' the per-line cap.
                Case "PorcentajeDR2"
                    Dim SumaDR As Object, PrecioIngresoCalc As Double
                    SumaDR = varValue + PorcentajeDR1 + PorcentajeDR3 + PorcentajeDR4 + PorcentajeDR5
                    If varValue <= -101 Or varValue > 9999 Then
                        MsgErrorInt = "% Descuento/Recargo Inválido"
                        Exit Function
                    End If
                    ' Magnitude of the candidate against Prod_LPMaxDesc2; with a cap of 8, both 9
                    ' and -9 fail.
                    If CBool((Documento.CurTipoDocto.ListaPrecio And descLinN) _
                                And Math.Abs(varValue) > Math.Abs(DefProd.Prod_LPMaxDesc2)) Then
                        MsgErrorInt = "% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc2 & " % "
                        Exit Function
                    End If
                    'Valida Precio minimo y maximo
                    If CBool(Documento.CurTipoDocto.ListaPrecio And DefProd.Prod_PrecioOferta = 0 _
                             And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                             And descLinN = False) Then
                        ' Example: stored slot 1 at -5 and slot 3 at -5 with candidate -10 give
                        ' SumaDR -20, so 1000 is tested as 800.
                        PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))
                        Dim Precio As Double = DefProd.Prod_LPPrecioI * (1 + (DefProd.Prod_LPMaxDesc / 100))

                        If DefProd.Prod_LPMaxDesc > 0 Then
                            If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(Precio, 8)) Then
                                MsgErrorInt = "Recargo no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        Else
                            If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(Precio, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                MsgErrorInt = "Descuento no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        End If
                    Else
                        'Valida Precio minimo y maximo
                        If CBool(DefProd.Prod_PrecioOferta > 0 _
                                 And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                                 And descLinN = False) Then
                            ' The offer path is the same as for slot 1; only the stored slots that
                            ' go into SumaDR differ.
                            If DefProd.Prod_DoctoOrigenVal = False Then
                                Dim Precio As Double

                                Precio = DefProd.Prod_PrecioOferta
                                If UnidadIngreso = DefProd.Prod_UnidadAlt And DefProd.Prod_FactorAlt <> 0 Then
                                    If Not Documento.CurTipoDocto.UniMedDynamic Then
                                        Precio *= DefProd.Prod_FactorAlt
                                    End If
                                End If
                                Precio = Math.Round(Precio / Documento.Paridad, ParamGeneral.DecimalesPrecioMoneda)
                                Precio = Math.Round(Precio / Documento.TasaAcum, ParamGeneral.DecimalesPrecioMoneda)

                                ' SumaDR here already includes the candidate, so the test covers
                                ' the line's full combined adjustment after this edit.
                                PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))

                                Dim PrecioLista As Double
                                PrecioLista = Precio * (1 + (DefProd.Prod_LPMaxDesc / 100))

                                If DefProd.Prod_LPMaxDesc > 0 Then
                                    If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(PrecioLista, 8)) Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de Oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                Else
                                    If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(PrecioLista, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la Oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Slot 3: the candidate is added to stored slots 1, 2, 4 and 5, and
                ' Prod_LPMaxDesc3 is the per-line cap.
                Case "PorcentajeDR3"
                    Dim SumaDR As Object, PrecioIngresoCalc As Double
                    SumaDR = varValue + PorcentajeDR1 + PorcentajeDR2 + PorcentajeDR4 + PorcentajeDR5
                    If varValue <= -101 Or varValue > 9999 Then
                        MsgErrorInt = "% Descuento/Recargo Inválido"
                        Exit Function
                    End If
                    If CBool((Documento.CurTipoDocto.ListaPrecio And descLinN) _
                                And Math.Abs(varValue) > Math.Abs(DefProd.Prod_LPMaxDesc3)) Then
                        MsgErrorInt = "% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc3 & " % "
                        Exit Function
                    End If
                    'Valida Precio minimo y maximo
                    If CBool(Documento.CurTipoDocto.ListaPrecio And DefProd.Prod_PrecioOferta = 0 _
                             And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                             And descLinN = False) Then
                        ' Surcharge example: SumaDR 12 on 1000 gives 1120, above the 1100 ceiling
                        ' from Prod_LPMaxDesc 10, so it fails.
                        PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))
                        Dim Precio As Double = DefProd.Prod_LPPrecioI * (1 + (DefProd.Prod_LPMaxDesc / 100))

                        If DefProd.Prod_LPMaxDesc > 0 Then
                            If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(Precio, 8)) Then
                                MsgErrorInt = "Recargo no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        Else
                            If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(Precio, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                MsgErrorInt = "Descuento no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        End If
                    Else
                        'Valida Precio minimo y maximo
                        If CBool(DefProd.Prod_PrecioOferta > 0 _
                                 And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                                 And descLinN = False) Then
                            ' Same offer-price conversion and limits as the other slots.
                            If DefProd.Prod_DoctoOrigenVal = False Then
                                Dim Precio As Double

                                Precio = DefProd.Prod_PrecioOferta
                                If UnidadIngreso = DefProd.Prod_UnidadAlt And DefProd.Prod_FactorAlt <> 0 Then
                                    If Not Documento.CurTipoDocto.UniMedDynamic Then
                                        Precio *= DefProd.Prod_FactorAlt
                                    End If
                                End If
                                Precio = Math.Round(Precio / Documento.Paridad, ParamGeneral.DecimalesPrecioMoneda)
                                Precio = Math.Round(Precio / Documento.TasaAcum, ParamGeneral.DecimalesPrecioMoneda)

                                PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))

                                Dim PrecioLista As Double
                                PrecioLista = Precio * (1 + (DefProd.Prod_LPMaxDesc / 100))

                                If DefProd.Prod_LPMaxDesc > 0 Then
                                    If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(PrecioLista, 8)) Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de Oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                Else
                                    If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(PrecioLista, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la Oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Slot 4: the candidate is added to stored slots 1, 2, 3 and 5, and
                ' Prod_LPMaxDesc4 is the per-line cap.
                Case "PorcentajeDR4"
                    Dim SumaDR As Object, PrecioIngresoCalc As Double
                    SumaDR = varValue + PorcentajeDR1 + PorcentajeDR2 + PorcentajeDR3 + PorcentajeDR5
                    If varValue <= -101 Or varValue > 9999 Then
                        MsgErrorInt = "% Descuento/Recargo Inválido"
                        Exit Function
                    End If
                    If CBool((Documento.CurTipoDocto.ListaPrecio And descLinN) _
                                And Math.Abs(varValue) > Math.Abs(DefProd.Prod_LPMaxDesc4)) Then
                        MsgErrorInt = "% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc4 & " % "
                        Exit Function
                    End If
                    'Valida Precio minimo y maximo
                    If CBool(Documento.CurTipoDocto.ListaPrecio And DefProd.Prod_PrecioOferta = 0 _
                             And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                             And descLinN = False) Then
                        ' Example: SumaDR 0 leaves the price unchanged, so with a floor from
                        ' Prod_LPMaxDesc 0 an unchanged list price passes (equal is not below).
                        PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))
                        Dim Precio As Double = DefProd.Prod_LPPrecioI * (1 + (DefProd.Prod_LPMaxDesc / 100))

                        If DefProd.Prod_LPMaxDesc > 0 Then
                            If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(Precio, 8)) Then
                                MsgErrorInt = "Recargo no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        Else
                            If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(Precio, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                MsgErrorInt = "Descuento no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        End If
                    Else
                        'Valida Precio minimo y maximo
                        If CBool(DefProd.Prod_PrecioOferta > 0 _
                                 And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                                 And descLinN = False) Then
                            ' Same offer-price conversion and limits as the other slots.
                            If DefProd.Prod_DoctoOrigenVal = False Then
                                Dim Precio As Double

                                Precio = DefProd.Prod_PrecioOferta
                                If UnidadIngreso = DefProd.Prod_UnidadAlt And DefProd.Prod_FactorAlt <> 0 Then
                                    If Not Documento.CurTipoDocto.UniMedDynamic Then
                                        Precio *= DefProd.Prod_FactorAlt
                                    End If
                                End If
                                Precio = Math.Round(Precio / Documento.Paridad, ParamGeneral.DecimalesPrecioMoneda)
                                Precio = Math.Round(Precio / Documento.TasaAcum, ParamGeneral.DecimalesPrecioMoneda)

                                PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))

                                Dim PrecioLista As Double
                                PrecioLista = Precio * (1 + (DefProd.Prod_LPMaxDesc / 100))

                                If DefProd.Prod_LPMaxDesc > 0 Then
                                    If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(PrecioLista, 8)) Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de Oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                Else
                                    If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(PrecioLista, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la Oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Slot 5: the candidate is added to stored slots 1 through 4, and Prod_LPMaxDesc5
                ' is the per-line cap.
                Case "PorcentajeDR5"
                    Dim SumaDR As Object, PrecioIngresoCalc As Double
                    SumaDR = varValue + PorcentajeDR1 + PorcentajeDR2 + PorcentajeDR3 + PorcentajeDR4
                    If varValue <= -101 Or varValue > 9999 Then
                        MsgErrorInt = "% Descuento/Recargo Inválido"
                        Exit Function
                    End If
                    If CBool((Documento.CurTipoDocto.ListaPrecio And descLinN) _
                                And Math.Abs(varValue) > Math.Abs(DefProd.Prod_LPMaxDesc5)) Then
                        MsgErrorInt = "% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc5 & " % "
                        Exit Function
                    End If
                    'Valida Precio minimo y maximo
                    If CBool(Documento.CurTipoDocto.ListaPrecio And DefProd.Prod_PrecioOferta = 0 _
                             And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                             And descLinN = False) Then
                        ' Example: stored slots totalling -30 with candidate +10 give SumaDR -20,
                        ' so 1000 is tested as 800 and meets an 800 floor exactly.
                        PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))
                        Dim Precio As Double = DefProd.Prod_LPPrecioI * (1 + (DefProd.Prod_LPMaxDesc / 100))

                        If DefProd.Prod_LPMaxDesc > 0 Then
                            If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(Precio, 8)) Then
                                MsgErrorInt = "Recargo no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        Else
                            If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(Precio, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                MsgErrorInt = "Descuento no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                       "% del precio de lista" & _
                                       ControlChars.NewLine + ControlChars.NewLine + _
                                       "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                       ")"
                                varValue = ""
                            End If
                        End If
                    Else
                        'Valida Precio minimo y maximo
                        If CBool(DefProd.Prod_PrecioOferta > 0 _
                                 And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                                 And descLinN = False) Then
                            ' Same offer-price conversion and limits as the other slots.
                            If DefProd.Prod_DoctoOrigenVal = False Then
                                Dim Precio As Double

                                Precio = DefProd.Prod_PrecioOferta
                                If UnidadIngreso = DefProd.Prod_UnidadAlt And DefProd.Prod_FactorAlt <> 0 Then
                                    If Not Documento.CurTipoDocto.UniMedDynamic Then
                                        Precio *= DefProd.Prod_FactorAlt
                                    End If
                                End If
                                Precio = Math.Round(Precio / Documento.Paridad, ParamGeneral.DecimalesPrecioMoneda)
                                Precio = Math.Round(Precio / Documento.TasaAcum, ParamGeneral.DecimalesPrecioMoneda)

                                PrecioIngresoCalc = PrecioIngreso * (1 + (SumaDR / 100))

                                Dim PrecioLista As Double
                                PrecioLista = Precio * (1 + (DefProd.Prod_LPMaxDesc / 100))

                                If DefProd.Prod_LPMaxDesc > 0 Then
                                    If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(PrecioLista, 8)) Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de Oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                Else
                                    If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(PrecioLista, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                        MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                               "% del precio de la Oferta " & _
                                               ControlChars.NewLine + ControlChars.NewLine + _
                                               "(precio de oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                               ")"
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' Entered unit price. The accepted range is 0 through MAXCANTIDAD inclusive, and a
                ' negative price fails immediately.
                Case "PrecioIngreso"
                    If varValue < 0 Or varValue > MAXCANTIDAD Then
                        MsgErrorInt = "Precio Inválido"
                        Exit Function
                    End If
                    'Valida precio minimo y maximo
                    If CBool(DefProd.Prod_PrecioOferta > 0 _
                             And (SecuenciaOrigen = 0 Or Not DefProd.Prod_DoctoOrigenVal) _
                             And descLinN = False) Then

                        ' Offer path: needs an offer price, descLinN False, and either no source
                        ' sequence or no origin-value locking. Unlike the percentage columns, it
                        ' has no ListaPrecio requirement and no inner Prod_DoctoOrigenVal test.
                        Dim Precio As Double, PrecioIngresoCalc As Double
                        Precio = DefProd.Prod_PrecioOferta
                        ' Same alternate-unit scaling as the percentage offer checks, so the
                        ' candidate is compared in the unit it was typed in.
                        If UnidadIngreso = DefProd.Prod_UnidadAlt And DefProd.Prod_FactorAlt <> 0 Then
                            If Not Documento.CurTipoDocto.UniMedDynamic Then
                                Precio *= DefProd.Prod_FactorAlt
                            End If
                        End If
                        ' Same division by Paridad and TasaAcum, each rounded to
                        ' DecimalesPrecioMoneda.
                        Precio = Math.Round(Precio / Documento.Paridad, ParamGeneral.DecimalesPrecioMoneda)
                        Precio = Math.Round(Precio / Documento.TasaAcum, ParamGeneral.DecimalesPrecioMoneda)

                        ' The checks run only when the typed price differs from the converted
                        ' offer price and that price is nonzero, so typing exactly the offer price
                        ' passes this branch.
                        If varValue <> Precio And Precio <> 0 Then
                            ' The typed price is combined with the line's current PorcentajeDR, so
                            ' the test applies to the price after the stored adjustment: 110 typed
                            ' with PorcentajeDR -5 is tested as 104.5.
                            PrecioIngresoCalc = varValue * (1 + (PorcentajeDR / 100))
                            ' Offer 100 with Prod_LPMaxDesc 10 gives a 110 ceiling, and with -10 a
                            ' 90 floor.
                            Dim PrecioLista As Double = Precio * (1 + (DefProd.Prod_LPMaxDesc / 100))

                            ' With a positive limit, the adjusted price must stay between the
                            ' offer price and the ceiling: with offer 100 and ceiling 110, 104.5
                            ' passes, 112 fails the first test and 95 fails the second.
                            If DefProd.Prod_LPMaxDesc > 0 Then
                                If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(PrecioLista, 8)) Then
                                    MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                           "% del precio de la oferta " & _
                                           ControlChars.NewLine + ControlChars.NewLine + _
                                           "(precio de Oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                           ")"
                                End If
                                ' The offer price goes through the configured display format and
                                ' back to Double, so the lower bound uses the decimals the user
                                ' sees.
                                If (Math.Round(PrecioIngresoCalc, 8) < CDbl(Format(Precio, ParamGeneral.FormatDecPrecioMoneda))) Then
                                    MsgErrorInt = "El ajuste de Precio no puede disminuir" & _
                                                   ControlChars.NewLine + ControlChars.NewLine + _
                                                   "(precio de oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                                   ")"
                                End If
                            Else
                                ' A zero or negative limit applies only the floor, waived by
                                ' PmaxLP: with offer 100 and Prod_LPMaxDesc -10, an adjusted 85
                                ' fails.
                                If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(PrecioLista, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                    MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                           "% del precio de la Oferta " & _
                                           ControlChars.NewLine + ControlChars.NewLine + _
                                           "(precio de oferta es " & Format(Precio, ParamGeneral.FormatDecPrecioMoneda) & _
                                           ")"
                                End If
                            End If
                        End If
                    Else
                        'Valida precio minimo y maximo
                        If CBool(varValue <> 0 And Documento.CurTipoDocto.ListaPrecio _
                                 And DefProd.Prod_PrecioOferta = 0 _
                                 And (Not DefProd.Prod_DoctoOrigenVal Or SecuenciaOrigen = 0) _
                                 And descLinN = False) Then

                            ' List path: a nonzero typed price on a list-price document type for a
                            ' product without an offer price, under the same origin and descLinN
                            ' conditions as the percentage columns. A typed zero goes to the
                            ' missing-price check instead.
                            Dim PrecioIngresoCalc As Double
                            ' Adjusted by the stored PorcentajeDR, as in the offer path.
                            PrecioIngresoCalc = varValue * (1 + (PorcentajeDR / 100))
                            ' List 1000 with Prod_LPMaxDesc 10 gives an 1100 ceiling, and with -20
                            ' an 800 floor.
                            Dim Precio As Double = DefProd.Prod_LPPrecioI * (1 + (DefProd.Prod_LPMaxDesc / 100))

                            ' With a positive limit, the adjusted price must lie between the list
                            ' price, formatted to its displayed decimals, and the ceiling.
                            If DefProd.Prod_LPMaxDesc > 0 Then
                                If (Math.Round(PrecioIngresoCalc, 8) > Math.Round(Precio, 8)) Then
                                    MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                           "% del precio de lista" & _
                                           ControlChars.NewLine + ControlChars.NewLine + _
                                           "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                           ")"
                                End If
                                ' Example: list 1000 and an adjusted 990 fails as a decrease even
                                ' though it is below the 1100 ceiling.
                                If (Math.Round(PrecioIngresoCalc, 8) < CDbl(Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda))) Then
                                    MsgErrorInt = "El ajuste de Precio no puede disminuir" & _
                                                   ControlChars.NewLine + ControlChars.NewLine + _
                                                   "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                                   ")"
                                End If
                            Else
                                ' A non-positive limit applies only the floor, waived by PmaxLP.
                                If (Math.Round(PrecioIngresoCalc, 8) < Math.Round(Precio, 8)) And Not Documento.CurCajaPOS.PmaxLP Then
                                    MsgErrorInt = "El ajuste de Precio no puede exceder al " & Format(DefProd.Prod_LPMaxDesc, "") & _
                                           "% del precio de lista" & _
                                           ControlChars.NewLine + ControlChars.NewLine + _
                                           "(precio de lista es " & Format(DefProd.Prod_LPPrecioI, ParamGeneral.FormatDecPrecioMoneda) & _
                                           ")"
                                End If
                            End If
                        Else
                            ' Reached when neither price path applies. A zero price is reported
                            ' only for required fields on valued document types (Valorizado) that
                            ' do not allow zero (ValorCero); a nonzero price that reaches here is
                            ' accepted with no further checks.
                            If varValue = 0 And _
                                    Documento.CurTipoDocto.Valorizado And NotNull Then
                                If Not Documento.CurTipoDocto.ValorCero Then
                                    ' The wording depends on ListaPrecio: a list-price document
                                    ' type reports that the product has no price, and any other
                                    ' type asks the user to type one.
                                    MsgErrorInt = IIf(Documento.CurTipoDocto.ListaPrecio, "Producto sin Precio", "Debe ingresar Precio")
                                End If
                            End If
                        End If
                    End If
                ' Quantity in the line's entry unit. The checks in this case do not exit early, so
                ' each later failing test overwrites MsgErrorInt and the last message set is the
                ' one returned.
                Case "CantidadIngreso"
                    ' When ValidaClase() returns True, the zero, sign and MAXCANTIDAD range checks
                    ' are skipped; the checks against posted quantities below still run.
                    If ValidaClase() Then
                        NotNull = False
                    Else
                        ' Fails when a required quantity is zero, when it is negative, or when it
                        ' exceeds MAXCANTIDAD.
                        If (NotNull And varValue = 0) Or varValue < 0 Or varValue > MAXCANTIDAD Then
                            ' Two document types, matched by name case-insensitively, never get
                            ' this message, so they accept such quantities.
                            If Documento.CurTipoDocto.TipoDocto <> "AJUSTE T/INV. UFA" And Documento.CurTipoDocto.TipoDocto <> "MERMA T/INV. UFA" Then
                                MsgErrorInt = "Cantidad Inválida en línea de productos"
                            End If
                        End If
                    End If

                    ' Converted to the base unit so it can be compared with CantidadAsignada: 2
                    ' entered in the alternate unit with Prod_FactorAlt 12 gives 24.
                    Dim Cant As Object
                    If UnidadIngreso = DefProd.Prod_UnidadAlt Then
                        Cant = varValue * DefProd.Prod_FactorAlt
                    Else
                        Cant = varValue
                    End If

                    ' For a posted line (HavePost), the quantity cannot drop below what other
                    ' documents already took from it: with 30 assigned, 24 fails and 36 passes.
                    ' The message shows the typed amount, not the converted one.
                    If HavePost And CantidadAsignada > Cant Then
                        MsgErrorInt = "No es posible modificar la cantidad a " & varValue & " productos ya que existen cantidades asignadas (" & CantidadAsignada & " productos) en otros documentos. "
                    End If

                    'Valida Cantidad
                    If Len(MsgError) = 0 And HavePost Then
                        ' For posted lines the sign is fixed against Save_CantidadIngreso, and
                        ' zero counts with the negatives: 5 to 0 or -3 to 2 fails, while 5 to 8
                        ' passes. The Len test reads the local MsgError, so this check runs
                        ' whenever HavePost is set and can replace a message set above.
                        If (Save_CantidadIngreso <= 0 And varValue > 0) _
                           Or (Save_CantidadIngreso > 0 And varValue <= 0) Then
                            MsgErrorInt = "No se puede cambiar signo de cantidades para una línea referenciada por otro(s) documento(s)"
                        End If
                    End If
                ' A serial number is required only when all four hold: empty text, NotNull, a
                ' document type that tracks serials, and a serialized product.
                Case "Serie"
                    If varValue = "" And NotNull And Documento.CurTipoDocto.ProdSerie And DefProd.Prod_Serie Then
                        MsgErrorInt = "Debe ingresar número de Serie"
                        Exit Function
                    End If
                ' Same rule for lot numbers, using the document type's ProdLote flag and the
                ' product's Prod_Lote flag.
                Case "Lote"
                    If varValue = "" And NotNull And Documento.CurTipoDocto.ProdLote And DefProd.Prod_Lote Then
                        MsgErrorInt = "Debe ingresar número de Lote"
                        Exit Function
                    End If
                ' The value compared next is the sentinel this code treats as no date entered; it
                ' is an error only when NotNull and the document type asks for delivery dates.
                Case "FechaEntrega"
                    If varValue = "01/01/1900" Then
                        If NotNull And Documento.CurTipoDocto.ProdFechaEntrega Then
                            MsgErrorInt = "Debe ingresar Fecha de Entrega"
                            Exit Function
                        End If
                    ElseIf varValue < Documento.Fecha _
                        And Documento.CurTipoDocto.ProdFechaEntrega _
                        And Not (Left(Documento.CurTipoDocto.Clase, 10) = "Cmonetaria") Then
                        ' A real date earlier than the document date is refused when the document
                        ' type uses delivery dates, except for document types whose Clase starts
                        ' with the ten-character prefix tested above, matched case-insensitively.
                        MsgErrorInt = "Fecha de Entrega no puede ser menor a la fecha del documento"
                        Exit Function
                    End If
                ' Expiry date follows the delivery-date pattern, but a missing date also needs the
                ' product's Prod_FechaVcto flag; the earlier-than-document test does not look at
                ' that product flag.
                Case "FechaVcto"
                    If varValue = "01/01/1900" Then
                        If NotNull And Documento.CurTipoDocto.ProdFechaVcto _
                            And DefProd.Prod_FechaVcto Then
                            MsgErrorInt = "Debe ingresar Fecha de Vencimiento del producto"
                            Exit Function
                        End If
                    ElseIf varValue < Documento.Fecha _
                        And Documento.CurTipoDocto.ProdFechaVcto _
                        And Not (Left(Documento.CurTipoDocto.Clase, 10) = "Cmonetaria") Then
                        ' Besides the message, ValVencto is set to producto before the early exit;
                        ' no other case here writes ValVencto.
                        MsgErrorInt = "Fecha de Vencimiento no puede ser menor a la fecha del documento."
                        ValVencto = producto
                        Exit Function
                    End If

                    'Ajuste que requiere ingreso de bodega
                Case "Bodega"
                    ' Warehouse per line: an empty required value on a document type with
                    ' ProdBodega is first filled from the document's own warehouse, when the type
                    ' uses one and it is set. The line's Bodega field is overwritten, and an
                    ' information box is queued instead of an error.
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdBodega) Then
                        If Documento.CurTipoDocto.Bodega And Documento.Bodega <> "" Then
                            bodyMsg = "Se asumirá bodega de documento para Bodega x línea de Detalle"
                            Bodega = Documento.Bodega
                        ElseIf DefProd.Prod_Costeable And DefProd.Prod_ValidaStock Then
                            ' With no document warehouse to fall back on, only costed,
                            ' stock-validated products need a line warehouse; other products pass
                            ' with it empty.
                            MsgErrorInt = "Debe ingresar bodega x línea de detalle."
                            Exit Function
                        End If
                    End If
                Case "Ubicacion"
                    ' Warehouse location uses the same product rule as Bodega but has no fallback
                    ' value, so a costed, stock-validated product with an empty location always
                    ' fails when required.
                    If varValue = "" And NotNull And Documento.CurTipoDocto.ProdUbicacion Then
                        If DefProd.Prod_Costeable And DefProd.Prod_ValidaStock Then
                            MsgErrorInt = "Debe ingresar Ubicacion en bodega."
                            Exit Function
                        End If
                    End If
#Region "Analisis1"
                ' All thirty analysis fields share one rule: an empty required value fails only
                ' when the document type enables that slot and the matching ParamGeneral.Tabcod
                ' entry has check set, and the message uses that entry's titulo as the field
                ' caption. Because And does not short-circuit, Tabcod is looked up for this key
                ' every time the case runs, even when the value is not empty.
                Case "Analisis1"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis1 _
                       And ParamGeneral.Tabcod("Analisis1").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis1").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis2"
                ' Slot 2 of the same rule; the document-type flag, the Tabcod key and the case
                ' label must all carry the same slot number.
                Case "Analisis2"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis2 _
                       And ParamGeneral.Tabcod("Analisis2").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis2").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis3"
                Case "Analisis3"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis3 _
                       And ParamGeneral.Tabcod("Analisis3").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis3").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis4"
                Case "Analisis4"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis4 _
                       And ParamGeneral.Tabcod("Analisis4").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis4").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis5"
                Case "Analisis5"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis5 _
                       And ParamGeneral.Tabcod("Analisis5").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis5").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis6"
                Case "Analisis6"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis6 _
                       And ParamGeneral.Tabcod("Analisis6").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis6").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis7"
                Case "Analisis7"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis7 _
                       And ParamGeneral.Tabcod("Analisis7").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis7").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis8"
                Case "Analisis8"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis8 _
                       And ParamGeneral.Tabcod("Analisis8").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis8").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis9"
                Case "Analisis9"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis9 _
                       And ParamGeneral.Tabcod("Analisis9").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis9").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis10"
                ' From here on only the slot number changes; each case exits right away, so only
                ' one analysis message can be produced per call.
                Case "Analisis10"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis10 _
                       And ParamGeneral.Tabcod("Analisis10").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis10").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis11"
                Case "Analisis11"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis11 _
                       And ParamGeneral.Tabcod("Analisis11").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis11").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis12"
                Case "Analisis12"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis12 _
                       And ParamGeneral.Tabcod("Analisis12").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis12").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis13"
                Case "Analisis13"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis13 _
                       And ParamGeneral.Tabcod("Analisis13").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis13").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis14"
                Case "Analisis14"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis14 _
                       And ParamGeneral.Tabcod("Analisis14").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis14").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis15"
                Case "Analisis15"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis15 _
                       And ParamGeneral.Tabcod("Analisis15").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis15").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis16"
                Case "Analisis16"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis16 _
                       And ParamGeneral.Tabcod("Analisis16").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis16").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis17"
                Case "Analisis17"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis17 _
                       And ParamGeneral.Tabcod("Analisis17").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis17").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis18"
                Case "Analisis18"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis18 _
                       And ParamGeneral.Tabcod("Analisis18").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis18").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis19"
                Case "Analisis19"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis19 _
                       And ParamGeneral.Tabcod("Analisis19").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis19").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis20"
                ' Same rule; the caption comes from configuration, so the user-facing text changes
                ' with Tabcod rather than with this code.
                Case "Analisis20"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis20 _
                       And ParamGeneral.Tabcod("Analisis20").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis20").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis21"
                Case "Analisis21"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis21 _
                       And ParamGeneral.Tabcod("Analisis21").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis21").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis22"
                Case "Analisis22"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis22 _
                       And ParamGeneral.Tabcod("Analisis22").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis22").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis23"
                Case "Analisis23"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis23 _
                       And ParamGeneral.Tabcod("Analisis23").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis23").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis24"
                Case "Analisis24"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis24 _
                       And ParamGeneral.Tabcod("Analisis24").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis24").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis25"
                Case "Analisis25"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis25 _
                       And ParamGeneral.Tabcod("Analisis25").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis25").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis26"
                Case "Analisis26"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis26 _
                       And ParamGeneral.Tabcod("Analisis26").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis26").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis27"
                Case "Analisis27"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis27 _
                       And ParamGeneral.Tabcod("Analisis27").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis27").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis28"
                Case "Analisis28"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis28 _
                       And ParamGeneral.Tabcod("Analisis28").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis28").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis29"
                Case "Analisis29"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis29 _
                       And ParamGeneral.Tabcod("Analisis29").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis29").titulo
                        Exit Function
                    End If
#End Region
#Region "Analisis30"
                ' Last analysis slot. A new slot would need its own Case, a ProdAnalisis flag on
                ' the document type and a Tabcod key with the same name.
                Case "Analisis30"
                    If CBool(varValue = "" And NotNull And Documento.CurTipoDocto.ProdAnalisis30 _
                       And ParamGeneral.Tabcod("Analisis30").check = True) Then
                        MsgErrorInt = "Debe ingresar " & ParamGeneral.Tabcod("Analisis30").titulo
                        Exit Function
                    End If
#End Region
            End Select
            ' Any text in MsgErrorInt gives False here. Nothing in this function empties
            ' MsgErrorInt, so a message already present on entry also gives False, and in that
            ' case the Bodega information box is not shown.
            If Not Len(MsgErrorInt) = 0 Then
                Return False
            End If

            ' The information box appears only after all checks passed, blocks until dismissed,
            ' and uses the document's NombreAPP as its title.
            If Not Len(bodyMsg) = 0 Then
                MsgBox(bodyMsg, MsgBoxStyle.Information, Documento.NombreAPP)
            End If
            ' MsgErrorInt is empty at this point, so the comparison returns True.
            Return MsgErrorInt = ""
        End Function

    End Class

End Namespace
