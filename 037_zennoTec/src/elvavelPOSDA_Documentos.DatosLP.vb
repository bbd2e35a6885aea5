' Loads product and price-list data for a document line into the line's `DefProd` definition.
' `ActualizarDatosLP` builds a query for the price-list row that applies to the document date. It
' runs the query through `ConectarSQL`, which executes it on the document's connection inside the
' current transaction. It then copies the row into the price-list fields and derives a volume
' price, or clears the price fields when nothing is found. `AsignarDatos` copies the current row
' of an already positioned reader into the product definition, including tax factors and auxiliary
' accounting codes. `Option Compare Text` makes string comparisons such as the volume-type check
' case-insensitive.
Option Compare Text

Imports brimeMex.brimeMex
Imports System.Math
Imports System.Data.OleDb

Partial Public Class elvavelPOSDA_Documentos
    

    ''' <summary>
    ''' Returns `ReturnOk` when a price-list row is found and `ReturnErr` otherwise; `Producto` is
    ''' filled in place.
    ''' </summary>
    Public Function ActualizarDatosLP(ByVal codproducto As String, ByRef Producto As IDocumentoD) As Char
        Dim Rs As SqlClient.SqlDataReader
        Dim SQl As New welreLix.VSQL
        Dim sSql As String
        Dim aa As New Text.StringBuilder
        Dim decim As Integer
        Dim ParamGen As New elvavelPOSDA_ParamGenerales
        Dim vv As Double
        Dim vb As String
        Dim sDebug As String


        ' `TOP 1` with `FechaVigencia <= document date` and descending order picks the latest row
        ' already in force. With rows effective on days 1, 10 and 20 and a document on day 15, the
        ' day-10 row is used.
        sSql = " SELECT top 1 " & _
                    "Valor LPPrecio, " & _
                    "Moneda LPMoneda, " & _
                    "PorcMaxDesc LPMaxDesc , " & _
                    "PorcMaxDesc1 LPMaxDesc1,  " & _
                    "PorcMaxDesc2 LPMaxDesc2 ," & _
                    "PorcMaxDesc3 LPMaxDesc3 ," & _
                    "PorcMaxDesc4 LPMaxDesc4 , " & _
                    "PorcMaxDesc5 LPMaxDesc5 ,  " & _
                    "FechaVigencia, Intervalo, PorcentajeInt,  Cantidad, Tipo, ValorC " & _
                "FROM ListaPrecioD  " & _
                "WHERE " & _
                "Empresa='$EMPRESA$' and " & _
                "Producto='$Producto$' and " & _
                "IdLisPrecio=$IDLISPRECIO$ " & _
                " and FechaVigencia <= '$FechaDoc$' " & _
                " Order by fechavigencia desc "
        ' Single quotes in the company code are doubled so the value cannot end the SQL string
        ' literal.
        sSql = Replace(sSql, "$Empresa$", Replace(Me.Documento.Empresa, "'", "''"))
        ' The remaining placeholders are filled with values formatted by `Vb2Sql` for their column
        ' types.
        sSql = Replace(sSql, "$Producto$", Me.FuncGeneral.Vb2Sql(codproducto, 8))
        sSql = Replace(sSql, "$IDLISPRECIO$", Me.FuncGeneral.Vb2Sql(Me.Documento.ListaPrecioID, 20))
        sSql = Replace(sSql, "$FechaDoc$", Me.FuncGeneral.Vb2Sql(Me.Documento.Fecha, 7))

        ' The reader comes back open, and each branch below closes it before returning.
        Rs = ConectarSQL(Me.Documento.ConexionGL, sSql)
        If Not IsNothing(Rs) Then
            If Rs.Read Then
                Producto.DefProd.Prod_LPPrecio = FuncGeneral.Sql2Vb(Rs("LPPrecio"), 5)
                Producto.DefProd.Prod_LPMoneda = FuncGeneral.Sql2Vb(Rs("LPMoneda"), 8)
                Producto.DefProd.Prod_LPMaxDesc = FuncGeneral.Sql2Vb(Rs("LPMaxDesc"), 5)

                Producto.DefProd.Prod_LPMaxDesc1 = FuncGeneral.Sql2Vb(Rs("LPMaxDesc1"), 5)
                Producto.DefProd.Prod_LPMaxDesc2 = FuncGeneral.Sql2Vb(Rs("LPMaxDesc2"), 5)
                Producto.DefProd.Prod_LPMaxDesc3 = FuncGeneral.Sql2Vb(Rs("LPMaxDesc3"), 5)
                Producto.DefProd.Prod_LPMaxDesc4 = FuncGeneral.Sql2Vb(Rs("LPMaxDesc4"), 5)
                Producto.DefProd.Prod_LPMaxDesc5 = FuncGeneral.Sql2Vb(Rs("LPMaxDesc5"), 5)

                ' The list id comes from the document, not from the row, so it always matches the
                ' list that was queried.
                Producto.DefProd.Prod_LPId = Me.Documento.ListaPrecioID

                Producto.DefProd.Prod_FechaVigenciaLp = FuncGeneral.Sql2Vb(Rs("FechaVigencia"), 7)
                Producto.DefProd.Prod_LpIntervalo = FuncGeneral.Sql2Vb(Rs("Intervalo"), 5)
                Producto.DefProd.Prod_LPPorcInt = FuncGeneral.Sql2Vb(Rs("PorcentajeInt"), 5)

                'Campos Para registrar el volumen del producto
                Producto.DefProd.Prod_LPCantVol = FuncGeneral.Sql2Vb(Rs("Cantidad"), 5)
                Producto.DefProd.Prod_LPTipoVol = FuncGeneral.Sql2Vb(Rs("Tipo"), 8)
                Producto.DefProd.Prod_LPValorVol = FuncGeneral.Sql2Vb(Rs("ValorC"), 5)

                ' A volume price is derived only when the row has a volume type; otherwise
                ' `Prod_LPPrecioVol` keeps its previous value.
                If Len(Producto.DefProd.Prod_LPTipoVol) <> 0 Then
                    ' Under `Option Compare Text` this match ignores case. With type "Valor",
                    ' `ValorC` is taken as the volume price itself.
                    If Producto.DefProd.Prod_LPTipoVol = "Valor" Then
                        Producto.DefProd.Prod_LPPrecioVol = Producto.DefProd.Prod_LPValorVol
                    Else
                        ' Any other type treats `ValorC` as a percentage on the list price,
                        ' rounded to the currency's price decimals. For example, a price of 200
                        ' with `ValorC` 10 gives 200 + 20 = 220, and `ValorC` -5 gives 190.
                        vv = Producto.DefProd.Prod_LPPrecio + FuncGeneral.RoundB((Producto.DefProd.Prod_LPPrecio * Producto.DefProd.Prod_LPValorVol / 100), ParamGen.ParamGenerales.DecimalesPrecioMoneda)
                        Producto.DefProd.Prod_LPPrecioVol = vv
                    End If
                End If

                Rs.Close()
                Return Me.ReturnOk
            Else
                ' No row is in force for the date. The price, currency, discount limits and list
                ' id are zeroed, while the validity, interval and volume fields keep their earlier
                ' values.
                Rs.Close()
                Producto.DefProd.Prod_LPPrecio = 0
                Producto.DefProd.Prod_LPMoneda = ""
                Producto.DefProd.Prod_LPMaxDesc = 0

                Producto.DefProd.Prod_LPMaxDesc1 = 0
                Producto.DefProd.Prod_LPMaxDesc2 = 0
                Producto.DefProd.Prod_LPMaxDesc3 = 0
                Producto.DefProd.Prod_LPMaxDesc4 = 0
                Producto.DefProd.Prod_LPMaxDesc5 = 0


                Producto.DefProd.Prod_LPId = 0
                ActualizarDatosLP = Me.ReturnErr
            End If
        Else
            ' The same reset applies when the query returned no reader at all.
            Producto.DefProd.Prod_LPPrecio = 0
            Producto.DefProd.Prod_LPMoneda = ""
            Producto.DefProd.Prod_LPMaxDesc = 0
            Producto.DefProd.Prod_LPMaxDesc1 = 0
            Producto.DefProd.Prod_LPMaxDesc2 = 0
            Producto.DefProd.Prod_LPMaxDesc3 = 0
            Producto.DefProd.Prod_LPMaxDesc4 = 0
            Producto.DefProd.Prod_LPMaxDesc5 = 0
            Producto.DefProd.Prod_LPId = 0
            ActualizarDatosLP = Me.ReturnErr
        End If
    End Function

    ''' <summary>
    ''' Runs raw SQL on the given connection within `Me.Trans` and returns the open reader. The
    ''' caller must close it before another command runs on the same connection.
    ''' </summary>
    Public Function ConectarSQL(ByVal Conexion As SqlClient.SqlConnection, ByVal Sql As String) As SqlClient.SqlDataReader
        Dim sSql As New welreLix.VSQL
        Dim aa As New Text.StringBuilder

        sSql.Open(Conexion, Me.Trans)
        ' Parameters are cleared, so leftovers from an earlier use of the command are not sent
        ' with this text query.
        sSql.ClearParameter()

        aa.Remove(0, aa.Length)
        aa.Append(Sql)
        sSql.tSql = aa.ToString
        Return sSql.ExecuteSql("")
    End Function

    ''' <summary>
    ''' Reads the reader's current row, so the caller must already have called `Read`. Every listed
    ''' column must exist in the result set.
    ''' </summary>
    Public Sub AsignarDatos(ByVal oRs1 As SqlClient.SqlDataReader, ByRef Producto As IDocumentoD)
        Dim I As Integer
        Dim strA As Object
        Dim sdato As ITipoDocumento

        Producto.DefProd.Prod_Producto = Me.FuncGeneral.Sql2Vb(oRs1("producto"), 8)
        Producto.DefProd.Prod_Descripcion = Me.FuncGeneral.Sql2Vb(oRs1("glosa"), 8)
        Producto.DefProd.Prod_Unidad = Me.FuncGeneral.Sql2Vb(oRs1("Unidad"), 8)
        Producto.DefProd.Prod_Decimales = Me.FuncGeneral.Sql2Vb(oRs1("Decimales"), 3)

        Producto.DefProd.Prod_UnidadAlt = Me.FuncGeneral.Sql2Vb(oRs1("UnidadAlt"), 8)
        Producto.DefProd.Prod_DecimalesAlt = Me.FuncGeneral.Sql2Vb(oRs1("Decimalesalt"), 8)
        Producto.DefProd.Prod_FactorAlt = Me.FuncGeneral.Sql2Vb(oRs1("FactorAlt"), 20)
        Producto.DefProd.Prod_Serie = Me.FuncGeneral.Sql2Vb(oRs1("serie"), 11)
        Producto.DefProd.Prod_Lote = Me.FuncGeneral.Sql2Vb(oRs1("lote"), 11)
        Producto.DefProd.Prod_FechaVcto = Me.FuncGeneral.Sql2Vb(oRs1("fechavcto"), 11)
        Producto.DefProd.Prod_ValidaStock = Me.FuncGeneral.Sql2Vb(oRs1("ValidaStock"), 11)
        Producto.DefProd.Prod_CostoEstandar = Me.FuncGeneral.Sql2Vb(oRs1("costoestandar"), 5)
        Producto.DefProd.Prod_Costo = Me.FuncGeneral.Sql2Vb(oRs1("costo"), 5)
        Producto.DefProd.Prod_PrecioVenta = Me.FuncGeneral.Sql2Vb(oRs1("precioventA"), 5)
        Producto.DefProd.Prod_ValidaStock = Me.FuncGeneral.Sql2Vb(oRs1("ValidaStock"), 11)
        Producto.DefProd.Prod_UnidadCB = Me.FuncGeneral.Sql2Vb(oRs1("UnidadCB"), 8)
        Producto.DefProd.Prod_FACTORUB = Me.FuncGeneral.Sql2Vb(oRs1("factorUB"), 5)
        Producto.DefProd.Prod_KVirtual = Me.FuncGeneral.Sql2Vb(oRs1("KitVirtual"), 11)

        ' The array gets indexes 0 to 20, but only 1 to 20 are filled, matching columns `factor1`
        ' to `factor20`.
        ReDim strA(20)
        'Recuperamos los factores 
        For I = 1 To 20
            strA(I) = Me.FuncGeneral.Sql2Vb(oRs1("factor" & I), 20)
            ' Any factor equal to 1 marks the line exempt. The flag is only ever set to `True`
            ' here, so an earlier `True` is never cleared.
            If strA(I) = 1 Then
                Producto.Exento = True
            End If
        Next

        ' Auxiliary codes and values are loaded only for document types flagged as
        ' auxiliary-accounting.
        If Me.Curtipodocto.IsAuxContab Then
            ' `ReDim` without `Preserve` discards previous contents, so slots not enabled below
            ' stay at their default.
            ReDim Producto.DefProd.Prod_Aux(20)
            ReDim Producto.DefProd.Prod_Valor(20)
            ReDim Producto.Aux_Valor(20)
            ReDim Producto.Valor(20)
            sdato = Me.Curtipodocto
            For I = 1 To 20
                ' Each slot's column is read only when the document type enables that slot, so the
                ' query need not supply the others.
                If sdato.ProdAux(I) Then
                    Producto.DefProd.Prod_Aux(I) = Me.FuncGeneral.Sql2Vb(oRs1("Prod_Aux" & Trim(I)), 20)
                End If
                If sdato.ProdValor(I) Then
                    Producto.DefProd.Prod_Valor(I) = Me.FuncGeneral.Sql2Vb(oRs1("Prod_Valor" & Trim(I)), 20)
                End If
            Next

            ' Slots with a zero code get an empty text value, so unused positions hold no stale
            ' text.
            For I = 1 To 20
                If Producto.DefProd.Prod_Aux(I) = 0 Then
                    Producto.Aux_Valor(I) = ""
                End If
                If Producto.DefProd.Prod_Valor(I) = 0 Then
                    Producto.Valor(I) = ""
                End If
            Next
            sdato = Nothing
        End If

        ' The factor array is attached last, after the exemption check has scanned it.
        Producto.DefProd.Prod_Factor = strA
    End Sub

End Class
