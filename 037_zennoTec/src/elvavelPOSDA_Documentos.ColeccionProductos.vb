' Fills the document's existing product lines from the first table of a DataSet. Row n goes into
' Documento.Productos(n), counting from 1. Each row is copied column by column into the line and
' its DefProd definition block: Factor1..Factor20 are gathered into an array, and the five
' discount percentages are summed. While a line is being filled its swValidaProd flag is held
' True, then cleared, and bnuevo is set False. Producto is a class-level field, so when rows exist
' it ends pointing at the last line loaded. Unless CANJE is set, PosReadProductos receives each
' line right after it is filled.
Imports brimeMex.brimeMex
Imports elvavelGeneral.General

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Lines are fetched from Documento.Productos, not created, so the collection must already hold
    ''' a line for every row position. Only Tables(0) of ds is read. CANJE True skips the per-line
    ''' PosReadProductos step.
    ''' </summary>
    Public Sub CargarColeccionProductos(ByVal ds As DataSet, Optional ByVal CANJE As Boolean = False, Optional ByVal previosnuevo As Boolean = False)
        Dim dr As DataRow
        Dim dt As DataTable
        Dim UltCol As Integer
        Dim i As Integer
        ' A new array is made for every row. Index 0 is never written; the factors
        ' occupy 1..20 to match columns Factor1..Factor20.
        Dim vecFactor(20) As Integer
        UltCol = 2 'Segun el flujo del punto de venta
        ' Indexing Tables(0) on a DataSet with no tables throws before any line is touched.
        dt = ds.Tables(0)

        ' i is the 1-based position into Documento.Productos and advances once per row, so rows
        ' and lines are matched purely by order.
        i = 1
        ' With zero rows nothing is changed and PosReadProductos is never called.
        If dt.Rows.Count > 0 Then
            For Each dr In dt.Rows
                'Recuperamos el producto 
                Producto = Documento.Productos(i)
                ' The flag is raised before any field is written and lowered again near the end of
                ' the row, so it is True exactly while the line is being loaded from the row.
                Producto.swValidaProd = True
                ReDim vecFactor(20)

                ' Columns are looked up by the built names Factor1..Factor20, so all twenty must
                ' exist in the table. Each value is converted as Long and stored into the Integer
                ' array.
                For c As Integer = 1 To 20
                    vecFactor(c) = Sql2Vb(dr("Factor" & c.ToString), Tipo.Long)

                    ' A single factor equal to 1 is enough to mark the line exento. For example,
                    ' Factor3 = 1 and every other factor 0 gives Exento True. Nothing here sets
                    ' Exento back to False, so a line that already had it True keeps it.
                    If vecFactor(c) = 1 Then
                        Producto.Exento = True
                    End If
                Next
                ' The same array built from this row is assigned to both Producto.Factor and
                ' DefProd.Prod_Factor.
                Producto.Factor = vecFactor
                ' Set_ProdAuxContab runs once the factors are set but before any other column of
                ' the row has been copied into the line.
                If Curtipodocto.IsAuxContab Then

                    Set_ProdAuxContab(dr, Producto, True)
                End If
                Producto.DefProd.Prod_Factor = vecFactor


                Producto.Secuencia = Sql2Vb(dr("Secuencia"), Tipo.Long)
                Producto.Linea = Sql2Vb(dr("Linea"), Tipo.Long)
                ' The same "Producto" column is read again into DefProd.Prod_Producto further
                ' down, so the line code and its definition code always come from one value.
                Producto.producto = Sql2Vb(dr("Producto"), Tipo.StringT)
                Producto.Cantidad = Sql2Vb(dr("Cantidad"), Tipo.Double)
                Producto.Descripcion = Sql2Vb(dr("Descripcion"), Tipo.StringT)
                Producto.precio = Sql2Vb(dr("Precio"), Tipo.Double)
                Producto.Costo = Sql2Vb(dr("Costo"), Tipo.Double)
                Producto.Subtotal = Sql2Vb(dr("SubTotal"), Tipo.Double)
                Producto.Impuesto = Sql2Vb(dr("Impuesto"), Tipo.Double)
                Producto.Neto = Sql2Vb(dr("Neto"), Tipo.Double)
                Producto.DRGlobal = Sql2Vb(dr("DRGlobal"), Tipo.Double)
                Producto.DRGlobal1 = Sql2Vb(dr("DRGlobal1"), Tipo.Double)
                Producto.DRGlobal2 = Sql2Vb(dr("DRGlobal2"), Tipo.Double)
                Producto.DRGlobal3 = Sql2Vb(dr("DRGlobal3"), Tipo.Double)
                Producto.DRGlobal4 = Sql2Vb(dr("DRGlobal4"), Tipo.Double)
                Producto.DRGlobal5 = Sql2Vb(dr("DRGlobal5"), Tipo.Double)
                Producto.total = Sql2Vb(dr("Total"), Tipo.Double)
                Producto.PrecioAjustado = Sql2Vb(dr("PrecioAjustado"), Tipo.Double)
                'Ingreso 
                Producto.UnidadIngreso = Sql2Vb(dr("UnidadIngreso"), Tipo.StringT)
                Producto.CantidadIngreso = Sql2Vb(dr("CantidadIngreso"), Tipo.Double) 'Resultado de la regla del 3
                Producto.SubTotalIngreso = Sql2Vb(dr("SubTotalIngreso"), Tipo.Double)
                Producto.ImpuestoIngreso = Sql2Vb(dr("ImpuestoIngreso"), Tipo.Double)
                Producto.NetoIngreso = Sql2Vb(dr("NetoIngreso"), Tipo.Double)
                Producto.DRGlobalIngreso = Sql2Vb(dr("DRGlobalIngreso"), Tipo.Double)
                Producto.DRGlobal1Ingreso = Sql2Vb(dr("DRGlobal1Ingreso"), Tipo.Double)
                Producto.DRGlobal2Ingreso = Sql2Vb(dr("DRGlobal2Ingreso"), Tipo.Double)
                Producto.DRGlobal3Ingreso = Sql2Vb(dr("DRGlobal3Ingreso"), Tipo.Double)
                Producto.DRGlobal4Ingreso = Sql2Vb(dr("DRGlobal4Ingreso"), Tipo.Double)
                Producto.DRGlobal5Ingreso = Sql2Vb(dr("DRGlobal5Ingreso"), Tipo.Double)
                Producto.TotalIngreso = Sql2Vb(dr("TotalIngreso"), Tipo.Double)
                Producto.PrecioIngreso = Sql2Vb(dr("PrecioIngreso"), Tipo.Double)
                ' PorcentajeDR1 is taken from the column named "PorcentajeDR", while the other
                ' four read the numbered columns PorcentajeDR2..PorcentajeDR5.
                Producto.PorcentajeDR1 = Sql2Vb(dr("PorcentajeDR"), Tipo.Double)
                Producto.PorcentajeDR2 = Sql2Vb(dr("PorcentajeDR2"), Tipo.Double)
                Producto.PorcentajeDR3 = Sql2Vb(dr("PorcentajeDR3"), Tipo.Double)
                Producto.PorcentajeDR4 = Sql2Vb(dr("PorcentajeDR4"), Tipo.Double)
                Producto.PorcentajeDR5 = Sql2Vb(dr("PorcentajeDR5"), Tipo.Double)
                ' The total discount percentage is the plain sum of the five. For example, 5, 2,
                ' 0, 0 and 0 give PorcentajeDR = 7.
                Producto.PorcentajeDR = Producto.PorcentajeDR1 + Producto.PorcentajeDR2 + Producto.PorcentajeDR3 + Producto.PorcentajeDR4 + Producto.PorcentajeDR5
                Producto.ValPorcentajeDR1 = Sql2Vb(dr("ValPorcentajeDR1"), Tipo.Double)
                Producto.ValPorcentajeDR2 = Sql2Vb(dr("ValPorcentajeDR2"), Tipo.Double)
                Producto.ValPorcentajeDR3 = Sql2Vb(dr("ValPorcentajeDR3"), Tipo.Double)
                Producto.ValPorcentajeDR4 = Sql2Vb(dr("ValPorcentajeDR4"), Tipo.Double)
                Producto.ValPorcentajeDR5 = Sql2Vb(dr("ValPorcentajeDR5"), Tipo.Double)
                Producto.Serie = Sql2Vb(dr("Serie"), Tipo.StringT)
                Producto.Lote = Sql2Vb(dr("Lote"), Tipo.StringT)
                ' Dates come through Sql2Vb with Tipo.Datetime, as FechaEntrega, FechaVctoOrigen
                ' and Fecha do below.
                Producto.FechaVcto = Sql2Vb(dr("FechaVcto"), Tipo.Datetime)
                Producto.FechaEntrega = Sql2Vb(dr("FechaEntrega"), Tipo.Datetime)
                Producto.CentroCosto = Sql2Vb(dr("CentroCosto"), Tipo.StringT)
                Producto.TipodoctoOrigen = Sql2Vb(dr("TipoDoctoOrigen"), Tipo.StringT)
                Producto.CorrelativoOrigen = Sql2Vb(dr("CorrelativoOrigen"), Tipo.Double)
                Producto.NumeroOrigen = Sql2Vb(dr("NumeroOrigen"), Tipo.StringT)
                Producto.SecuenciaOrigen = Sql2Vb(dr("SecuenciaOrigen"), Tipo.Long)
                Producto.LineaOrigen = Sql2Vb(dr("LineaOrigen"), Tipo.Long)
                Producto.SaldoOrigen = Sql2Vb(dr("SaldoOrigen"), Tipo.Double)
                Producto.SerieOrigen = Sql2Vb(dr("SerieOrigen"), Tipo.StringT)
                Producto.LoteOrigen = Sql2Vb(dr("LoteOrigen"), Tipo.StringT)
                Producto.FechaVctoOrigen = Sql2Vb(dr("FechaVctoOrigen"), Tipo.Datetime)
                Producto.Bodega = Sql2Vb(dr("Bodega"), Tipo.StringT)
                Producto.Ubicacion = Sql2Vb(dr("Ubicacion"), Tipo.StringT)
                Producto.Cuenta = Sql2Vb(dr("cuenta"), Tipo.StringT)
                Producto.CantidadAsignada = Sql2Vb(dr("CantidadAsignada"), Tipo.Double)
                Producto.Comentario = Sql2Vb(dr("Comentario"), Tipo.StringT)
                Producto.FactorInventario = Sql2Vb(dr("FactorInventario"), Tipo.Long)
                Producto.FactorInvProyectado = Sql2Vb(dr("FactorInvProyectado"), Tipo.Long)
                Producto.Fecha = Sql2Vb(dr("Fecha"), Tipo.Datetime)
                Producto.Vigente = Sql2Vb(dr("Vigente"), Tipo.StringT)
                Producto.UniMedDynamic = Sql2Vb(dr("UniMedDynamic"), Tipo.Double)
                Producto.OrigenIngreso = Sql2Vb(dr("OrigenIngreso"), Tipo.StringT)
                Producto.OrigenCodigo = Sql2Vb(dr("OrigenCodigo"), Tipo.StringT)
                Producto.ProdAlias = Sql2Vb(dr("ProdAlias"), Tipo.StringT)
                'Auxiliar 
                Producto.PrecioBimoneda = Sql2Vb(dr("PrecioBimoneda"), Tipo.Double)
                Producto.SubTotalBimoneda = Sql2Vb(dr("SubTotalBimoneda"), Tipo.Double)
                Producto.ImpuestoBimoneda = Sql2Vb(dr("ImpuestoBimoneda"), Tipo.Double)
                Producto.NetoBimoneda = Sql2Vb(dr("NetoBimoneda"), Tipo.Double)
                ' Column names in this block are written with mixed case, for example
                ' "DrGlobalBimoneda". DataRow lookup by name is case-insensitive unless two
                ' columns differ only in case, so these still resolve.
                Producto.DRGlobalBimoneda = Sql2Vb(dr("DrGlobalBimoneda"), Tipo.Double)
                Producto.DRGlobal1Bimoneda = Sql2Vb(dr("DrGlobal1Bimoneda"), Tipo.Double)
                Producto.DRGlobal2Bimoneda = Sql2Vb(dr("DrGlobal2Bimoneda"), Tipo.Double)
                Producto.DRGlobal3Bimoneda = Sql2Vb(dr("DrGlobal3Bimoneda"), Tipo.Double)
                Producto.DRGlobal4Bimoneda = Sql2Vb(dr("DrGlobal4Bimoneda"), Tipo.Double)
                Producto.DRGlobal5Bimoneda = Sql2Vb(dr("DrGlobal5Bimoneda"), Tipo.Double)
                Producto.TotalBimoneda = Sql2Vb(dr("TotalBimoneda"), Tipo.Double)
                'Analisis
                Producto.Analisis1 = Sql2Vb(dr("Analisis1"), Tipo.StringT)
                Producto.Analisis2 = Sql2Vb(dr("Analisis2"), Tipo.StringT)
                Producto.Analisis3 = Sql2Vb(dr("Analisis3"), Tipo.StringT)
                Producto.Analisis4 = Sql2Vb(dr("Analisis4"), Tipo.StringT)
                Producto.Analisis5 = Sql2Vb(dr("Analisis5"), Tipo.StringT)
                Producto.Analisis6 = Sql2Vb(dr("Analisis6"), Tipo.StringT)
                Producto.Analisis7 = Sql2Vb(dr("Analisis7"), Tipo.StringT)
                Producto.Analisis8 = Sql2Vb(dr("Analisis8"), Tipo.StringT)
                Producto.Analisis9 = Sql2Vb(dr("Analisis9"), Tipo.StringT)
                Producto.Analisis10 = Sql2Vb(dr("Analisis10"), Tipo.StringT)
                Producto.Analisis11 = Sql2Vb(dr("Analisis11"), Tipo.StringT)
                Producto.Analisis12 = Sql2Vb(dr("Analisis12"), Tipo.StringT)
                Producto.Analisis13 = Sql2Vb(dr("Analisis13"), Tipo.StringT)
                Producto.Analisis14 = Sql2Vb(dr("Analisis14"), Tipo.StringT)
                Producto.Analisis15 = Sql2Vb(dr("Analisis15"), Tipo.StringT)
                Producto.Analisis16 = Sql2Vb(dr("Analisis16"), Tipo.StringT)
                Producto.Analisis17 = Sql2Vb(dr("Analisis17"), Tipo.StringT)
                Producto.Analisis18 = Sql2Vb(dr("Analisis18"), Tipo.StringT)
                Producto.Analisis19 = Sql2Vb(dr("Analisis19"), Tipo.StringT)
                Producto.Analisis20 = Sql2Vb(dr("Analisis20"), Tipo.StringT)
                Producto.Analisis21 = Sql2Vb(dr("Analisis21"), Tipo.StringT)
                Producto.Analisis22 = Sql2Vb(dr("Analisis22"), Tipo.StringT)
                Producto.Analisis23 = Sql2Vb(dr("Analisis23"), Tipo.StringT)
                Producto.Analisis24 = Sql2Vb(dr("Analisis24"), Tipo.StringT)
                Producto.Analisis25 = Sql2Vb(dr("Analisis25"), Tipo.StringT)
                Producto.Analisis26 = Sql2Vb(dr("Analisis26"), Tipo.StringT)
                Producto.Analisis27 = Sql2Vb(dr("Analisis27"), Tipo.StringT)
                Producto.Analisis28 = Sql2Vb(dr("Analisis28"), Tipo.StringT)
                Producto.Analisis29 = Sql2Vb(dr("Analisis29"), Tipo.StringT)
                Producto.Analisis30 = Sql2Vb(dr("Analisis30"), Tipo.StringT)
                'Datos del Producto para mantener consistencia en las validaciones de ingreso
                Producto.DefProd.Prod_KVirtual = Sql2Vb(dr("KitVirtual"), Tipo.Bit)
                Producto.DefProd.Prod_Producto = Sql2Vb(dr("producto"), Tipo.StringT)
                Producto.DefProd.Prod_Unidad = Sql2Vb(dr("prod_Unidad"), Tipo.StringT)
                Producto.DefProd.Prod_Decimales = Sql2Vb(dr("prod_Decimales"), Tipo.Int)
                Producto.DefProd.Prod_UnidadAlt = Sql2Vb(dr("prod_UnidadAlt"), Tipo.StringT)
                Producto.DefProd.Prod_DecimalesAlt = Sql2Vb(dr("prod_Decimalesalt"), Tipo.Int)
                Producto.DefProd.Prod_FactorAlt = Sql2Vb(dr("prod_FactorAlt"), Tipo.Long)
                Producto.DefProd.Prod_Serie = Sql2Vb(dr("prod_serie"), Tipo.Bit)
                Producto.DefProd.Prod_Lote = Sql2Vb(dr("prod_lote"), Tipo.Bit)
                Producto.DefProd.Prod_FechaVcto = Sql2Vb(dr("prod_fechavcto"), Tipo.Bit)
                Producto.DefProd.Prod_CostoEstandar = Sql2Vb(dr("prod_costoestandar"), Tipo.Double)
                Producto.DefProd.Prod_Costo = Sql2Vb(dr("prod_costo"), Tipo.Double)
                ' Spellings such as "prod_precioventA" and "PorCENTAJEINT" resolve for the same
                ' case-insensitive reason.
                Producto.DefProd.Prod_PrecioVenta = Sql2Vb(dr("prod_precioventA"), Tipo.Double)
                Producto.DefProd.Prod_ValidaStock = Sql2Vb(dr("prod_ValidaStock"), Tipo.Bit)
                Producto.DefProd.Prod_PrecioListaP = Sql2Vb(dr("PrecioListaP"), Tipo.Double)
                ' MontoAsignado is not read from the row. Whatever value the line already holds is
                ' subtracted from the list price. For example, LPPrecio 100 with MontoAsignado 16
                ' stores 84.
                Producto.DefProd.Prod_LPPrecio = Sql2Vb(dr("LPPrecio"), Tipo.Double) - Producto.MontoAsignado ' ESTTA ES LA ECUACION Q RESUELVE EL MONTO SIN IMPUESTOS
                Producto.DefProd.Prod_LPMoneda = Sql2Vb(dr("LPMoneda"), Tipo.StringT)
                Producto.DefProd.Prod_LPMaxDesc = Sql2Vb(dr("LPMaxDesc"), Tipo.Double)
                Producto.DefProd.Prod_LPMaxDesc1 = Sql2Vb(dr("LPMaxDesc1"), Tipo.Double)
                Producto.DefProd.Prod_LPMaxDesc2 = Sql2Vb(dr("LPMaxDesc2"), Tipo.Double)
                Producto.DefProd.Prod_LPMaxDesc3 = Sql2Vb(dr("LPMaxDesc3"), Tipo.Double)
                Producto.DefProd.Prod_LPMaxDesc4 = Sql2Vb(dr("LPMaxDesc4"), Tipo.Double)
                Producto.DefProd.Prod_LPMaxDesc5 = Sql2Vb(dr("LPMaxDesc5"), Tipo.Double)
                ' The price list id is taken from the document, not from the row, so every line
                ' loaded gets the document's current ListaPrecioID.
                Producto.DefProd.Prod_LPId = Documento.ListaPrecioID
                Producto.DefProd.Prod_FechaVigenciaLp = Sql2Vb(dr("FechaVigencialp"), Tipo.Datetime)
                ' Intervalo, PorcentajeInt and the volume columns (CantidadVol, TipoVol,
                ' ValorCVol) carry the price list's interval and volume settings for the line.
                Producto.DefProd.Prod_LpIntervalo = Sql2Vb(dr("Intervalo"), Tipo.Double)
                Producto.DefProd.Prod_LPPorcInt = Sql2Vb(dr("PorCENTAJEINT"), Tipo.Double)
                Producto.DefProd.Prod_LPCantVol = Sql2Vb(dr("CantidadVol"), Tipo.Double)
                Producto.DefProd.Prod_LPTipoVol = Sql2Vb(dr("TipoVol"), Tipo.StringT)
                Producto.DefProd.Prod_LPValorVol = Sql2Vb(dr("ValorCVol"), Tipo.Double)

                ' CorrelativoOrigen is a Double used as a condition. Any nonzero value, such as
                ' 1234, sets FactorOrigen to 1. Zero leaves FactorOrigen at whatever the line
                ' already had.
                If Producto.CorrelativoOrigen Then Producto.FactorOrigen = 1
                ' Lines filled here are marked as not new.
                Producto.bnuevo = False
                ' Clearing the flag ends the loading window opened at the start of the row, before
                ' the line is handed to PosReadProductos.
                Producto.swValidaProd = False
                ' The position advances before the read step, but PosReadProductos is passed the
                ' line object itself, so the order has no effect on which line it receives.
                i = i + 1

                'Si es canje no pasa Read
                If Not CANJE Then
                    ' Each line is passed only after all of its fields and its DefProd block are
                    ' filled.
                    PosReadProductos(Producto)
                End If

            Next
        End If
    End Sub


End Class
