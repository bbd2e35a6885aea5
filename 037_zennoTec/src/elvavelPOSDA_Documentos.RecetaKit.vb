' Reads and writes the kit side of the document held in Documento, working on the connection
' Documento.ConexionGL inside the caller's transaction Trans, so the caller decides whether to
' commit or roll back. Each method fills a SQL template's $name$ placeholders with Replace and
' FuncGeneral.Vb2Sql, then runs it through a welreLix.VSQL object. RecetaListKit lists a product's
' recipe codes, RecetaAplicarKit loads one recipe's component lines into the ReturnDS field, and
' SaveProductosKit and SaveFormulas write changed detail and formula rows back. Option Compare
' Text makes the "" test and the placeholder Replace calls ignore case.
Option Compare Text

Imports System.Text

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Returns True only when the recipe query yields at least one row; the rows are handed over
    ''' through the ReturnDS field, not the return value. Only IdReceta, IdProducto, curtipodocto
    ''' and swMenuCtaCte shape the query; company, document type, date, customer and price list come
    ''' from Documento. An empty product, a failed read or an exception returns False; in the first
    ''' and last cases ReturnDS keeps its previous value.
    ''' </summary>
    Public Function RecetaAplicarKit(ByVal IdReceta As String, ByVal IdProducto As String, ByVal CantidadProducto As Double, ByVal Msgerr As String, ByVal idBodega As String, ByVal idUbicacion As String, ByVal curtipodocto As brimeMex.brimeMex.ITipoDocumento, ByVal swMenuCtaCte As Boolean, ByVal PrimerProd As brimeMex.brimeMex.IDocumentoD, ByVal DBDetailKit As brimeMex.brimeMex.IDocumentoD, ByVal Productoskit As Collection, ByVal SwVerificaKit As Boolean) As Boolean
        Dim SQL As New welreLix.VSQL
        Dim DR As SqlClient.SqlDataReader
        Dim fields(20) As Integer

        Dim ILinea As Integer
        Dim SQLStmt As String
        Dim SQLFrom As String

        Dim Cantidad As Double

        Dim SwFin As Boolean

        Dim SqlCommand As New Text.StringBuilder
        Dim RaltarenDa As New elvavelPOSDA_Documentos
        Dim DS As New DataSet

        Dim CodigoError As String
        Dim SQLInsert As String


        ' Leaving here before any work returns the Boolean default False.
        If IdProducto = "" Then Exit Function

        ' The read shares the caller's transaction Trans rather than opening its own.
        SQL.Open(Documento.ConexionGL, Trans)
        SQL.ClearParameter()
        Try

            ' Price-list branch: one row per component (r.ProductoI) of the recipe, ordered by
            ' r.Linea, with the component's product data. FlagTP is x.Empresa from the left join
            ' on TipoDocumentoProd, so it is null when the component's product type has no row for
            ' the destination document type.
            If curtipodocto.ListaPrecio Then
                SQLStmt = "SELECT " & vbCrLf &
                          "x.Empresa FlagTP, r.Proceso, r.ProductoI, r.Cantidad, r.UnidadI, r.CantidadI ," & vbCrLf &
                          "p.Glosa Descripcion, p.unidad Prod_Unidad, p.decimales Prod_Decimales, p.CostoEstandar Prod_CostoEstandar, p.Costo Prod_Costo," & vbCrLf &
                          "p.PrecioVenta Prod_PrecioVenta, " & vbCrLf &
                          "p.unidadAlt Prod_UnidadAlt, p.FactorAlt  Prod_FactorAlt, p.DecimalesAlt Prod_DecimalesAlt, " & vbCrLf &
                          "p.serie Prod_Serie, p.lote Prod_Lote, p.fechaVcto Prod_FechaVcto, p.ValidaStock Prod_ValidaStock, $LPFIELD$  " & vbCrLf &
                          "p.Factor1, p.Factor2, p.Factor3, p.Factor4, p.Factor5, " & vbCrLf &
                          "p.Factor6 , p.Factor7, p.Factor8, p.Factor9, p.Factor10, " & vbCrLf &
                          "p.Factor11, p.Factor12, p.Factor13, p.Factor14, p.Factor15, " & vbCrLf &
                          "p.Factor16 , p.Factor17, p.Factor18, p.Factor19, p.Factor20, p.Kitvirtual, p.mascara, " & vbCrLf &
                          "'' 'Monedaproducto','' ParidadProducto " & vbCrLf &
                          "FROM ProdReceta r, Producto p left join TipoDocumentoProd x " & vbCrLf &
                          "on  p.Empresa = x.Empresa and p.TipoProducto = x.TipoProducto and '$TipoDoctoDestino$' = x.TipoDocto " & vbCrLf &
                          " $LPFROM$" & vbCrLf &
                          "WHERE r.Empresa = '$Empresa$' and r.Producto='$Producto$' and r.Receta='$Receta$' " & vbCrLf &
                          "and p.Empresa = r.empresa and p.Producto = r.ProductoI " & vbCrLf &
                          " $LPWHERE$ " & vbCrLf &
                          "ORDER BY r.Linea "

                If curtipodocto.ListaPrecio Then
                    SQLStmt = Replace(SQLStmt, "$LPFIELD$", "lp.Valor Prod_LPPrecio, lp.Moneda Prod_LPMoneda,  lp.PorcMaxDesc Prod_LPMaxDesc, lp.PorcMaxDesc1 Prod_LPMaxDesc1,lp.PorcMaxDesc2 Prod_LPMaxDesc2,lp.PorcMaxDesc3 Prod_LPMaxDesc3,lp.PorcMaxDesc4 Prod_LPMaxDesc4,lp.PorcMaxDesc5 Prod_LPMaxDesc5,Lp.FechaVigencia FechaVigenciaLp, ")
                    ' The derived table keeps, for each product in the list, only the listapreciod
                    ' row with the latest fechavigencia on or before the document date; e.g. rows
                    ' valid from D1 < D2 <= FechaDoc < D3 give the D2 row. As a left join,
                    ' components with no price in the list still come back, with null lp columns.
                    SQLFrom = " left join ( Select a.empresa, a.producto, a.idlisprecio,a.Valor , a.Moneda , a.PorcMaxDesc ,a.PorcMaxDesc1 ,a.PorcMaxDesc2,a.PorcMaxDesc3,a.PorcMaxDesc4,a.PorcMaxDesc5, a.Intervalo , a.PorcentajeInt ,  a.Cantidad , a.Tipo , a.ValorC , a.FechaVigencia  from listapreciod a where a.empresa = '$EMPRESA$' and a.idlisprecio = $IDLISPRECIO$  and  a.fechavigencia = ( SELECT MAX(x.fechavigencia) FROM listapreciod x WHERE x.empresa = a.empresa AND x.idlisprecio = a.idlisprecio AND  x.producto = a.producto AND x.fechavigencia <= '$FechaDoc$' ) ) Lp  On P.Empresa = lp.Empresa and P.Producto = lp.Producto and $IDLISPRECIO$ = lp.IdLisPrecio"
                    SQLFrom = Replace(SQLFrom, "$IDLISPRECIO$", FuncGeneral.Vb2Sql(Documento.ListaPrecioID, 20))
                    SQLFrom = Replace(SQLFrom, "$EMPRESA$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
                    SQLFrom = Replace(SQLFrom, "$Producto$", FuncGeneral.Vb2Sql(IdProducto, 8))
                    SQLFrom = Replace(SQLFrom, "$FechaDoc$", FuncGeneral.Vb2Sql(Documento.Fecha, 7))
                    SQLStmt = Replace(SQLStmt, "$LPFROM$", SQLFrom)
                    ' No extra filter is needed for the price list, so the placeholder becomes
                    ' just a line break.
                    SQLStmt = Replace(SQLStmt, "$LPWHERE$", vbCrLf)
                    SQLStmt = Replace(SQLStmt, "$IDLISPRECIO$", FuncGeneral.Vb2Sql(Documento.ListaPrecioID, 20))
                Else
                    SQLStmt = Replace(SQLStmt, "$LPFIELD$", "0 Prod_LPPrecio, '' Prod_LPMoneda, 0 Prod_LPMaxDesc, 0 Prod_LPMaxDesc1,0 Prod_LPMaxDesc2,0 Prod_LPMaxDesc3,0 Prod_LPMaxDesc4,0 Prod_LPMaxDesc5, null FechaVigenciaLP, ")
                    SQLStmt = Replace(SQLStmt, "$LPFROM$", "")
                    SQLStmt = Replace(SQLStmt, "$LPWHERE$", "")
                End If
            Else
                ' Customer branch: the price is p.PrecioVenta unless relctacteprod has a non-zero
                ' price for the document's customer and $MENUPRODUCTOXCTACTE$ became '1'. Example:
                ' b.precio 120, PrecioVenta 100 gives 120 with swMenuCtaCte True, and 100 with it
                ' False or with no customer row. ParidadProducto is the gen_tascam rate for the
                ' document date in the customer price's currency, falling back to gen_tabcod
                ' valor1 when that rate is missing or 0.
                SQLStmt = "SELECT " & vbCrLf &
                   "x.Empresa FlagTP, r.Proceso, r.ProductoI, r.Cantidad, r.UnidadI, r.CantidadI ," & vbCrLf &
                   "p.Glosa Descripcion, p.unidad Prod_Unidad, p.decimales Prod_Decimales, p.CostoEstandar Prod_CostoEstandar, p.Costo Prod_Costo," & vbCrLf &
                   "case coalesce(b.precio,0) when 0 then p.PrecioVenta else case '1' when '$MENUPRODUCTOXCTACTE$' then b.precio else p.PrecioVenta end  end Prod_PrecioVenta, " & vbCrLf &
                   "p.unidadAlt Prod_UnidadAlt, p.FactorAlt  Prod_FactorAlt, p.DecimalesAlt Prod_DecimalesAlt, " & vbCrLf &
                   "p.serie Prod_Serie, p.lote Prod_Lote, p.fechaVcto Prod_FechaVcto, p.ValidaStock Prod_ValidaStock, $LPFIELD$  " & vbCrLf &
                   "p.Factor1, p.Factor2, p.Factor3, p.Factor4, p.Factor5, " & vbCrLf &
                   "p.Factor6 , p.Factor7, p.Factor8, p.Factor9, p.Factor10, " & vbCrLf &
                   "p.Factor11, p.Factor12, p.Factor13, p.Factor14, p.Factor15, " & vbCrLf &
                   "p.Factor16 , p.Factor17, p.Factor18, p.Factor19, p.Factor20, p.Kitvirtual, p.mascara, " & vbCrLf &
                "b.moneda 'Monedaproducto',case coalesce(p1.valor,'0') when 0 then p2.valor1 else p1.valor end ParidadProducto " & vbCrLf &
                " FROM Producto p inner join  ProdReceta r on p.Empresa = r.empresa and p.Producto = r.ProductoI and  r.Empresa = '$Empresa$' and r.Producto='$Producto$'  and r.Receta='$Receta$' " & vbCrLf &
                " left join TipoDocumentoProd x on p.Empresa = x.Empresa and p.TipoProducto = x.TipoProducto and '$TipoDoctoDestino$' = x.TipoDocto " & vbCrLf &
                " left join relctacteprod b on  b.empresa='$Empresa$' and  b.producto = p.producto and b.ctacte = '$CTACTEDOCTO$' " & vbCrLf &
                " left join  gen_tascam P1 on p1.empresa='$Empresa$' and p1.fecha='$FECHADOCTO$' and p1.moneda=b.moneda " & vbCrLf &
                " left join  gen_tabcod P2 on p2.empresa='$Empresa$' and p2.tipo='gen_moneda' and p2.codigo=b.moneda " & vbCrLf &
                " ORDER BY r.Linea "

                ' Constant list-price columns keep the column set identical to the price-list
                ' branch, so readers of ReturnDS see the same fields either way.
                SQLStmt = Replace(SQLStmt, "$LPFIELD$", "0 Prod_LPPrecio, '' Prod_LPMoneda, 0 Prod_LPMaxDesc, 0 Prod_LPMaxDesc1,0 Prod_LPMaxDesc2,0 Prod_LPMaxDesc3,0 Prod_LPMaxDesc4,0 Prod_LPMaxDesc5, null FechaVigenciaLP, ")

            End If
            ' These substitutions serve both templates; a placeholder absent from the chosen text,
            ' such as $CTACTEDOCTO$ in the price-list query, is simply not found and nothing
            ' changes.
            SQLStmt = Replace(SQLStmt, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
            SQLStmt = Replace(SQLStmt, "$Producto$", FuncGeneral.Vb2Sql(IdProducto, 8))
            SQLStmt = Replace(SQLStmt, "$Receta$", FuncGeneral.Vb2Sql(IdReceta, 8))
            SQLStmt = Replace(SQLStmt, "$TipoDoctoDestino$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))
            SQLStmt = Replace(SQLStmt, "=(+)", "*=")
            SQLStmt = Replace(SQLStmt, "=[+]", "=")
            SQLStmt = Replace(SQLStmt, "$FECHADOCTO$", FuncGeneral.Vb2Sql(Documento.Fecha, 8))
            SQLStmt = Replace(SQLStmt, "$CTACTEDOCTO$", FuncGeneral.Vb2Sql(Documento.Cliente, 8))
            ' Only '1' selects the customer price in the CASE above; '2' never matches it.
            SQLStmt = Replace(SQLStmt, "$MENUPRODUCTOXCTACTE$", IIf(swMenuCtaCte, "1", "2"))

            SqlCommand.Append(SQLStmt)
            SQL.tSql = SqlCommand.ToString

            DS = SQL.GetDataSet
            ' A non-empty DataSet with zero rows is still stored in ReturnDS, while the result is
            ' False.
            If IsNothing(DS) = False Then

                If DS.Tables(0).Rows.Count > 0 Then

                    ReturnDS = DS
                    Recetaaplicarkit = True
                Else
                    ReturnDS = DS
                    Recetaaplicarkit = False
                End If
            Else
                ReturnDS = Nothing
                Recetaaplicarkit = False
            End If
        Catch ex As Exception
            ' The error reaches the user only through the message box; Msgerr is ByVal, so the
            ' caller gets no text, and the function returns False.
            MsgBox("Error al leer kit" & vbCrLf & " - " & ex.Message, MsgBoxStyle.Critical)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Returns ReturnOk, or ReturnErr as soon as one update fails, with msgerr passed to ExecuteSql
    ''' for that statement. Statements already run stay in Trans for the caller to commit or undo.
    ''' </summary>
    Public Function SaveProductosKit(ByRef msgerr As String) As Char

        Dim SQLInsert As String
        Dim SQLUpdate As String
        Dim SQLFields As String

        Dim SQL As New welreLix.VSQL
        Dim DR As SqlClient.SqlDataReader

        Dim SQLStmt As String
        Dim SQLStmtD As String

        Dim SqlCommand As New Text.StringBuilder
        Dim RaltarenDa As New elvavelPOSDA_Documentos


        SQL.Open(Documento.ConexionGL, Trans)
        SQL.ClearParameter()

        ' For a document already stored, its DocumentoD rows with negative Secuencia are deleted
        ' first; a new document skips this step.
        If Documento.BNuevo = False Then
            SQLStmtD = "DELETE FROM DocumentoD WHERE Empresa = '$Empresa$' and TipoDocto = '$TipoDocto$' and Correlativo = $Correlativo$ and Secuencia < 0 "
            SQLStmtD = Replace(SQLStmtD, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
            SQLStmtD = Replace(SQLStmtD, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))
            SQLStmtD = Replace(SQLStmtD, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, 5))
            ' The delete text stays in SqlCommand, which is why the loop clears the builder before
            ' appending each update.
            SqlCommand.Append(SQLStmtD)
            SQL.tSql = SqlCommand.ToString
            DR = SQL.ExecuteSql
            If IsNothing(DR) = False Then DR.Close()
        End If



        ' The line's columns of SaveProductos' update, without the type's auxiliary and analysis ones.
        SQLFields = "DOCUMENTOD"
        SQLUpdate = Replace(Replace(SQLUpdateLinea, "$AUXFIELDS$", ""), "$AUXANALISIS$", "")

        ' Every line starts from the same template; only the table and document key are filled
        ' here, and the line's own values are filled by Program_Write_Detail2Sql.
        For Each Producto In Documento.Productos

            Dim myObj(0) As Object

            If Producto.DefProd.Prod_KVirtual Then


            End If

            SQLStmt = SQLUpdate
            SQLStmt = Replace(SQLStmt, "$TABLA$", SQLFields)
            SQLStmt = Replace(SQLStmt, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
            SQLStmt = Replace(SQLStmt, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))
            SQLStmt = Replace(SQLStmt, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, 5))


            ' Only lines already stored (bnuevo False) that are flagged modified and not flagged
            ' null are rewritten; new lines are not inserted by this method.
            If Producto.bnuevo = False And Producto.SysProductosModif = True And Producto.SysProductosNull = False Then

                ' Without this clear, each update would be sent together with the delete and
                ' earlier updates.
                SqlCommand.Remove(0, SqlCommand.Length)

                SQLStmtD = Program_Write_Detail2Sql(SQLStmt, Producto, False)
                SqlCommand.Append(SQLStmtD)
                SQL.tSql = SqlCommand.ToString
                DR = SQL.ExecuteSql(msgerr)

                ' The first failed update ends the loop; later lines are not written.
                If IsNothing(DR) Then
                    Return ReturnErr
                End If
                DR.Close()
            End If

        Next

        Return ReturnOk

    End Function

    ''' <summary>
    ''' Fills TabRecetas with the product's distinct recipe codes in ascending order, starting at
    ''' index 1 (slot 0 stays empty), and returns True when there is at least one. An empty
    ''' IdProducto jumps to EndProcess, leaving the 51-slot array from the first ReDim, Msgerr
    ''' untouched and the result False.
    ''' </summary>
    Public Function RecetaListKit(ByRef TabRecetas As Object, ByVal IdProducto As String, ByRef Msgerr As String) As Boolean

        Dim Indice As Integer
        Dim Vacio As Boolean

        Dim SQL As New welreLix.VSQL
        Dim DR As SqlClient.SqlDataReader
        Dim SQLStmt As String


        Dim SqlCommand As New Text.StringBuilder

        Try

            ' Starts with slots 0..50 so most products need no resizing while reading.
            ReDim TabRecetas(50)
            If Len(IdProducto) = 0 Then GoTo EndProcess
            SQL.Open(Documento.ConexionGL, Trans)
            SQL.ClearParameter()

            SQLStmt = "SELECT DISTINCT Receta FROM ProdReceta WHERE Empresa='$Empresa$' and Producto='$Producto$' ORDER BY 1"
            SQLStmt = Replace(SQLStmt, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
            SQLStmt = Replace(SQLStmt, "$Producto$", FuncGeneral.Vb2Sql(IdProducto, 8))
            SqlCommand.Append(SQLStmt)
            SQL.tSql = SqlCommand.ToString
            DR = SQL.ExecuteSql
            While True
                If IsNothing(DR) = False Then
                    If DR.Read Then
                        Vacio = False
                        Indice = Indice + 1

                        ' Growth comes in steps of 50: the 51st recipe gives Indice 51 > 50, so
                        ' the array becomes 0..101 with earlier entries kept.
                        If Indice > UBound(TabRecetas) Then
                            ReDim Preserve TabRecetas(Indice + 50)
                        End If

                        TabRecetas(Indice) = FuncGeneral.Sql2Vb(DR(0), 8)

                    Else
                        Vacio = True
                    End If
                Else
                    Vacio = True
                End If
                ' The loop ends when the reader runs out of rows or when no reader was returned.
                If Vacio Then Exit While
            End While
            DR.Close()

            '-- Redim preserve final
            ReDim Preserve TabRecetas(Indice)
            ' After the final trim UBound equals the number of recipes, e.g. 3 recipes leave
            ' indices 1..3; with none, only slot 0 remains and the result is False with a message.
            If Indice = 0 Then
                Msgerr = "No existe ninguna receta para el producto virtual " & IdProducto & "'"
                RecetaListKit = False
            Else
                RecetaListKit = True
            End If
        Catch ex As Exception
            ' Any exception leaves the message and returns the default False.
            Msgerr = "Error al leer receta para el producto virtual '" & IdProducto & " "
        End Try
EndProcess:
    End Function

    ''' <summary>
    ''' Writes Documento.Formulas to DOCUMENTOV: new formulas are inserted, stored ones that
    ''' SysFormulasModif reports as changed are updated by Empresa, TipoDocto, Correlativo and
    ''' Nombre, and the rest are skipped. Returns ReturnErr on the first failed statement, leaving
    ''' earlier ones in Trans, otherwise ReturnOk.
    ''' </summary>
    Public Function SaveFormulas(ByRef MsgErr As String) As Char


        Dim SQL As New welreLix.VSQL
        Dim DR As SqlClient.SqlDataReader

        Dim SQLStmt As String
        Dim SQLStmtH As String

        Dim SqlCommand As New Text.StringBuilder
        Dim RaltarenDa As New elvavelPOSDA_Documentos

        Dim bVal As Boolean
        Dim Formula As brimeMex.brimeMex.ITipoDocumentoFormula

        SQL.Open(Documento.ConexionGL, Trans)
        SQL.ClearParameter()

        Const Tabla As String = "DOCUMENTOV"

        Const SQLUpdate As String = _
         "UPDATE $TABLA$ SET Orden=$Orden$, Factor=$Factor$, Monto=$Monto$, MontoIngreso=$MontoIngreso$, Ajuste=$Ajuste$, AjusteIngreso=$AjusteIngreso$, Texto='$Texto$' , Porcentaje=$Porcentaje$, MontoBimoneda = $MontoBimoneda$ WHERE Empresa = '$Empresa$' and TipoDocto = '$TipoDocto$' and Correlativo = $Correlativo$ and Nombre = '$Nombre$' "

        Dim SQLInsert As String = _
        "INSERT INTO $TABLA$ ( Empresa, TipoDocto, Correlativo, Nombre, Orden, Factor, Monto, MontoIngreso, Ajuste, AjusteIngreso, Texto, Porcentaje, MontoBimoneda ) VALUES ( '$Empresa$', '$TipoDocto$', $Correlativo$, '$Nombre$', $Orden$, $Factor$, $Monto$, $MontoIngreso$, $Ajuste$, $AjusteIngreso$, '$Texto$', $Porcentaje$, $MontoBimoneda$ ) "


        For Each Formula In Documento.Formulas

            If Formula.BNuevo Then
                SQLStmt = SQLInsert
                bVal = False
            Else
                If SysFormulasModif(Formula) Then
                    SQLStmt = SQLUpdate
                    bVal = False
                Else
                    ' bVal True marks an unchanged formula: its placeholders are still filled
                    ' below, but nothing is executed for it.
                    bVal = True
                End If
            End If

            SQLStmt = Replace(SQLStmt, "$TABLA$", Tabla)
            SQLStmt = Replace(SQLStmt, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
            SQLStmt = Replace(SQLStmt, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))
            SQLStmt = Replace(SQLStmt, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, 5))

            SQLStmtH = SQLStmt

            SQLStmtH = Replace(SQLStmtH, "$Nombre$", FuncGeneral.Vb2Sql(Formula.Nombre, 8))
            SQLStmtH = Replace(SQLStmtH, "$Orden$", FuncGeneral.Vb2Sql(Formula.Orden, 20))
            SQLStmtH = Replace(SQLStmtH, "$Factor$", FuncGeneral.Vb2Sql(Formula.Factor, 20))
            ' Replacing $Monto$ before $MontoIngreso$ and $MontoBimoneda$ is harmless because the
            ' closing $ keeps the patterns distinct; the same holds for $Ajuste$ and
            ' $AjusteIngreso$.
            SQLStmtH = Replace(SQLStmtH, "$Monto$", FuncGeneral.Vb2Sql(Formula.Monto, 5))
            SQLStmtH = Replace(SQLStmtH, "$MontoIngreso$", FuncGeneral.Vb2Sql(Formula.MontoIngreso, 5))
            SQLStmtH = Replace(SQLStmtH, "$MontoBimoneda$", FuncGeneral.Vb2Sql(Formula.MontoBimoneda, 5))
            SQLStmtH = Replace(SQLStmtH, "$Ajuste$", FuncGeneral.Vb2Sql(Formula.Ajuste, 5))
            SQLStmtH = Replace(SQLStmtH, "$AjusteIngreso$", FuncGeneral.Vb2Sql(Formula.AjusteIngreso, 5))
            SQLStmtH = Replace(SQLStmtH, "$Texto$", FuncGeneral.Vb2Sql(Formula.Texto, 8))
            SQLStmtH = Replace(SQLStmtH, "$Porcentaje$", FuncGeneral.Vb2Sql(Formula.Porcentaje, 5))

            If bVal = False Then
                ' The builder is emptied so that only the current formula's statement is sent.
                SqlCommand.Remove(0, SqlCommand.Length)
                SqlCommand.Append(SQLStmtH)
                SQL.tSql = SqlCommand.ToString()
                DR = SQL.ExecuteSql(MsgErr)
                If IsNothing(DR) Then Return ReturnErr
                DR.Close()
            End If

        Next

        Return ReturnOk

    End Function
End Class
