' Converts a document line's entered amounts into base-currency and second-currency figures, and
' loads price-list data for the line's product into DefProd. LPrecio_Update fetches list and offer
' data through a data-access object into a scratch line, copies it into DefProd, then calls
' LPrecio_SetValues to turn the list price into the entered price. ReplicarProducto and
' CopiarPrimeraSerie copy fields from another line and rebuild the tax table with Get_TabImpto.
' Update_Valores depends on Documento's Paridad and ParidadBimoneda and on ParamGeneral's decimal
' counts being set first. Option Compare Text makes string comparisons such as CalculoCosto =
' "Precio" and the unit checks case-insensitive.
Option Compare Text
Option Explicit On

Imports welreLix.elvavelBLComercialCore
Imports welreLix.zennoTec

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumentoD
    Implements brimeMex.brimeMex.IDocumentoD



    ''' <summary>
    ''' The parameters of LPrecio_SetValues and LPrecio_SetValuesVol have the same names and hide
    ''' these fields inside those methods, so assignments there go to the arguments, not here.
    ''' </summary>
    Private pCantidad As Double
    Private pPrecio As Double

    ''' <summary>
    ''' Each base-currency value is the matching entered (Ingreso) value times Documento.Paridad,
    ''' rounded to DecimalesMonedaBase. The second-currency values are then derived from those
    ''' results, so the statement order matters.
    ''' </summary>
    Public Sub Update_Valores()
        With Documento
            ' Computed first because total and TotalBimoneda below read it. With two currency
            ' decimals, Neto 100.004 plus DRGlobal 5 gives 105.
            TotalIngreso = Math.Round(NetoIngreso + DRGlobalIngreso, ParamGeneral.DecimalesMoneda)
            ' Gives the price per base unit. When the entered unit is the alternate one, its
            ' factor is non-zero and the document type does not use dynamic units, the price is
            ' divided by that factor. For example, PrecioIngreso 12, Paridad 1 and factor 12 give
            ' 1. The zero-factor test keeps the divisor from being zero.
            precio = Math.Round(
                PrecioIngreso *
                .Paridad / If((UnidadIngreso = DefProd.Prod_UnidadAlt) And (Not DefProd.Prod_FactorAlt = 0) And (Not .CurTipoDocto.UniMedDynamic), DefProd.Prod_FactorAlt, 1), ParamGeneral.DecimalesPrecioMonedaBase)

            Subtotal = Math.Round(SubTotalIngreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            Impuesto = Math.Round(ImpuestoIngreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            Neto = Math.Round(NetoIngreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            DRGlobal = Math.Round(DRGlobalIngreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            DRGlobal1 = Math.Round(DRGlobal1Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            DRGlobal2 = Math.Round(DRGlobal2Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            DRGlobal3 = Math.Round(DRGlobal3Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            DRGlobal4 = Math.Round(DRGlobal4Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            DRGlobal5 = Math.Round(DRGlobal5Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            total = Math.Round(TotalIngreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            ' A zero quantity yields a zero adjusted price instead of a division by zero.
            If Cantidad = 0 Then
                PrecioAjustado = 0
            Else
                ' For example, total 105 and Cantidad 3 give 35.
                PrecioAjustado = Math.Round(total / Cantidad, ParamGeneral.DecimalesPrecioMonedaBase)
            End If
            ' Cost follows the adjusted price only for document types whose CalculoCosto is
            ' "Precio". Otherwise Costo keeps its value. This test must stay after PrecioAjustado
            ' is set.
            If .CurTipoDocto.CalculoCosto = "Precio" Then
                Costo = PrecioAjustado
            End If

            ValPorcentajeDR1 = Math.Round(ValPorcentajeDR1Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            ValPorcentajeDR2 = Math.Round(ValPorcentajeDR2Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            ValPorcentajeDR3 = Math.Round(ValPorcentajeDR3Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            ValPorcentajeDR4 = Math.Round(ValPorcentajeDR4Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)
            ValPorcentajeDR5 = Math.Round(ValPorcentajeDR5Ingreso * .Paridad, ParamGeneral.DecimalesMonedaBase)


            ' Second-currency amounts come from the base amounts divided by ParidadBimoneda, but
            ' only when the document's currency differs from ParamGeneral.Bimoneda and the rate is
            ' positive. The positive test prevents division by zero.
            If (ParamGeneral.Bimoneda <> .Moneda) And Documento.ParidadBimoneda > 0 Then
                'Update Montos bimoneda
                PrecioBimoneda = precio / Documento.ParidadBimoneda
                PrecioBimoneda = Math.Round(PrecioBimoneda, ParamGeneral.DecimalesBim)
                SubTotalBimoneda = Math.Round(Subtotal / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                ImpuestoBimoneda = Math.Round(Impuesto / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                NetoBimoneda = Math.Round(Neto / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                DRGlobalBimoneda = Math.Round(DRGlobal / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                DRGlobal1Bimoneda = Math.Round(DRGlobal1 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                DRGlobal2Bimoneda = Math.Round(DRGlobal2 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                DRGlobal3Bimoneda = Math.Round(DRGlobal3 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                DRGlobal4Bimoneda = Math.Round(DRGlobal4 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                DRGlobal5Bimoneda = Math.Round(DRGlobal5 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)

                TotalBimoneda = Math.Round(total / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)

                ValPorcentajeDR1Bimoneda = Math.Round(ValPorcentajeDR1 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                ValPorcentajeDR2Bimoneda = Math.Round(ValPorcentajeDR2 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                ValPorcentajeDR3Bimoneda = Math.Round(ValPorcentajeDR3 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                ValPorcentajeDR4Bimoneda = Math.Round(ValPorcentajeDR4 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)
                ValPorcentajeDR5Bimoneda = Math.Round(ValPorcentajeDR5 / Documento.ParidadBimoneda, ParamGeneral.DecimalesBim)

            Else
                ' This branch covers both a document already in the second currency and a missing
                ' or non-positive rate. In both cases the entered amounts are used as they are and
                ' only rounded to DecimalesBim.
                PrecioBimoneda = Math.Round(PrecioIngreso, ParamGeneral.DecimalesBim)
                SubTotalBimoneda = Math.Round(SubTotalIngreso, ParamGeneral.DecimalesBim)
                ImpuestoBimoneda = Math.Round(ImpuestoIngreso, ParamGeneral.DecimalesBim)
                NetoBimoneda = Math.Round(NetoIngreso, ParamGeneral.DecimalesBim)
                DRGlobalBimoneda = Math.Round(DRGlobalIngreso, ParamGeneral.DecimalesBim)
                DRGlobal1Bimoneda = Math.Round(DRGlobal1Ingreso, ParamGeneral.DecimalesBim)
                DRGlobal2Bimoneda = Math.Round(DRGlobal2Ingreso, ParamGeneral.DecimalesBim)
                DRGlobal3Bimoneda = Math.Round(DRGlobal3Ingreso, ParamGeneral.DecimalesBim)
                DRGlobal4Bimoneda = Math.Round(DRGlobal4Ingreso, ParamGeneral.DecimalesBim)
                DRGlobal5Bimoneda = Math.Round(DRGlobal5Ingreso, ParamGeneral.DecimalesBim)

                TotalBimoneda = Math.Round(TotalIngreso, ParamGeneral.DecimalesBim)

                ValPorcentajeDR1Bimoneda = Math.Round(ValPorcentajeDR1Ingreso, ParamGeneral.DecimalesBim)
                ValPorcentajeDR2Bimoneda = Math.Round(ValPorcentajeDR2Ingreso, ParamGeneral.DecimalesBim)
                ValPorcentajeDR3Bimoneda = Math.Round(ValPorcentajeDR3Ingreso, ParamGeneral.DecimalesBim)
                ValPorcentajeDR4Bimoneda = Math.Round(ValPorcentajeDR4Ingreso, ParamGeneral.DecimalesBim)
                ValPorcentajeDR5Bimoneda = Math.Round(ValPorcentajeDR5Ingreso, ParamGeneral.DecimalesBim)

            End If

        End With

    End Sub


    ''' <summary>
    ''' Runs the lookup only when Check is set, the document type uses a price list and a list is
    ''' selected. The ReturnVac and ReturnErr exits skip LPrecio_SetValues. Every other path,
    ''' including no lookup, reaches it.
    ''' </summary>
    Private Function LPrecio_Update(ByVal Check As Boolean, Optional ByVal IsParidad As Boolean = False) As Char

        If Check And Documento.CurTipoDocto.ListaPrecio Then
            ' A scratch line that receives the lookup results, so this line's DefProd is
            ' overwritten only after both lookups succeed.
            Dim cD As New elvavelDocumentoD

            If Not (Documento.ListaPrecioID = 0) Then
                Dim xDA As New zennoTec.elvavelPOSDA_Documentos
                xDA.Documento = Documento
                xDA.ParamGeneral = ParamGeneral

                ' ReturnErr means the product is not on the list: the list fields are cleared and
                ' processing continues. ReturnVac means no such product and returns at once. Any
                ' other value goes on to the offer lookup.
                Dim RV As Char = xDA.ActualizarDatosLP(producto, cD)
                If RV = ReturnErr Then
                    MsgBox("Producto " & producto & " no está en la Lista de precios", MsgBoxStyle.Critical, Documento.NombreAPP)
                    ' Clearing these keeps the previous list data from surviving, so
                    ' LPrecio_SetValues below starts from a list price of zero.
                    DefProd.Prod_LPPrecio = 0
                    DefProd.Prod_LPMoneda = ""
                    DefProd.Prod_LPMaxDesc = 0
                    DefProd.Prod_LPMaxDesc1 = 0
                    DefProd.Prod_LPMaxDesc2 = 0
                    DefProd.Prod_LPMaxDesc3 = 0
                    DefProd.Prod_LPMaxDesc4 = 0
                    DefProd.Prod_LPMaxDesc5 = 0
                    DefProd.Prod_LPId = 0
                ElseIf RV = ReturnVac Then
                    MsgBox("No existe el producto", vbInformation, Documento.NombreAPP)
                    Return ReturnVac
                Else
                    ' The offer is looked up with the product code as loaded into cD. A failure
                    ' returns before any DefProd field changes.
                    RV = xDA.ObtenerOferta(cD.DefProd.Prod_Producto, cD)
                    If RV = ReturnErr Then
                        MsgBox("Error al obtener los datos de Oferta ", vbCritical, NameAPP)
                        Return ReturnErr
                    End If
                    DefProd.Prod_LPPrecio = cD.DefProd.Prod_LPPrecio
                    DefProd.Prod_LPMoneda = cD.DefProd.Prod_LPMoneda
                    DefProd.Prod_LPMaxDesc = cD.DefProd.Prod_LPMaxDesc
                    DefProd.Prod_LPMaxDesc1 = cD.DefProd.Prod_LPMaxDesc1
                    DefProd.Prod_LPMaxDesc2 = cD.DefProd.Prod_LPMaxDesc2
                    DefProd.Prod_LPMaxDesc3 = cD.DefProd.Prod_LPMaxDesc3
                    DefProd.Prod_LPMaxDesc4 = cD.DefProd.Prod_LPMaxDesc4
                    DefProd.Prod_LPMaxDesc5 = cD.DefProd.Prod_LPMaxDesc5
                    ' The list ID comes from the document's current list, not from cD.
                    DefProd.Prod_LPId = Documento.ListaPrecioID

                    DefProd.Prod_FechaVigenciaLp = cD.DefProd.Prod_FechaVigenciaLp
                    DefProd.Prod_LpIntervalo = cD.DefProd.Prod_LpIntervalo

                    DefProd.Prod_LPPorcInt = cD.DefProd.Prod_LPPorcInt
                    DefProd.Prod_LPCantVol = cD.DefProd.Prod_LPCantVol
                    DefProd.Prod_LPTipoVol = cD.DefProd.Prod_LPTipoVol
                    DefProd.Prod_LPValorVol = cD.DefProd.Prod_LPValorVol
                    DefProd.Prod_LPPrecioVol = cD.DefProd.Prod_LPPrecioVol
                    DefProd.Prod_PrecioOferta = cD.DefProd.Prod_PrecioOferta
                End If
            End If
        End If

        ' swValidaProd is held True only for the LPrecio_SetValues call and is reset right after.
        ' ReplicarProducto follows the same pattern.
        swValidaProd = True
        ' The line's own price, discount, unit and quantity values are passed ByRef, so the values
        ' set there land back on this line.
        LPrecio_SetValues(PrecioIngreso, PorcentajeDR, PorcentajeDR1, PorcentajeDR2, PorcentajeDR3, PorcentajeDR4, PorcentajeDR5, UnidadIngreso, CantidadIngreso, IsParidad)
        swValidaProd = False
    End Function
    Private Sub LPrecio_SetValues(ByRef pPrecio As Double, ByRef pDR As Double, ByRef pDR1 As Double, ByRef pDR2 As Double, ByRef pDR3 As Double, ByRef pDR4 As Double, ByRef pDR5 As Double, ByRef pUnidad As String, ByRef pCantidad As Double, Optional ByVal IsParidad As Boolean = False)

        ' On a parity change with ConservaValores set, the line keeps its current price and
        ' discounts untouched.
        If ConservaValores And IsParidad Then
            Exit Sub
        End If

        ' Applying a list price always resets all six discounts to zero.
        pDR = 0
        pDR2 = 0
        pDR3 = 0
        pDR4 = 0
        pDR5 = 0
        pDR1 = 0


        ' Converts the list price into the document's currency with the rate for the list's
        ' currency. For example, list price 10 at rate 2 gives 20.
        pPrecio = DefProd.Prod_LPPrecio * Documento.Get_Tasa(DefProd.Prod_LPMoneda)
        ' For a tax-included document type and a net price list, the price is grossed up with the
        ' first tax entry's accumulated rate and fixed amount. For example, 20 × 1.19 + 0 = 23.8.
        If Documento.CurTipoDocto.ImptoIncluido And Documento.ListaPrecioNeto Then
            pPrecio = pPrecio * (1# + TabImpto(0).TasaAcum) + TabImpto(0).FijoAcum
        End If
        ' An alternate unit with a non-zero factor scales the price up, for example 23.8 × 12 =
        ' 285.6. Any other non-empty unit, including an alternate unit whose factor is zero, is
        ' replaced by the base unit, and the quantity is rounded to the product's decimals. An
        ' empty unit is left alone.
        If ((pUnidad = DefProd.Prod_UnidadAlt) And (Not DefProd.Prod_FactorAlt = 0)) Then
            pPrecio = pPrecio * DefProd.Prod_FactorAlt
        ElseIf Not pUnidad = "" Then
            pUnidad = DefProd.Prod_Unidad
            pCantidad = Math.Round(pCantidad, DefProd.Prod_Decimales)
        End If
        pPrecio = Math.Round(pPrecio, ParamGeneral.DecimalesPrecioMoneda)
        ' The rounded entered-currency price is also kept in DefProd as Prod_LPPrecioI.
        DefProd.Prod_LPPrecioI = pPrecio
    End Sub

    ''' <summary>
    ''' Applies the same conversion to a given price. Because pPrecio and pDR are ByVal, the result
    ''' reaches the caller only through Prod_LPPrecioI. This method does not check ConservaValores
    ''' and leaves the discounts alone.
    ''' </summary>
    Private Sub LPrecio_SetValuesVol(ByVal pPrecio As Double, ByVal pDR As Double, ByRef pUnidad As String, ByRef pCantidad As Double)
        pDR = 0
        pPrecio = pPrecio * Documento.Get_Tasa(DefProd.Prod_LPMoneda)
        If Documento.CurTipoDocto.ImptoIncluido And Documento.ListaPrecioNeto Then
            pPrecio = pPrecio * (1# + TabImpto(0).TasaAcum) + TabImpto(0).FijoAcum
        End If
        If ((pUnidad = DefProd.Prod_UnidadAlt) And (Not DefProd.Prod_FactorAlt = 0)) Then
            pPrecio = pPrecio * DefProd.Prod_FactorAlt
        ElseIf Not pUnidad = "" Then
            pUnidad = DefProd.Prod_Unidad
            pCantidad = Math.Round(pCantidad, DefProd.Prod_Decimales)
        End If
        pPrecio = Math.Round(pPrecio, ParamGeneral.DecimalesPrecioMoneda)
        DefProd.Prod_LPPrecioI = pPrecio
    End Sub
    ''' <summary>
    ''' Copies line data, product definition, list data and analysis fields from Origen, rebuilds
    ''' the tax table, and copies the prices last. It marks the line as new and holds swValidaProd
    ''' True while copying.
    ''' </summary>
    Public Function ReplicarProducto(Origen As elvavelDocumentoD)

        ' Prod_Factor is the per-tax array that is indexed 1 to 20 further down.
        Factor = Origen.DefProd.Prod_Factor

        bnuevo = True
        swValidaProd = True

        producto = Origen.producto
        PorcentajeDR = Origen.PorcentajeDR
        PorcentajeDR1 = Origen.PorcentajeDR1
        PorcentajeDR2 = Origen.PorcentajeDR2
        PorcentajeDR3 = Origen.PorcentajeDR3
        PorcentajeDR4 = Origen.PorcentajeDR4
        PorcentajeDR5 = Origen.PorcentajeDR5
        Costo = Origen.Costo
        UnidadIngreso = Origen.UnidadIngreso
        UniMedDynamicUm = Origen.UniMedDynamicUm
        Serie = Origen.Serie
        Lote = Origen.Lote
        Bodega = Origen.Bodega
        Ubicacion = Origen.Ubicacion
        Cuenta = Origen.Cuenta
        FechaVcto = Origen.FechaVcto
        FechaEntrega = Origen.FechaEntrega
        CentroCosto = Origen.CentroCosto
        TipodoctoOrigen = Origen.TipodoctoOrigen
        CorrelativoOrigen = Origen.CorrelativoOrigen
        NumeroOrigen = Origen.NumeroOrigen
        SecuenciaOrigen = Origen.SecuenciaOrigen
        LineaOrigen = Origen.LineaOrigen
        SaldoOrigen = Origen.SaldoOrigen
        SerieOrigen = Origen.SerieOrigen
        LoteOrigen = Origen.LoteOrigen
        FechaVctoOrigen = Origen.FechaVctoOrigen
        FechaVctorigenD = Origen.FechaVctorigenD
        FechaOrigen = Origen.FechaOrigen
        FactorOrigen = Origen.FactorOrigen
        HavePost = Origen.HavePost
        CantidadAsignada = Origen.CantidadAsignada
        Descripcion = Origen.Descripcion

        DefProd.Prod_Unidad = Origen.DefProd.Prod_Unidad
        DefProd.Prod_Decimales = Origen.DefProd.Prod_Decimales
        DefProd.Prod_UnidadAlt = Origen.DefProd.Prod_UnidadAlt
        DefProd.Prod_DecimalesAlt = Origen.DefProd.Prod_DecimalesAlt
        DefProd.Prod_FactorAlt = Origen.DefProd.Prod_FactorAlt
        DefProd.Prod_CostoEstandar = Origen.DefProd.Prod_CostoEstandar
        DefProd.Prod_Costo = Origen.DefProd.Prod_Costo
        DefProd.Prod_PrecioVenta = Origen.DefProd.Prod_PrecioVenta
        DefProd.Prod_Serie = Origen.DefProd.Prod_Serie
        DefProd.Prod_Lote = Origen.DefProd.Prod_Lote
        DefProd.Prod_Bodega = Origen.DefProd.Prod_Bodega
        DefProd.Prod_Ubicacion = Origen.DefProd.Prod_Ubicacion
        DefProd.Prod_FechaVcto = Origen.DefProd.Prod_FechaVcto
        DefProd.Prod_ValidaStock = Origen.DefProd.Prod_ValidaStock

        DefProd.Prod_LPPrecio = Origen.DefProd.Prod_LPPrecio
        DefProd.Prod_LPMoneda = Origen.DefProd.Prod_LPMoneda
        DefProd.Prod_LPMaxDesc = Origen.DefProd.Prod_LPMaxDesc
        DefProd.Prod_LPMaxDesc1 = Origen.DefProd.Prod_LPMaxDesc1
        DefProd.Prod_LPMaxDesc2 = Origen.DefProd.Prod_LPMaxDesc2
        DefProd.Prod_LPMaxDesc3 = Origen.DefProd.Prod_LPMaxDesc3
        DefProd.Prod_LPMaxDesc4 = Origen.DefProd.Prod_LPMaxDesc4
        DefProd.Prod_LPMaxDesc5 = Origen.DefProd.Prod_LPMaxDesc5

        DefProd.Prod_LpIntervalo = Origen.DefProd.Prod_LpIntervalo

        DefProd.Prod_LPPorcInt = Origen.DefProd.Prod_LPPorcInt
        DefProd.Prod_LPCantVol = Origen.DefProd.Prod_LPCantVol
        DefProd.Prod_LPTipoVol = Origen.DefProd.Prod_LPTipoVol
        DefProd.Prod_LPValorVol = Origen.DefProd.Prod_LPValorVol
        DefProd.Prod_LPPrecioVol = Origen.DefProd.Prod_LPPrecioVol
        DefProd.Prod_PrecioOferta = Origen.DefProd.Prod_PrecioOferta

        DefProd.Prod_Factor = Origen.DefProd.Prod_Factor
        DefProd.Prod_Aux = Origen.DefProd.Prod_Aux
        DefProd.Prod_Valor = Origen.DefProd.Prod_Valor

        Aux_Valor = Origen.Aux_Valor
        Valor = Origen.Valor


        DefProd.Prod_LPId = Origen.DefProd.Prod_LPId
        DefProd.Prod_LPPrecioI = Origen.DefProd.Prod_LPPrecioI
        DefProd.Prod_PrecioListaP = Origen.DefProd.Prod_PrecioListaP
        FactorInventario = Origen.FactorInventario
        FactorInvProyectado = Origen.FactorInvProyectado
        SeriePrint = Origen.SeriePrint

        DefProd.Prod_MascaraSerie = Origen.DefProd.Prod_MascaraSerie
        DefProd.Prod_FechaVigenciaLp = Origen.DefProd.Prod_FechaVigenciaLp


        Analisis1 = Origen.Analisis1
        Analisis2 = Origen.Analisis2
        Analisis3 = Origen.Analisis3
        Analisis4 = Origen.Analisis4
        Analisis5 = Origen.Analisis5

        Analisis6 = Origen.Analisis6
        Analisis7 = Origen.Analisis7
        Analisis8 = Origen.Analisis8
        Analisis9 = Origen.Analisis9
        Analisis10 = Origen.Analisis10

        Analisis11 = Origen.Analisis11
        Analisis12 = Origen.Analisis12
        Analisis13 = Origen.Analisis13
        Analisis14 = Origen.Analisis14
        Analisis15 = Origen.Analisis15

        Analisis16 = Origen.Analisis16
        Analisis17 = Origen.Analisis17
        Analisis18 = Origen.Analisis18
        Analisis19 = Origen.Analisis19
        Analisis20 = Origen.Analisis20

        Analisis21 = Origen.Analisis21
        Analisis22 = Origen.Analisis22
        Analisis23 = Origen.Analisis23
        Analisis24 = Origen.Analisis24
        Analisis25 = Origen.Analisis25

        Analisis26 = Origen.Analisis26
        Analisis27 = Origen.Analisis27
        Analisis28 = Origen.Analisis28
        Analisis29 = Origen.Analisis29
        Analisis30 = Origen.Analisis30

        ' Under dynamic units, a line with no entered quantity of its own gets UniMedDynamic 0
        ' instead of Origen's value.
        If Documento.CurTipoDocto.UniMedDynamic And CantidadIngreso = 0 Then
            UniMedDynamic = 0
        Else
            UniMedDynamic = Origen.UniMedDynamic
        End If

        DefProd.Prod_TipoProducto = Origen.DefProd.Prod_TipoProducto
        ' Taken from Origen's line-level MontoAsignado, not from its DefProd.
        DefProd.Prod_MontoAsignado = Origen.MontoAsignado

        ' Exento becomes True if any of the twenty tax factors equals 1. The loop does not stop
        ' early, but the result is the same either way.
        Exento = False
        For i As Integer = 1 To 20
            If Origen.DefProd.Prod_Factor(i) = 1 Then
                Exento = True
            End If
        Next
        ' Called after Prod_FactorAlt, Prod_Factor and Exento are copied, so the tax table
        ' reflects the copied product, and before the prices are set.
        Get_TabImpto(True, True)

        ' The prices are taken directly from Origen after the tax table is rebuilt.
        PrecioIngreso = Origen.PrecioIngreso

        precio = Origen.precio


        swValidaProd = False
    End Function
    ''' <summary>
    ''' Copies only the product, description, unit, entered price and tax factors, then rebuilds the
    ''' tax table. Discounts, quantities, series, lots and the base-currency price are not copied.
    ''' </summary>
    Public Function CopiarPrimeraSerie(Origen As elvavelDocumentoD)

        producto = Origen.producto
        Descripcion = Origen.Descripcion
        UnidadIngreso = Origen.UnidadIngreso
        PrecioIngreso = Origen.PrecioIngreso


        DefProd.Prod_Factor = Origen.DefProd.Prod_Factor
        Get_TabImpto(True, True)

    End Function

End Class
End Namespace
