' Loads the pending lines of origin documents, read from the first table of a DataSet, into the
' current document's product collection, one row per product. For each row, the code takes the
' entry at the 1-based position cont from Documento.Productos into the shared Producto member and
' fills its fields from the row's columns. Quantities and prices are reduced by what was already
' assigned, unless the document type uses simple detail. The code works on class-level state
' (Producto, Documento, Curtipodocto, oDtProd, ParamGeneral), so the document, its type and its
' product collection must be set before the call.
Option Compare Text
Imports brimeMex.brimeMex
Imports elvavelPOSDA_General
Imports elvavelPOSDA_ParamSistema
Imports elvavelPOSDA_ParamGenerales

Imports System.Data
Imports System.Data.SqlClient
Imports ElvavelGeneral.General
Partial Public Class elvavelPOSDA_Documentos


    ''' <summary>
    ''' Fills products 1 to n from the n rows of ds.Tables(0), renumbering them 1 to n in row order.
    ''' Only the first table is read, so ds must have at least one table. isprecioDp is copied into
    ''' each product's ConservaValores and DefProd.Prod_DoctoOrigenVal.
    ''' </summary>
    Public Sub CargarColeccionProductosSelecPendientes(ByVal ds As DataSet, Optional ByVal CANJE As Boolean = False, _
                                      Optional ByVal previosnuevo As Boolean = False, Optional ByVal isprecioDp As Boolean = False)

        Dim dr As DataRow
        Dim i As Integer

        Dim dt As DataTable
        Dim cont As Integer
        Dim para As New elvavelPOSDA_ParamGenerales

        Dim largoTramo As Integer
        Dim secuencia As Integer
        Dim linea As Integer

        ' Holds the volume price worked out from a percentage when the row's volume type is not
        ' "Valor".
        Dim pocentajeinterpulation As Double
        ' The new document's sequence starts at 1 whatever sequence numbers the origin lines
        ' carry, and rises by one per row.
        secuencia = 1


        linea = 2
        dt = ds.Tables(0)

        ' The 1-based index into Documento.Productos, advanced together with secuencia, so product
        ' k always gets sequence k.
        cont = 1

        ' With an empty table nothing is written and the collection keeps whatever it held.
        If dt.Rows.Count > 0 Then
            For Each dr In dt.Rows
                Producto = Documento.Productos(cont)
                ' The flag stays True while fields are loaded and is set back to False once the
                ' row is done.
                Producto.swValidaProd = True
                ' The array has slots 0 to 20, but only 1 to 20 are filled, from columns Factor1
                ' to Factor20, so slot 0 stays 0.
                Dim AuxFactor(20) As Integer
                Dim aux As Integer
                For aux = 1 To 20
                    AuxFactor(aux) = Sql2Vb(dr("Factor" & aux), VBTypeEnum.eLong)
                    ' Any factor equal to 1 marks the product as exempt. The flag is only ever set
                    ' to True here, never cleared.
                    If AuxFactor(aux) = 1 Then
                        Producto.Exento = True
                    End If
                Next

                ' Product and definition get the same array instance, since arrays are reference
                ' types, so a later change through one is seen through the other.
                Producto.Factor = AuxFactor

                ' For accounting-auxiliary document types, the row is handed to Set_ProdAuxContab
                ' before the remaining fields are loaded.
                If Curtipodocto.IsAuxContab Then
                    Set_ProdAuxContab(dr, Producto, True)

                End If
                Producto.DefProd.Prod_Factor = AuxFactor


                ' SecuenciaOrigen is set again from the same column further down, and may be
                ' replaced by the Secuenciaorigen column when oDtProd has rows.
                Producto.SecuenciaOrigen = Sql2Vb(dr("Secuencia"), VBTypeEnum.eLong)
                ' Secuencia and Linea both take the new running number, not the origin's
                ' numbering.
                Producto.Secuencia = Sql2Vb(secuencia, VBTypeEnum.eLong)

                'Linea le doy el valor de EL numero de secuencia
                Producto.Linea = Sql2Vb(secuencia, VBTypeEnum.eLong)
                Producto.producto = Sql2Vb(dr("Producto"), VBTypeEnum.String)

                ' Normal detail keeps only the pending balance: with Cantidad 10 and
                ' CantidadAsignada 4, the new line gets 6. The same assigned amount is taken from
                ' CantidadIngreso.
                If Not Curtipodocto.DetalleSimple Then
                    Producto.Cantidad = Sql2Vb(dr("Cantidad"), VBTypeEnum.Double) - Sql2Vb(dr("CantidadAsignada"), VBTypeEnum.Double)
                    Producto.CantidadIngreso = Sql2Vb(dr("CantidadIngreso"), VBTypeEnum.Double) - Sql2Vb(dr("CantidadAsignada"), VBTypeEnum.Double)
                    Producto.precio = Sql2Vb(dr("precio"), VBTypeEnum.Double)
                    Producto.PrecioIngreso = Sql2Vb(dr("PrecioIngreso"), VBTypeEnum.Double)
                Else
                    ' Simple detail turns the line into one unit priced at the unassigned amount.
                    ' With Subtotal 1000, MontoAsignado 200 and Paridad 1.5, precio is 800 and
                    ' PrecioIngreso is 1000 - 300 = 700.
                    Producto.Cantidad = 1
                    Producto.CantidadIngreso = 1
                    Producto.precio = Sql2Vb(dr("Subtotal"), VBTypeEnum.Double) - Sql2Vb(dr("MontoAsignado"), VBTypeEnum.Double)
                    Producto.PrecioIngreso = Sql2Vb(dr("Subtotal"), VBTypeEnum.Double) - (Sql2Vb(dr("MontoAsignado"), VBTypeEnum.Double) * Sql2Vb(dr("Paridad"), VBTypeEnum.Double))
                End If
                Producto.ConservaValores = isprecioDp
                Producto.Descripcion = Sql2Vb(dr("Descripcion"), VBTypeEnum.String)
                Producto.Costo = Sql2Vb(dr("Costo"), VBTypeEnum.Double)
                Producto.Impuesto = Sql2Vb(dr("Impuesto"), VBTypeEnum.Double)


                Producto.DRGlobal = Sql2Vb(dr("DRGlobal"), VBTypeEnum.Double)
                Producto.DRGlobal1 = Sql2Vb(dr("DRGlobal1"), VBTypeEnum.Double)
                Producto.DRGlobal2 = Sql2Vb(dr("DRGlobal2"), VBTypeEnum.Double)
                Producto.DRGlobal3 = Sql2Vb(dr("DRGlobal3"), VBTypeEnum.Double)
                Producto.DRGlobal4 = Sql2Vb(dr("DRGlobal4"), VBTypeEnum.Double)
                Producto.DRGlobal5 = Sql2Vb(dr("DRGlobal5"), VBTypeEnum.Double)


                Producto.UnidadIngreso = Sql2Vb(dr("UnidadIngreso"), VBTypeEnum.String)
                Producto.ImpuestoIngreso = Sql2Vb(dr("ImpuestoIngreso"), VBTypeEnum.Double)
                Producto.DRGlobalIngreso = Sql2Vb(dr("DRGlobalIngreso"), VBTypeEnum.Double)
                Producto.DRGlobal1Ingreso = Sql2Vb(dr("DRGlobal1Ingreso"), VBTypeEnum.Double)
                Producto.DRGlobal2Ingreso = Sql2Vb(dr("DRGlobal2Ingreso"), VBTypeEnum.Double)
                Producto.DRGlobal3Ingreso = Sql2Vb(dr("DRGlobal3Ingreso"), VBTypeEnum.Double)
                Producto.DRGlobal4Ingreso = Sql2Vb(dr("DRGlobal4Ingreso"), VBTypeEnum.Double)
                Producto.DRGlobal5Ingreso = Sql2Vb(dr("DRGlobal5Ingreso"), VBTypeEnum.Double)


                Producto.PorcentajeDR1 = Sql2Vb(dr("PorcentajeDR"), VBTypeEnum.Double)
                Producto.PorcentajeDR2 = Sql2Vb(dr("PorcentajeDR2"), VBTypeEnum.Double)
                Producto.PorcentajeDR3 = Sql2Vb(dr("PorcentajeDR3"), VBTypeEnum.Double)
                Producto.PorcentajeDR4 = Sql2Vb(dr("PorcentajeDR4"), VBTypeEnum.Double)
                Producto.PorcentajeDR5 = Sql2Vb(dr("PorcentajeDR5"), VBTypeEnum.Double)
                ' The total discount percentage is the sum of the five parts, so 5, 2, 0, 0, 0
                ' gives 7.
                Producto.PorcentajeDR = Producto.PorcentajeDR1 + Producto.PorcentajeDR2 + Producto.PorcentajeDR3 + Producto.PorcentajeDR4 + Producto.PorcentajeDR5

                Producto.ValPorcentajeDR1 = Sql2Vb(dr("ValPorcentajeDR1"), VBTypeEnum.Double)
                Producto.ValPorcentajeDR2 = Sql2Vb(dr("ValPorcentajeDR2"), VBTypeEnum.Double)
                Producto.ValPorcentajeDR3 = Sql2Vb(dr("ValPorcentajeDR3"), VBTypeEnum.Double)
                Producto.ValPorcentajeDR4 = Sql2Vb(dr("ValPorcentajeDR4"), VBTypeEnum.Double)
                Producto.ValPorcentajeDR5 = Sql2Vb(dr("ValPorcentajeDR5"), VBTypeEnum.Double)

                Producto.Serie = Sql2Vb(dr("Serie"), VBTypeEnum.String)
                Producto.Lote = Sql2Vb(dr("Lote"), VBTypeEnum.String)
                ' This comparison ignores case because of Option Compare Text, so "s" also enables
                ' the expiry date.
                If Sql2Vb(dr("BFechaVcto"), VBTypeEnum.String) = "S" Then
                    ' A null date becomes the 1900 marker. DateTime.Parse reads the text with the
                    ' current culture's date format.
                    Producto.FechaVcto = DateTime.Parse(IIf(IsNothing(dr("FechaVcto")) Or IsDBNull(dr("FechaVcto")), "01/01/1900", dr("FechaVcto").ToString))
                    ' Both a missing date and a stored 1900 date fall back to the document date.
                    If Producto.FechaVcto.Year = 1900 Then
                        Producto.FechaVcto = Sql2Vb(Documento.Fecha, VBTypeEnum.Date)
                    End If
                Else
                    ' Products without an expiry flag carry the 1900 marker, converted implicitly
                    ' from the string.
                    Producto.FechaVcto = "01/01/1900"
                End If
                Producto.FechaEntrega = Sql2Vb(dr("FechaEntrega"), VBTypeEnum.Date)
                Producto.CentroCosto = Sql2Vb(dr("CentroCosto"), VBTypeEnum.String)

                ' These origin references can be replaced below when oDtProd holds rows.
                Producto.TipodoctoOrigen = Sql2Vb(dr("TipoDocto"), VBTypeEnum.String)
                Producto.CorrelativoOrigen = Sql2Vb(dr("Correlativo"), VBTypeEnum.Double)
                Producto.Receta = Sql2Vb(dr("Receta"), VBTypeEnum.String)
                Producto.SecuenciaKit = Sql2Vb(dr("SecuenciaKit"), VBTypeEnum.Double)

                Producto.NumeroOrigen = Sql2Vb(dr("NumeroOrigen"), VBTypeEnum.String)
                Producto.SecuenciaOrigen = Sql2Vb(dr("Secuencia"), VBTypeEnum.eLong)
                Producto.LineaOrigen = Sql2Vb(dr("Linea"), VBTypeEnum.eLong)
                Producto.SaldoOrigen = Sql2Vb(dr("SaldoOrigen"), VBTypeEnum.Double)

                Producto.SerieOrigen = Sql2Vb(dr("SerieOrigen"), VBTypeEnum.String)
                Producto.LoteOrigen = Sql2Vb(dr("LoteOrigen"), VBTypeEnum.String)
                ' The origin expiry keeps the stored date as it is, whether or not the expiry flag
                ' is set and without the document-date fallback.
                Producto.FechaVctoOrigen = Sql2Vb(dr("FechaVcto"), VBTypeEnum.Date)

                Producto.Bodega = Sql2Vb(dr("Bodega"), VBTypeEnum.String)
                Producto.Ubicacion = Sql2Vb(dr("Ubicacion"), VBTypeEnum.String)
                Producto.Cuenta = Sql2Vb(dr("cuenta"), VBTypeEnum.String)


                ' The new line starts with nothing assigned; MontoAsignado is likewise zeroed
                ' below.
                Producto.CantidadAsignada = 0
                Producto.Comentario = Sql2Vb(dr("Comentario"), VBTypeEnum.String)

                Producto.FactorInventario = Sql2Vb(dr("FactorInventario"), VBTypeEnum.eLong)
                Producto.FactorInvProyectado = Sql2Vb(dr("FactorInvProyectado"), VBTypeEnum.eLong)

                ' The line date is always the document date, not a date from the row.
                Producto.Fecha = Sql2Vb(Documento.Fecha, VBTypeEnum.Date)

                Producto.UniMedDynamic = Sql2Vb(dr("UniMedDynamic"), VBTypeEnum.Double)
                Producto.ProdAlias = Sql2Vb(dr("ProdAlias"), VBTypeEnum.String)

                Producto.MontoAsignado = 0

                Producto.PrecioBimoneda = Sql2Vb(dr("PrecioBimoneda"), VBTypeEnum.Double)
                Producto.SubTotalBimoneda = Sql2Vb(dr("SubTotalBimoneda"), VBTypeEnum.Double)
                Producto.ImpuestoBimoneda = Sql2Vb(dr("ImpuestoBimoneda"), VBTypeEnum.Double)
                Producto.NetoBimoneda = Sql2Vb(dr("NetoBimoneda"), VBTypeEnum.Double)

                Producto.DRGlobalBimoneda = Sql2Vb(dr("DrGlobalBimoneda"), VBTypeEnum.Double)
                Producto.DRGlobal1Bimoneda = Sql2Vb(dr("DrGlobal1Bimoneda"), VBTypeEnum.Double)
                Producto.DRGlobal2Bimoneda = Sql2Vb(dr("DrGlobal2Bimoneda"), VBTypeEnum.Double)
                Producto.DRGlobal3Bimoneda = Sql2Vb(dr("DrGlobal3Bimoneda"), VBTypeEnum.Double)
                Producto.DRGlobal4Bimoneda = Sql2Vb(dr("DrGlobal4Bimoneda"), VBTypeEnum.Double)
                Producto.DRGlobal5Bimoneda = Sql2Vb(dr("DrGlobal5Bimoneda"), VBTypeEnum.Double)
                Producto.TotalBimoneda = Sql2Vb(dr("TotalBimoneda"), VBTypeEnum.Double)


                Producto.Analisis1 = Sql2Vb(dr("Analisis1"), VBTypeEnum.String)
                Producto.Analisis2 = Sql2Vb(dr("Analisis2"), VBTypeEnum.String)
                Producto.Analisis3 = Sql2Vb(dr("Analisis3"), VBTypeEnum.String)
                Producto.Analisis4 = Sql2Vb(dr("Analisis4"), VBTypeEnum.String)
                Producto.Analisis5 = Sql2Vb(dr("Analisis5"), VBTypeEnum.String)
                Producto.Analisis6 = Sql2Vb(dr("Analisis6"), VBTypeEnum.String)
                Producto.Analisis7 = Sql2Vb(dr("Analisis7"), VBTypeEnum.String)
                Producto.Analisis8 = Sql2Vb(dr("Analisis8"), VBTypeEnum.String)
                Producto.Analisis9 = Sql2Vb(dr("Analisis9"), VBTypeEnum.String)
                Producto.Analisis10 = Sql2Vb(dr("Analisis10"), VBTypeEnum.String)
                Producto.Analisis11 = Sql2Vb(dr("Analisis11"), VBTypeEnum.String)
                Producto.Analisis12 = Sql2Vb(dr("Analisis12"), VBTypeEnum.String)
                Producto.Analisis13 = Sql2Vb(dr("Analisis13"), VBTypeEnum.String)
                Producto.Analisis14 = Sql2Vb(dr("Analisis14"), VBTypeEnum.String)
                Producto.Analisis15 = Sql2Vb(dr("Analisis15"), VBTypeEnum.String)
                Producto.Analisis16 = Sql2Vb(dr("Analisis16"), VBTypeEnum.String)
                Producto.Analisis17 = Sql2Vb(dr("Analisis17"), VBTypeEnum.String)
                Producto.Analisis18 = Sql2Vb(dr("Analisis18"), VBTypeEnum.String)
                Producto.Analisis19 = Sql2Vb(dr("Analisis19"), VBTypeEnum.String)
                Producto.Analisis20 = Sql2Vb(dr("Analisis20"), VBTypeEnum.String)
                Producto.Analisis21 = Sql2Vb(dr("Analisis21"), VBTypeEnum.String)
                Producto.Analisis22 = Sql2Vb(dr("Analisis22"), VBTypeEnum.String)
                Producto.Analisis23 = Sql2Vb(dr("Analisis23"), VBTypeEnum.String)
                Producto.Analisis24 = Sql2Vb(dr("Analisis24"), VBTypeEnum.String)
                Producto.Analisis25 = Sql2Vb(dr("Analisis25"), VBTypeEnum.String)
                Producto.Analisis26 = Sql2Vb(dr("Analisis26"), VBTypeEnum.String)
                Producto.Analisis27 = Sql2Vb(dr("Analisis27"), VBTypeEnum.String)
                Producto.Analisis28 = Sql2Vb(dr("Analisis28"), VBTypeEnum.String)
                Producto.Analisis29 = Sql2Vb(dr("Analisis29"), VBTypeEnum.String)
                Producto.Analisis30 = Sql2Vb(dr("Analisis30"), VBTypeEnum.String)
                Producto.DefProd.Prod_KVirtual = Sql2Vb(dr("KitVirtual"), VBTypeEnum.Logico)

                Producto.DefProd.Prod_Producto = Sql2Vb(dr("producto"), VBTypeEnum.String)
                Producto.DefProd.Prod_Unidad = Sql2Vb(dr("prod_Unidad"), VBTypeEnum.String)
                Producto.DefProd.Prod_Decimales = Sql2Vb(dr("prod_Decimales"), VBTypeEnum.Integer)
                Producto.DefProd.Prod_UnidadAlt = Sql2Vb(dr("prod_UnidadAlt"), VBTypeEnum.String)
                Producto.DefProd.Prod_DecimalesAlt = Sql2Vb(dr("prod_Decimalesalt"), VBTypeEnum.Integer)
                Producto.DefProd.Prod_FactorAlt = Sql2Vb(dr("prod_FactorAlt"), VBTypeEnum.eLong)
                Producto.DefProd.Prod_Serie = Sql2Vb(dr("prod_serie"), VBTypeEnum.Logico)
                Producto.DefProd.Prod_Lote = Sql2Vb(dr("prod_lote"), VBTypeEnum.Logico)
                Producto.DefProd.Prod_FechaVcto = Sql2Vb(dr("prod_fechavcto"), VBTypeEnum.Logico)
                Producto.DefProd.Prod_CostoEstandar = Sql2Vb(dr("prod_costoestandar"), VBTypeEnum.Double)
                Producto.DefProd.Prod_Costo = Sql2Vb(dr("prod_costo"), VBTypeEnum.Double)
                Producto.DefProd.Prod_PrecioVenta = Sql2Vb(dr("prod_precioventA"), VBTypeEnum.Double)
                Producto.DefProd.Prod_ValidaStock = Sql2Vb(dr("prod_ValidaStock"), VBTypeEnum.Logico)



                Producto.DefProd.Prod_PrecioListaP = Sql2Vb(dr("PrecioListaP"), VBTypeEnum.Double)
                ' MontoAsignado was set to 0 above, so this equals LPPrecio. Moving this line
                ' before that reset would subtract the loaded value instead.
                Producto.DefProd.Prod_LPPrecio = Sql2Vb(dr("LPPrecio"), VBTypeEnum.Double) - Producto.MontoAsignado
                Producto.DefProd.Prod_LPMoneda = Sql2Vb(dr("LPMoneda"), VBTypeEnum.String)
                Producto.DefProd.Prod_LPMaxDesc = Sql2Vb(dr("LPMaxDesc"), VBTypeEnum.Double)
                Producto.DefProd.Prod_LPMaxDesc1 = Sql2Vb(dr("LPMaxDesc1"), VBTypeEnum.Double)
                Producto.DefProd.Prod_LPMaxDesc2 = Sql2Vb(dr("LPMaxDesc2"), VBTypeEnum.Double)
                Producto.DefProd.Prod_LPMaxDesc3 = Sql2Vb(dr("LPMaxDesc3"), VBTypeEnum.Double)
                Producto.DefProd.Prod_LPMaxDesc4 = Sql2Vb(dr("LPMaxDesc4"), VBTypeEnum.Double)
                Producto.DefProd.Prod_LPMaxDesc5 = Sql2Vb(dr("LPMaxDesc5"), VBTypeEnum.Double)
                ' The price-list id comes from the document, not from the row.
                Producto.DefProd.Prod_LPId = Documento.ListaPrecioID
                Producto.DefProd.Prod_FechaVigenciaLp = Sql2Vb(dr("FechaVigencialp"), VBTypeEnum.Date)
                Producto.DefProd.Prod_LpIntervalo = Sql2Vb(dr("Intervalo"), VBTypeEnum.Double)
                Producto.DefProd.Prod_LPPorcInt = Sql2Vb(dr("PorCENTAJEINT"), VBTypeEnum.Double)
                Producto.DefProd.Prod_LPCantVol = Sql2Vb(dr("CantidadVol"), VBTypeEnum.Double)
                Producto.DefProd.Prod_LPTipoVol = Sql2Vb(dr("TipoVol"), VBTypeEnum.String)
                Producto.DefProd.Prod_LPValorVol = Sql2Vb(dr("ValorCVol"), VBTypeEnum.Double)
                Producto.DefProd.Prod_TipoTramo = Sql2Vb(dr("TipoTramo"), VBTypeEnum.String)
                Producto.DefProd.Prod_TipoTramoDif = Sql2Vb(dr("TipoTramoDif"), VBTypeEnum.String)
                Producto.DefProd.Prod_DoctoOrigenVal = isprecioDp


                ' When the class-level oDtProd table has rows, origin type, correlative and
                ' sequence come from the TipoDoctoOrigen, CorrelativoOrigen and Secuenciaorigen
                ' columns instead, so the row must contain them in that case.
                If Not oDtProd Is Nothing Then
                    If oDtProd.Rows.Count > 0 Then
                        Producto.TipodoctoOrigen = Sql2Vb(dr("TipoDoctoOrigen"), VBTypeEnum.String)
                        Producto.CorrelativoOrigen = Sql2Vb(dr("CorrelativoOrigen"), VBTypeEnum.Double)
                        Producto.SecuenciaOrigen = Sql2Vb(dr("Secuenciaorigen"), VBTypeEnum.eLong)
                    End If
                End If
                Producto.OrigenCodigo = Sql2Vb(dr("OrigenCodigo"), VBTypeEnum.String)
                Producto.OrigenIngreso = Sql2Vb(dr("OrigenIngreso"), VBTypeEnum.String)
                ' A non-zero origin correlative sets FactorOrigen to 1; otherwise FactorOrigen
                ' keeps whatever value it already had.
                If Producto.CorrelativoOrigen <> 0 Then
                    Producto.FactorOrigen = 1
                End If


                ' Len used as a condition is True for any non-empty string, so an empty volume
                ' type leaves Prod_LPPrecioVol untouched. The "Valor" match also ignores case.
                If Len(Producto.DefProd.Prod_LPTipoVol) Then
                    If Producto.DefProd.Prod_LPTipoVol = "Valor" Then
                        Producto.DefProd.Prod_LPPrecioVol = Producto.DefProd.Prod_LPValorVol
                    Else
                        ' Percentage mode adds the rounded percentage to the list price: price 200
                        ' with ValorVol 10 gives 200 + 20 = 220, and a negative percentage lowers
                        ' the price. Rounding uses ParamGeneral.DecimalesPrecioMoneda.
                        pocentajeinterpulation = Producto.DefProd.Prod_LPPrecio + RoundB(Producto.DefProd.Prod_LPPrecio * Producto.DefProd.Prod_LPValorVol / 100, ParamGeneral.DecimalesPrecioMoneda)
                        Producto.DefProd.Prod_LPPrecioVol = pocentajeinterpulation

                    End If
                End If


                ' The product is marked as new, and its validation flag is cleared now that all
                ' fields are loaded.
                Producto.bnuevo = True
                Producto.swValidaProd = False

                ' Both counters move together, so position and sequence stay equal for the next
                ' row.
                cont = cont + 1
                secuencia = secuencia + 1
            Next
        End If

    End Sub
End Class
