' Holds line-level values for one document detail row, and its setters validate user edits to
' discount/surcharge levels 4 and 5, entered price, unit, location and serie before running
' Calc_Update. The shared swValidaProd flag sets the order of work: validating setters raise it
' around Calc_Update or LPrecio_SetValues and lower it afterwards, and while it is up the
' percentage, price, unit and location setters just store the value. Checks read product limits
' from DefProd and document-type switches from Documento.CurTipoDocto, such as IsFiscal,
' ListaPrecio and ImptoIncluido. Option Compare Text makes every string comparison here
' case-insensitive, including the unit comparisons in UnidadIngreso.
Option Compare Text
Imports brimeMex.brimeMex
Imports elvavelGeneral.FuncGeneral
Imports zennoTec.FuncDataAccess
Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumentoD
    Implements IDocumentoD
    ''' <summary>
    ''' Level-4 percentage: negative values are discounts and positive ones surcharges. A value only
    ''' reaches the field after the range, Valida_Col, product-limit and fiscal checks pass, and
    ''' then the line is recalculated. Most rejections show a message and keep the previous value; a
    ''' Valida_Col rejection instead resets the level to 0.
    ''' </summary>
    Public Property PorcentajeDR4() As Double Implements IDocumentoD.PorcentajeDR4
        Get
            Return pPorcentajeDR4
        End Get
        Set(ByVal value As Double)
            ' A local instance used only for Text2Vb; it hides any class-level ParamGeneral inside
            ' this setter.
            Dim ParamGeneral As New ElvavelParamGenerales
            ' Receives the value produced by Text2Vb, which every later check compares; because it
            ' is Object, those comparisons are late-bound.
            Dim PalabraReservada As Object
            ' While the flag is up, the value is stored without messages or another Calc_Update,
            ' so writes made during a recalculation do not start another one.
            If swValidaProd Then
                pPorcentajeDR4 = value
                Exit Property
            End If
            ' If the conversion fails, the old percentage is kept and nothing is recalculated.
            If Not ParamGeneral.Text2Vb(value, 5, PalabraReservada, 2) Then
                MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                Exit Property
            End If
            ' The accepted range is above -101 and up to 999, so -101 is rejected, -100.5 passes,
            ' 999 passes and 999.01 is rejected.
            If PalabraReservada <= -101.0 Or PalabraReservada > 999.0 Then
                MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                Exit Property
            End If
            ' True when any of the five per-level limits is set; it decides which limit checks run
            ' below and is also passed to Valida_Col.
            Dim Descuentos As Boolean = DefProd.Prod_LPMaxDesc1 <> 0 _
            Or DefProd.Prod_LPMaxDesc2 <> 0 _
            Or DefProd.Prod_LPMaxDesc3 <> 0 _
            Or DefProd.Prod_LPMaxDesc4 <> 0 _
            Or DefProd.Prod_LPMaxDesc5 <> 0
            ' Unlike the other rejections, this one clears the level to 0 and recalculates under
            ' the flag, so the line never keeps a percentage that Valida_Col refused.
            If Not Valida_Col(Descuentos, "PorcentajeDr4", PalabraReservada, False) Then
                pPorcentajeDR4 = 0
                swValidaProd = True
                Calc_Update(Detalle, Documento, calc, True)
                swValidaProd = False
                Exit Property
            End If
            If Descuentos Then
                ' A negative level-4 limit caps the size of a discount: with limit -10, an entry
                ' of -15 is rejected because 15 > 10, while -8 passes.
                If (DefProd.Prod_LPMaxDesc4 < 0) And (PalabraReservada < 0) And (Math.Abs(PalabraReservada) > Math.Abs(DefProd.Prod_LPMaxDesc4)) Then
                    MsgBox("% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc4 & " % ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                    Exit Property
                End If
                ' A positive level-4 limit caps the surcharge: with limit 5, 7 is rejected and 4
                ' passes.
                If (DefProd.Prod_LPMaxDesc4 > 0) And (PalabraReservada > 0) And (PalabraReservada > DefProd.Prod_LPMaxDesc4) Then
                    MsgBox("% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc4 & " % ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                    Exit Property
                End If
                ' A positive limit also forbids any discount on this level: with limit 5, -3 is
                ' rejected. A limit of 0 skips all three checks.
                If DefProd.Prod_LPMaxDesc4 > 0 And PalabraReservada < 0 Then
                    MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                    Exit Property
                End If
            End If
            'No esta configurado descuentos pero esta definido el porcentaje maximo de descuento en el producto (Prod_LPMaxDesc)
            If Not Descuentos Then
                ' With no per-level limits, a positive general product limit still blocks negative
                ' entries.
                If (DefProd.Prod_LPMaxDesc > 0) And PalabraReservada < 0 Then
                    MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                    Exit Property
                End If
            End If
            ' Fiscal document types reject any surcharge, whatever the product limits say;
            ' discounts and 0 pass.
            If (PalabraReservada > 0 And Documento.CurTipoDocto.IsFiscal) Then
                MsgBox("No puede realizar recargos en documento con impresión fiscal", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                Exit Property
            End If
            ' The stored value is the argument as received; the converted copy was only used for
            ' the checks.
            pPorcentajeDR4 = value
            ' PosicionPorcentaje is true only while this Calc_Update runs and is cleared right
            ' after it.
            PosicionPorcentaje = True
            swValidaProd = True
            Calc_Update(Detalle, Documento, calc, True)
            swValidaProd = False
            'Validacion de porcentaje de descuento por decimales
            PosicionPorcentaje = False
        End Set
    End Property
    ''' <summary>
    ''' Same rules as PorcentajeDR4, but the per-level checks read Prod_LPMaxDesc5 and Valida_Col
    ''' gets the "PorcentajeDr5" column. For example, with limit -20 an entry of -25 is rejected and
    ''' -20 passes, because only sizes strictly above 20 fail.
    ''' </summary>
    Public Property PorcentajeDR5() As Double Implements IDocumentoD.PorcentajeDR5
        Get
            Return pPorcentajeDR5
        End Get
        Set(ByVal value As Double)
            Dim ParamGeneral As New ElvavelParamGenerales
            Dim PalabraReservada As Object
            If swValidaProd Then
                pPorcentajeDR5 = value
                Exit Property
            End If
            If Not ParamGeneral.Text2Vb(value, 5, PalabraReservada, 2) Then
                MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                Exit Property
            End If
            If PalabraReservada <= -101.0 Or PalabraReservada > 999.0 Then
                MsgBox("Cantidad inválida", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                Exit Property
            End If
            Dim Descuentos As Boolean = DefProd.Prod_LPMaxDesc1 <> 0 _
            Or DefProd.Prod_LPMaxDesc2 <> 0 _
            Or DefProd.Prod_LPMaxDesc3 <> 0 _
            Or DefProd.Prod_LPMaxDesc4 <> 0 _
            Or DefProd.Prod_LPMaxDesc5 <> 0
            ' A rejected entry clears level 5 to 0 and recalculates, as level 4 does.
            If Not Valida_Col(Descuentos, "PorcentajeDr5", PalabraReservada, False) Then
                pPorcentajeDR5 = 0
                swValidaProd = True
                Calc_Update(Detalle, Documento, calc, True)
                swValidaProd = False
                Exit Property
            End If
            If Descuentos Then
                If (DefProd.Prod_LPMaxDesc5 < 0) And (PalabraReservada < 0) And (Math.Abs(PalabraReservada) > Math.Abs(DefProd.Prod_LPMaxDesc5)) Then
                    MsgBox("% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc5 & " % ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                    Exit Property
                End If
                If (DefProd.Prod_LPMaxDesc5 > 0) And (PalabraReservada > 0) And (PalabraReservada > DefProd.Prod_LPMaxDesc5) Then
                    MsgBox("% Descuento/Recargo No puede exceder el " & DefProd.Prod_LPMaxDesc5 & " % ", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                    Exit Property
                End If
                ' With a positive level-5 limit, any negative entry is refused even if its size is
                ' within the limit.
                If DefProd.Prod_LPMaxDesc5 > 0 And PalabraReservada < 0 Then
                    MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                    Exit Property
                End If
            End If
            'No esta configurado descuentos pero esta definido el porcentaje maximo de descuento en el producto (Prod_LPMaxDesc)
            If Not Descuentos Then
                If (DefProd.Prod_LPMaxDesc > 0) And PalabraReservada < 0 Then
                    MsgBox("No puede realizar descuentos si posee % Máximo de Recargo definido", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                    Exit Property
                End If
            End If
            ' The fiscal check comes last, so a surcharge that passes the product limits can still
            ' be refused here.
            If (PalabraReservada > 0 And Documento.CurTipoDocto.IsFiscal) Then
                MsgBox("No puede realizar recargos en documento con impresión fiscal", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Documento.NombreAPP)
                Exit Property
            End If
            ' Reached only when every check passed; Calc_Update then runs with the flag up, so its
            ' own writes skip these checks.
            pPorcentajeDR5 = value
            PosicionPorcentaje = True
            swValidaProd = True
            Calc_Update(Detalle, Documento, calc, True)
            swValidaProd = False
            'Validacion de porcentaje de descuento por decimales
            PosicionPorcentaje = False

        End Set
    End Property
    Public Property precio() As Double Implements IDocumentoD.precio
        Get
            Return pPrecio
        End Get
        Set(ByVal value As Double)
            pPrecio = value
        End Set
    End Property
    Public Property PrecioAjustado() As Double Implements IDocumentoD.PrecioAjustado
        Get
            Return pPrecioAjustado
        End Get
        Set(ByVal value As Double)
            pPrecioAjustado = value
        End Set
    End Property
    Public Property PrecioBimoneda() As Double Implements IDocumentoD.PrecioBimoneda
        Get
            Return pPrecioBimoneda
        End Get
        Set(ByVal value As Double)
            pPrecioBimoneda = value
        End Set
    End Property
    ''' <summary>
    ''' Entered unit price; the field keeps full precision and the rounding happens on each read.
    ''' </summary>
    Public Property PrecioIngreso() As Double Implements IDocumentoD.PrecioIngreso
        Get
            'Para el manejo del decimal
            Return Format(pPrecioIngreso, IIf(Documento.CurTipoDocto.IsFiscal, "#,##0", IIf(Documento.CurTipoDocto.decimal2, ParamGeneral.FormatDecMoneda, ParamGeneral.FormatDecPrecioMoneda)))
        End Get
        Set(ByVal value As Double)
            ' Under the flag the price is stored with no validation or recalculation.
            If swValidaProd Then
                pPrecioIngreso = value
            Else
                ' The value is stored before Valida_Col runs, so it stays in place even when
                ' Valida_Col returns False; only the tax adjustment and recalculation are skipped.
                pPrecioIngreso = value  'agregado el 6-8-2018
                'Cubre error en validacion de precios 7/11/2018
                Dim Descuentos As Boolean = DefProd.Prod_LPMaxDesc1 <> 0 _
                          Or DefProd.Prod_LPMaxDesc2 <> 0 _
                          Or DefProd.Prod_LPMaxDesc3 <> 0 _
                          Or DefProd.Prod_LPMaxDesc4 <> 0 _
                          Or DefProd.Prod_LPMaxDesc5 <> 0
                If Not Valida_Col(Descuentos, "PrecioIngreso", value, False) Then
                    Exit Property
                End If
                ' For a new line that has an origin document type, on a document type with tax
                ' included, the entered net price is grossed up with the first tax row. For
                ' example, 100 with TasaAcum 0.19 and FijoAcum 0 becomes 119, then is rounded to
                ' DecimalesMoneda.
                If TipodoctoOrigen <> "" And bnuevo And Documento.CurTipoDocto.ImptoIncluido Then
                    pPrecioIngreso = value * (1.0# + TabImpto(0).TasaAcum) + TabImpto(0).FijoAcum
                    pPrecioIngreso = Math.Round(pPrecioIngreso, ParamGeneral.DecimalesMoneda)
                End If
                ' Recalculates under the flag so that writes made inside Calc_Update store values
                ' directly instead of re-entering this validation.
                swValidaProd = True
                Calc_Update(Detalle, Documento, calc, True)
                swValidaProd = False
            End If
        End Set
    End Property
    Public Property ProdAlias() As String Implements IDocumentoD.ProdAlias
        Get
            Return pProdAlias
        End Get
        Set(ByVal value As String)
            pProdAlias = value
        End Set
    End Property
    Public Property producto() As String Implements IDocumentoD.producto
        Get
            Return pproducto
        End Get
        Set(ByVal value As String)
            If swValidaProd Then
                pproducto = value
            Else
                pproducto = value
            End If
        End Set
    End Property
    Public Property SaldoOrigen() As Double Implements IDocumentoD.SaldoOrigen
        Get
            Return pSaldoOrigen
        End Get
        Set(ByVal value As Double)
            pSaldoOrigen = value
        End Set
    End Property
    Public Property SaldoOrigenReal() As Double Implements IDocumentoD.SaldoOrigenReal
        Get
            Return pSaldoOrigenReal
        End Get
        Set(ByVal value As Double)
            pSaldoOrigenReal = value
        End Set
    End Property
    Public Property Secuencia() As Long Implements IDocumentoD.Secuencia
        Get
            Return pSecuencia
        End Get
        Set(ByVal value As Long)
            pSecuencia = value
        End Set
    End Property
    Public Property SecuenciaOrigen() As Long Implements IDocumentoD.SecuenciaOrigen
        Get
            Return pSecuenciaOrigen
        End Get
        Set(ByVal value As Long)
            pSecuenciaOrigen = value
        End Set
    End Property
    Public Property Serie() As String Implements IDocumentoD.Serie
        Get
            Return pSerie
        End Get
        Set(ByVal value As String)
            ' Serie is checked by Valida_Col even while swValidaProd is up; a rejected serie
            ' leaves the previous one in place.
            If Not Valida_Col("false", "Serie", value, False) Then Exit Property
            pSerie = value
        End Set
    End Property
    Public Property SerieOrigen() As String Implements IDocumentoD.SerieOrigen
        Get
            Return pSerieOrigen
        End Get
        Set(ByVal value As String)
            pSerieOrigen = value
        End Set
    End Property
    Public Property SeriePrint() As String Implements IDocumentoD.SeriePrint
        Get
            Return pSeriePrint
        End Get
        Set(ByVal value As String)
            pSeriePrint = value
        End Set
    End Property
    Public Property stockminimo() As Double Implements IDocumentoD.stockminimo
        Get
            Return pstockminimo
        End Get
        Set(ByVal value As Double)
            pstockminimo = value
        End Set
    End Property
    ''' <summary>
    ''' Plain storage: setting Subtotal or the totals below does not recalculate the line.
    ''' </summary>
    Public Property Subtotal() As Double Implements IDocumentoD.Subtotal
        Get
            Return pSubtotal
        End Get
        Set(ByVal value As Double)
            pSubtotal = value
        End Set
    End Property
    Public Property SubTotalBimoneda() As Double Implements IDocumentoD.SubTotalBimoneda
        Get
            Return pSubTotalBimoneda
        End Get
        Set(ByVal value As Double)
            pSubTotalBimoneda = value
        End Set
    End Property
    Public Property TipodoctoOrigen() As String Implements IDocumentoD.TipodoctoOrigen
        Get
            Return pTipodoctoOrigen
        End Get
        Set(ByVal value As String)
            pTipodoctoOrigen = value
        End Set
    End Property
    Public Property total() As Double Implements IDocumentoD.total
        Get
            Return ptotal
        End Get
        Set(ByVal value As Double)
            ptotal = value
        End Set
    End Property
    Public Property TotalBimoneda() As Double Implements IDocumentoD.TotalBimoneda
        Get
            Return pTotalBimoneda
        End Get
        Set(ByVal value As Double)
            pTotalBimoneda = value
        End Set
    End Property
    ''' <summary>
    ''' Plain storage, with no link back to PrecioIngreso or CantidadIngreso.
    ''' </summary>
    Public Property TotalIngreso() As Double Implements IDocumentoD.TotalIngreso
        Get
            Return pTotalIngreso
        End Get
        Set(ByVal value As Double)

            pTotalIngreso = value
        End Set
    End Property
    ''' <summary>
    ''' Location inside the line's warehouse.
    ''' </summary>
    Public Property Ubicacion() As String Implements IDocumentoD.Ubicacion
        Get
            Return pUbicacion
        End Get
        Set(ByVal value As String)
            If swValidaProd Then
                pUbicacion = value
            Else
                ' Outside a recalculation, a location that ValidarUbicacion refuses for the
                ' current Bodega is not stored.
                If Not ValidarUbicacion(Bodega, value) Then Exit Property
                pUbicacion = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changing the unit re-derives the price and rounds the quantity for the new unit, then
    ''' recalculates. Under the flag the unit is stored and nothing else happens.
    ''' </summary>
    Public Property UnidadIngreso() As String Implements IDocumentoD.UnidadIngreso
        Get
            Return pUnidadIngreso
        End Get
        Set(ByVal value As String)
            If swValidaProd Then
                pUnidadIngreso = value
            Else
                ' Because of Option Compare Text, a change of letter case only counts as no change
                ' and triggers nothing.
                If UnidadIngreso <> value Then
                    pUnidadIngreso = value

                    ' Price-list document types take price and all six percentages from
                    ' LPrecio_SetValues, with the flag up so the setters it reaches skip
                    ' validation.
                    If Documento.CurTipoDocto.ListaPrecio Then
                        swValidaProd = True
                        LPrecio_SetValues(PrecioIngreso, PorcentajeDR, PorcentajeDR1, PorcentajeDR2, PorcentajeDR3, PorcentajeDR4, PorcentajeDR5, pUnidadIngreso, pCantidadIngreso, False)
                        swValidaProd = False
                    ElseIf DefProd.Prod_FactorAlt <> 0 Then
                        If UnidadIngreso = DefProd.Prod_UnidadAlt Then
                            ' Switching to the alternate unit rebuilds the price from the offer
                            ' price if it is above 0, else the sale price, times the factor,
                            ' divided by Paridad and TasaAcum. For example, sale price 10, factor
                            ' 12, Paridad 1 and TasaAcum 1 give 120. The flag is down, so this
                            ' goes through PrecioIngreso's validation and recalculation.
                            PrecioIngreso = FuncGeneral.RoundB((IIf(DefProd.Prod_PrecioOferta > 0, DefProd.Prod_PrecioOferta, DefProd.Prod_PrecioVenta) * IIf(True, DefProd.Prod_FactorAlt, 1) / Documento.Paridad) / Documento.TasaAcum, ParamGeneral.DecimalesPrecioMoneda)
                        ElseIf UnidadIngreso = DefProd.Prod_Unidad Then
                            ' Switching back to the base unit divides the current price by the
                            ' factor, so 120 with factor 12 becomes 10. The price is read through
                            ' the rounding getter before the division.
                            PrecioIngreso = FuncGeneral.RoundB((PrecioIngreso / IIf(True, DefProd.Prod_FactorAlt, 1)), ParamGeneral.DecimalesPrecioMoneda)
                        End If
                    End If
                    ' Rounds the quantity to the decimals of the unit now in force,
                    ' Prod_DecimalesAlt for the alternate unit and Prod_Decimales otherwise,
                    ' through the CantidadIngreso property.
                    CantidadIngreso = Math.Round(CantidadIngreso, IIf(pUnidadIngreso = DefProd.Prod_UnidadAlt, DefProd.Prod_DecimalesAlt, DefProd.Prod_Decimales))
                    ' Final recalculation without the flag, after both price and quantity match
                    ' the new unit.
                    Calc_Update(Detalle, Documento, calc, True)
                End If
            End If

        End Set
    End Property
    Public Property UniMedDynamic() As Double Implements IDocumentoD.UniMedDynamic
        Get
            Return pUniMedDynamic
        End Get
        Set(ByVal value As Double)
            pUniMedDynamic = value
        End Set
    End Property
    Public Property UniMedDynamicUm() As String Implements IDocumentoD.UniMedDynamicUm
        Get
            Return pUniMedDynamicUm
        End Get
        Set(ByVal value As String)
            pUniMedDynamicUm = value
        End Set
    End Property
    ''' <summary>
    ''' Untyped value slot; save_Valor below holds a second one, and neither setter does any
    ''' conversion.
    ''' </summary>
    Public Property Valor() As Object Implements IDocumentoD.Valor
        Get
            Return pValor
        End Get
        Set(ByVal value As Object)
            pValor = value
        End Set
    End Property
    Public Property save_Valor() As Object Implements IDocumentoD.save_Valor
        Get
            Return pSave_Valor
        End Get
        Set(ByVal value As Object)
            pSave_Valor = value
        End Set
    End Property
    ''' <summary>
    ''' The ValPorcentaje properties and their Bimoneda and Ingreso variants are plain storage;
    ''' writing them runs no validation or Calc_Update, unlike the percentage setters.
    ''' </summary>
    Public Property ValPorcentajeDR1() As Double Implements IDocumentoD.ValPorcentajeDR1
        Get
            Return pValPorcentajeDR1
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR1 = value
        End Set
    End Property
    Public Property ValPorcentajeDR1Bimoneda() As Double Implements IDocumentoD.ValPorcentajeDR1Bimoneda
        Get
            Return pValPorcentajeDR1Bimoneda
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR1Bimoneda = value
        End Set
    End Property
    Public Property ValPorcentajeDR1Ingreso() As Double Implements IDocumentoD.ValPorcentajeDR1Ingreso
        Get
            Return pValPorcentajeDR1Ingreso
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR1Ingreso = value
        End Set
    End Property
    Public Property ValPorcentajeDR2() As Double Implements IDocumentoD.ValPorcentajeDR2
        Get
            Return pValPorcentajeDR2
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR2 = value
        End Set
    End Property
    Public Property ValPorcentajeDR2Bimoneda() As Double Implements IDocumentoD.ValPorcentajeDR2Bimoneda
        Get
            Return pValPorcentajeDR2Bimoneda
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR2Bimoneda = value
        End Set
    End Property
    Public Property ValPorcentajeDR2Ingreso() As Double Implements IDocumentoD.ValPorcentajeDR2Ingreso
        Get
            Return pValPorcentajeDR2Ingreso
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR2Ingreso = value
        End Set
    End Property

    Public Property ValPorcentajeDR3() As Double Implements IDocumentoD.ValPorcentajeDR3
        Get
            Return pValPorcentajeDR3
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR3 = value
        End Set
    End Property
    Public Property ValPorcentajeDR3Bimoneda() As Double Implements IDocumentoD.ValPorcentajeDR3Bimoneda
        Get
            Return pValPorcentajeDR3Bimoneda
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR3Bimoneda = value
        End Set
    End Property
    Public Property ValPorcentajeDR3Ingreso() As Double Implements IDocumentoD.ValPorcentajeDR3Ingreso
        Get
            Return pValPorcentajeDR3Ingreso
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR3Ingreso = value
        End Set
    End Property

    Public Property ValPorcentajeDR4() As Double Implements IDocumentoD.ValPorcentajeDR4
        Get
            Return pValPorcentajeDR4
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR4 = value
        End Set
    End Property
    Public Property ValPorcentajeDR4Bimoneda() As Double Implements IDocumentoD.ValPorcentajeDR4Bimoneda
        Get
            Return pValPorcentajeDR4Bimoneda
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR4Bimoneda = value
        End Set
    End Property
    Public Property ValPorcentajeDR4Ingreso() As Double Implements IDocumentoD.ValPorcentajeDR4Ingreso
        Get
            Return pValPorcentajeDR4Ingreso
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR4Ingreso = value
        End Set
    End Property
    ''' <summary>
    ''' As with the other levels, a direct write here leaves total and Subtotal unchanged.
    ''' </summary>
    Public Property ValPorcentajeDR5() As Double Implements IDocumentoD.ValPorcentajeDR5
        Get
            Return pValPorcentajeDR5
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR5 = value
        End Set
    End Property
    Public Property ValPorcentajeDR5Bimoneda() As Double Implements IDocumentoD.ValPorcentajeDR5Bimoneda
        Get
            Return pValPorcentajeDR5Bimoneda
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR5Bimoneda = value
        End Set
    End Property
    Public Property ValPorcentajeDR5Ingreso() As Double Implements IDocumentoD.ValPorcentajeDR5Ingreso
        Get
            Return pValPorcentajeDR5Ingreso
        End Get
        Set(ByVal value As Double)
            pValPorcentajeDR5Ingreso = value
        End Set
    End Property

End Class
End Namespace
