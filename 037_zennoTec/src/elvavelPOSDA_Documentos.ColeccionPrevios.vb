Option Compare Text

Imports brimeMex.brimeMex
Imports System
Imports System.Text
Imports System.Data.SqlClient


Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Carga una coleccion de productos a partir de un dataset. Esta coleccion de productos se
    ''' usan para poblar una colección de productos de una Nota de Credito, Liquidacion de Facturas.
    ''' </summary>
    ''' <param name="productosprev"></param>
    ''' <param name="ds"></param>
    ''' <param name="indice"></param>
    ''' <param name="detallesimple"></param>
    ''' <param name="isprecioDp"></param>
    ''' <remarks></remarks>
    Public Sub CargarColeccionProductosPrevios(ByVal productosprev As Collection, ByVal saldosOrigen As Collection, ByVal ds As DataSet, ByVal indice As Integer, ByVal detallesimple As Boolean, ByVal isprecioDp As Boolean)

        ' Builds items of a credit note or invoice settlement from source document lines: row k of
        ' table 0 fills item k of productosprev, which must already hold at least one item per
        ' row. The saldosOrigen argument is not read in this method.
        Dim r As DataRow
        Dim DtDatos As DataTable
        Dim IndxFac As Integer
        Dim i As Integer
        Dim Factores As Object
        Dim VCantidad As Double
        Dim VCantidadIngreso As Double

        ' Factores gets slots 0 to 20. Slot 0 is never filled; slots 1 to 20 match columns Factor1
        ' to Factor20.
        ReDim Factores(20)
        IndxFac = 2
        DtDatos = ds.Tables(0)
        i = 1
        ' Whatever indice the caller passes, filling starts at item 1. The parameter is ByVal, so
        ' the caller's variable is unchanged.
        indice = 1

        If DtDatos.Rows.Count > 0 Then

            For Each r In DtDatos.Rows

                Producto = productosprev(indice)
                ' Stays True while the fields are assigned and goes back to False at the end of
                ' the row.
                Producto.swValidaProd = True

                ' VCantidad is needed later as the divisor when the net price is recomputed from
                ' Neto.
                VCantidad = FuncGeneral.Sql2Vb(r("Cantidad"), VariantType.Double)
                VCantidadIngreso = FuncGeneral.Sql2Vb(r("Cantidadingreso"), VariantType.Double)

                Producto.bnuevo = True
                Producto.producto = FuncGeneral.Sql2Vb(r("Producto"), VariantType.String)
                Producto.precio = FuncGeneral.Sql2Vb(r("Precio"), VariantType.Double)

                ' PrecioIngreso is read only when the source price is to be kept. The same flag is
                ' copied to ConservaValores here and to DefProd.Prod_DoctoOrigenVal further down.
                If isprecioDp Then
                    Producto.PrecioIngreso = FuncGeneral.Sql2Vb(r("PrecioIngreso"), VariantType.Double)
                End If

                Producto.ConservaValores = isprecioDp

                Producto.PorcentajeDR1 = FuncGeneral.Sql2Vb(r("PorcentajeDR"), VariantType.Double)
                Producto.PorcentajeDR2 = FuncGeneral.Sql2Vb(r("PorcentajeDR2"), VariantType.Double)
                Producto.PorcentajeDR3 = FuncGeneral.Sql2Vb(r("PorcentajeDR3"), VariantType.Double)
                Producto.PorcentajeDR4 = FuncGeneral.Sql2Vb(r("PorcentajeDR4"), VariantType.Double)
                Producto.PorcentajeDR5 = FuncGeneral.Sql2Vb(r("PorcentajeDR5"), VariantType.Double)
                ' The total discount is the plain sum of the five percentages. For example, 10 + 5
                ' + 0 + 0 + 0 gives 15. The price calculation near the end divides by this total.
                Producto.PorcentajeDR = Producto.PorcentajeDR1 + Producto.PorcentajeDR2 + Producto.PorcentajeDR3 + _
                                        Producto.PorcentajeDR4 + Producto.PorcentajeDR5

                Producto.Costo = FuncGeneral.Sql2Vb(r("Costo"), VariantType.Double)
                Producto.UnidadIngreso = FuncGeneral.Sql2Vb(r("UnidadIngreso"), VariantType.String)
                Producto.Serie = FuncGeneral.Sql2Vb(r("Serie"), VariantType.String)
                Producto.Lote = FuncGeneral.Sql2Vb(r("Lote"), VariantType.String)
                Producto.FechaVcto = FuncGeneral.Sql2Vb(r("FechaVcto"), VariantType.Date)
                Producto.FechaEntrega = FuncGeneral.Sql2Vb(r("FechaEntrega"), VariantType.Date)
                Producto.CentroCosto = FuncGeneral.Sql2Vb(r("CentroCosto"), VariantType.String)
                Producto.Ubicacion = FuncGeneral.Sql2Vb(r("Ubicacion"), VariantType.String)
                ' The source line's sequence, line number and remaining balance are kept as
                ' references back to the origin document.
                Producto.SecuenciaOrigen = FuncGeneral.Sql2Vb(r("Secuencia"), VariantType.Long)
                Producto.LineaOrigen = FuncGeneral.Sql2Vb(r("Linea"), VariantType.Long)
                Producto.SaldoOrigen = FuncGeneral.Sql2Vb(r("Saldo"), VariantType.Double)

                'Nuevos Campos
                Producto.SerieOrigen = FuncGeneral.Sql2Vb(r("Serie"), VariantType.String)
                ' Serie, Lote and FechaVcto are read a second time into the Origen fields, so the
                ' item holds the source values beside the working ones.
                Producto.LoteOrigen = FuncGeneral.Sql2Vb(r("Lote"), VariantType.String)
                Producto.FechaVctoOrigen = FuncGeneral.Sql2Vb(r("FechaVcto"), VariantType.Date)
                Producto.FechaVctorigenD = FuncGeneral.Sql2Vb(r("FechaO"), VariantType.Date)
                Producto.FechaOrigen = FuncGeneral.Sql2Vb(r("FechaVctoO"), VariantType.Date)
                Producto.Comentario = FuncGeneral.Sql2Vb(r("Comentario"), VariantType.String)
                Producto.Cuenta = FuncGeneral.Sql2Vb(r("Cuenta"), VariantType.String)
                Producto.OrigenIngreso = FuncGeneral.Sql2Vb(r("OrigenIngreso"), VariantType.String)
                Producto.OrigenCodigo = FuncGeneral.Sql2Vb(r("OrigenCodigo"), VariantType.String)

                'Detalle Agrupado
                If Producto.FechaEntrega = CDate("01/01/1900") And Curtipodocto.ProdFechaEntrega Then
                    ' Runs only when the stored delivery date is the 1900-01-01 placeholder and
                    ' the document type tracks delivery dates. The placeholder reads as January 1
                    ' whichever way the day and month are ordered.
                    Producto.FechaEntrega = Documento.Fecha
                End If

                If detallesimple Then
                    ' The DetalleSimple column is read only when the caller asks for it. Otherwise
                    ' the item keeps whatever DetalleSimple it already had.
                    Producto.DetalleSimple = FuncGeneral.Sql2Vb(r("DetalleSimple"), VariantType.Boolean)
                End If

                If Producto.DetalleSimple And detallesimple Then
                    ' For a grouped line, the assigned amount becomes both the price and the
                    ' balance. The price can still be replaced by the net-price calculation below
                    ' when the row has tax.
                    Producto.precio = FuncGeneral.Sql2Vb(r("MontoAsignado"), VariantType.Double)
                    Producto.SaldoMontoAsignado = FuncGeneral.Sql2Vb(r("MontoAsignado"), VariantType.Double)
                End If
                'Fin Detalle Agrupado

                Producto.Descripcion = FuncGeneral.Sql2Vb(r("Descripcion"), VariantType.String)
                Producto.ProdAlias = FuncGeneral.Sql2Vb(r("ProdAlias"), VariantType.String)
                Producto.DefProd.Prod_Unidad = FuncGeneral.Sql2Vb(r("Prod_Unidad"), VariantType.String)
                Producto.DefProd.Prod_Decimales = FuncGeneral.Sql2Vb(r("Prod_Decimales"), VariantType.Long)
                Producto.DefProd.Prod_UnidadAlt = FuncGeneral.Sql2Vb(r("Prod_UnidadAlt"), VariantType.String)
                Producto.DefProd.Prod_DecimalesAlt = FuncGeneral.Sql2Vb(r("Prod_DecimalesAlt"), VariantType.Long)
                Producto.DefProd.Prod_FactorAlt = FuncGeneral.Sql2Vb(r("Prod_FactorAlt"), VariantType.Double)
                Producto.DefProd.Prod_CostoEstandar = FuncGeneral.Sql2Vb(r("Prod_CostoEstandar"), VariantType.Double)
                Producto.DefProd.Prod_Costo = FuncGeneral.Sql2Vb(r("Prod_Costo"), VariantType.Double)
                Producto.DefProd.Prod_PrecioVenta = FuncGeneral.Sql2Vb(r("Prod_PrecioVenta"), VariantType.Double)
                Producto.DefProd.Prod_Serie = FuncGeneral.Sql2Vb(r("Prod_Serie"), VariantType.Boolean)
                Producto.DefProd.Prod_Lote = FuncGeneral.Sql2Vb(r("Prod_Lote"), VariantType.Boolean)
                Producto.DefProd.Prod_Costeable = FuncGeneral.Sql2Vb(r("Costeable"), VariantType.Boolean)
                Producto.DefProd.Prod_FechaVcto = FuncGeneral.Sql2Vb(r("Prod_FechaVcto"), VariantType.Boolean)
                Producto.DefProd.Prod_ValidaStock = FuncGeneral.Sql2Vb(r("Prod_ValidaStock"), VariantType.Boolean)
                Producto.DefProd.Prod_LPPrecio = FuncGeneral.Sql2Vb(r("LPPrecio"), VariantType.Double)
                Producto.DefProd.Prod_LPMoneda = FuncGeneral.Sql2Vb(r("LPMoneda"), VariantType.String)
                Producto.DefProd.Prod_LPMaxDesc = FuncGeneral.Sql2Vb(r("LPMaxDesc"), VariantType.Double)
                Producto.DefProd.Prod_LPMaxDesc1 = FuncGeneral.Sql2Vb(r("LPMaxDesc1"), VariantType.Double)
                Producto.DefProd.Prod_LPMaxDesc2 = FuncGeneral.Sql2Vb(r("LPMaxDesc2"), VariantType.Double)
                Producto.DefProd.Prod_LPMaxDesc3 = FuncGeneral.Sql2Vb(r("LPMaxDesc3"), VariantType.Double)
                Producto.DefProd.Prod_LPMaxDesc4 = FuncGeneral.Sql2Vb(r("LPMaxDesc4"), VariantType.Double)
                Producto.DefProd.Prod_LPMaxDesc5 = FuncGeneral.Sql2Vb(r("LPMaxDesc5"), VariantType.Double)
                Producto.DefProd.Prod_KVirtual = FuncGeneral.Sql2Vb(r("KitVirtual"), VariantType.Boolean)
                Producto.DefProd.Prod_LpIntervalo = FuncGeneral.Sql2Vb(r("Intervalo"), VariantType.Double)
                Producto.DefProd.Prod_LPPorcInt = FuncGeneral.Sql2Vb(r("PorIntervalo"), VariantType.Double)
                Producto.DefProd.Prod_LPCantVol = FuncGeneral.Sql2Vb(r("CantidadVol"), VariantType.Double)
                Producto.DefProd.Prod_LPTipoVol = FuncGeneral.Sql2Vb(r("TipoVol"), VariantType.String)
                Producto.DefProd.Prod_LPValorVol = FuncGeneral.Sql2Vb(r("ValorCVol"), VariantType.Double)
                Producto.DefProd.Prod_TipoProducto = FuncGeneral.Sql2Vb(r("TipoProducto"), VariantType.String)
                Producto.DefProd.Prod_MascaraSerie = FuncGeneral.Sql2Vb(r("Mascara"), VariantType.String)
                Producto.DefProd.Prod_FechaVigenciaLp = FuncGeneral.Sql2Vb(r("FechaVigenciaLp"), VariantType.Date)
                Producto.DefProd.Prod_PrecioListaP = FuncGeneral.Sql2Vb(r("PrecioListap"), VariantType.Double)
                ' The product definition records whether the price comes from the source document,
                ' using the same flag as ConservaValores.
                Producto.DefProd.Prod_DoctoOrigenVal = isprecioDp

                Producto.Analisis1 = FuncGeneral.Sql2Vb(r("Analisis1"), VariantType.String)
                Producto.Analisis2 = FuncGeneral.Sql2Vb(r("Analisis2"), VariantType.String)
                Producto.Analisis3 = FuncGeneral.Sql2Vb(r("Analisis3"), VariantType.String)
                Producto.Analisis4 = FuncGeneral.Sql2Vb(r("Analisis4"), VariantType.String)
                Producto.Analisis5 = FuncGeneral.Sql2Vb(r("Analisis5"), VariantType.String)
                Producto.Analisis6 = FuncGeneral.Sql2Vb(r("Analisis6"), VariantType.String)
                Producto.Analisis7 = FuncGeneral.Sql2Vb(r("Analisis7"), VariantType.String)
                Producto.Analisis8 = FuncGeneral.Sql2Vb(r("Analisis8"), VariantType.String)
                Producto.Analisis9 = FuncGeneral.Sql2Vb(r("Analisis9"), VariantType.String)
                Producto.Analisis10 = FuncGeneral.Sql2Vb(r("Analisis10"), VariantType.String)
                Producto.Analisis11 = FuncGeneral.Sql2Vb(r("Analisis11"), VariantType.String)
                Producto.Analisis12 = FuncGeneral.Sql2Vb(r("Analisis12"), VariantType.String)
                Producto.Analisis13 = FuncGeneral.Sql2Vb(r("Analisis13"), VariantType.String)
                Producto.Analisis14 = FuncGeneral.Sql2Vb(r("Analisis14"), VariantType.String)
                Producto.Analisis15 = FuncGeneral.Sql2Vb(r("Analisis15"), VariantType.String)
                Producto.Analisis16 = FuncGeneral.Sql2Vb(r("Analisis16"), VariantType.String)
                Producto.Analisis17 = FuncGeneral.Sql2Vb(r("Analisis17"), VariantType.String)
                Producto.Analisis18 = FuncGeneral.Sql2Vb(r("Analisis18"), VariantType.String)
                Producto.Analisis19 = FuncGeneral.Sql2Vb(r("Analisis19"), VariantType.String)
                Producto.Analisis20 = FuncGeneral.Sql2Vb(r("Analisis20"), VariantType.String)

                ' Exento is reset first, so a value from an earlier load of this item cannot carry
                ' over.
                Producto.Exento = False
                ' ReDim gives a fresh array for each row, so the array handed to one item is not
                ' refilled for the next row.
                ReDim Factores(20)
                For i = 1 To 20

                    ' The column name is built from the loop counter. For example, i = 3 reads
                    ' "Factor3".
                    Factores(i) = FuncGeneral.Sql2Vb(r("Factor" & i), VariantType.Long)
                    ' Any factor equal to 1 marks the product as exempt. For example, Factor7 = 1
                    ' with the other factors at 0 gives Exento = True.
                    If Factores(i) = 1 Then Producto.Exento = True

                Next 'Obtencion de Factores
                Producto.Factor = Factores

                If Curtipodocto.IsAuxContab = True Then
                    ' Passing True loads the entered auxiliary values as well as the definitions.
                    ' Set_ProdAuxContab tests IsAuxContab again itself.
                    Set_ProdAuxContab(r, Producto, True)
                End If

                'Si Impuesto = 0 entonces el precio siempre sera Neto para la Factura ORIGEN.
                If FuncGeneral.Sql2Vb(r("Impuesto"), VariantType.Double) <> 0 And VCantidad <> 0 Then
                    ' Turns the source net total into a unit price before discounts. For example,
                    ' Neto 230, quantity 2 and PorcentajeDR 15 give 230 / 2 = 115, then 115 / 1.15
                    ' = 100. This is skipped when the quantity is zero, which avoids dividing by
                    ' zero.
                    Producto.precio = (FuncGeneral.Sql2Vb(r("Neto"), VariantType.Double) / VCantidad) / (1 + (Producto.PorcentajeDR / 100))
                End If

                Producto.FactorOrigen = 1

                Producto.swValidaProd = False
                ' Moves to the next item so it lines up with the next row.
                indice = indice + 1

            Next 'Datatable
        End If 'Rowcont > 0

    End Sub


    ''' <summary>
    ''' Metodo que indica si una Caja esta Abierta o Cerrada.
    ''' </summary>
    ''' <returns>True o False</returns>
    ''' <remarks></remarks>
    Public Function LoadVerCaja() As Boolean

        ' Looks for a 'Cierre' movement that belongs to the current register opening. Finding one
        ' means the register is closed and the function returns False. Finding none returns True.
        Dim VSQL As New welreLix.VSQL
        Dim VReader As SqlDataReader
        Dim tSQL As String
        Dim tmpStB As New StringBuilder
        Dim dsDatos As New DataSet
        Dim Indx As Integer, Fldx(20) As Integer

        LoadVerCaja = False
        VSQL.Open(Documento.ConexionGL, Nothing)
        VSQL.ClearParameter()
        tmpStB.Remove(0, tmpStB.Length)

        ' The template already puts quotes around $Empresa$ and none around $Idmov$, so the
        ' opening id is compared as a number.
        tSQL = " Select IdCaja From Cajasmov Where Empresa = '$Empresa$' and  IdApertura = $Idmov$ and TipoMov = 'Cierre' "

        tSQL = Replace(tSQL, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, VariantType.String))
        tSQL = Replace(tSQL, "$Idmov$", FuncGeneral.Vb2Sql(Documento.IdMovCaja, VariantType.String))

        tmpStB.Append(tSQL)
        VSQL.tSql = tmpStB.ToString

        VReader = VSQL.ExecuteSql("")

        If Not IsNothing(VReader) Then

            ' Any row at all means a closing exists. The reader is closed before returning on both
            ' branches.
            If VReader.Read Then
                VReader.Close()
                Return False
            Else
                VReader.Close()
            End If

        End If

        ' Also reached when ExecuteSql returns Nothing, so a failed query reports the register as
        ' open.
        Return True

    End Function

    ''' <summary>
    ''' Finds a document of the reference type with the given account and number whose vigencia is
    ''' not 'A'. On a hit it returns the correlative number and account id through the ByRef
    ''' parameters and gives True.
    ''' </summary>
    Public Function LoadVerDoctoReferencia(ByVal CONEXION As SqlConnection, ByVal rctacte As String, _
        ByVal rnumero As String, ByRef rcorrelativo As Long, ByRef rIdCtacte As String) As Boolean

        Dim VSQL As New welreLix.VSQL
        Dim VReader As SqlDataReader
        Dim tSQL As String
        Dim tmpStB As New StringBuilder
        Dim Fldx(20) As Integer

        LoadVerDoctoReferencia = False
        VSQL.Open(CONEXION, Nothing)
        VSQL.ClearParameter()
        tmpStB.Remove(0, tmpStB.Length)

        tSQL = "SELECT Correlativo, IdCtaCte,PeriodoLibro FROM Documento WHERE Empresa='$EMPRESA$' and TipoDocto='$TIPODOCTO$' and CtaCte='$CTACTE$' and Numero='$NUMERO$' " & _
                " and vigencia <> 'A' "

        ' Doubling single quotes keeps a value inside its SQL literal. For example, ab'c becomes
        ' ab''c.
        tSQL = Replace(tSQL, "$EMPRESA$", Replace(Documento.Empresa, "'", "''"))
        tSQL = Replace(tSQL, "$TIPODOCTO$", FuncGeneral.Vb2Sql(Documento.RefTipoDocto, VariantType.String))
        tSQL = Replace(tSQL, "$CTACTE$", Replace(rctacte, "'", "''"))
        tSQL = Replace(tSQL, "$NUMERO$", Replace(rnumero, "'", "''"))

        tmpStB.Append(tSQL)
        VSQL.tSql = tmpStB.ToString

        VReader = VSQL.ExecuteSql("")

        If Not IsNothing(VReader) Then

            ' Only the first returned row is used. With no ORDER BY, the server decides which row
            ' that is when several match.
            If VReader.Read Then
                rcorrelativo = FuncGeneral.Sql2Vb(VReader("correlativo"), VariantType.Long)
                rIdCtacte = FuncGeneral.Sql2Vb(VReader("IdCtaCte"), VariantType.String)
                VReader.Close()
                Return True
            End If

        End If

        ' On a miss the ByRef outputs are left as the caller passed them, and the open reader is
        ' closed here.
        If Not IsNothing(VReader) Then VReader.Close()
        Return False

    End Function


End Class
