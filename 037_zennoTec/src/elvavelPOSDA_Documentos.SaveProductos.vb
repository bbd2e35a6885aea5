Option Compare Text

Imports brimeMex.brimeMex
Imports welreLix

Partial Public Class elvavelPOSDA_Documentos

    ' The update of a stored line, also used by SaveProductosKit. $AUXFIELDS$ and $AUXANALISIS$
    ' take the type's auxiliary and analysis columns.
    Private Const SQLUpdateLinea As String = "UPDATE $TABLA$ SET Linea=$Linea$, Producto='$Producto$', Cantidad=$Cantidad$, PorcentajeDR=$PorcentajeDR$, PorcentajeDR2=$PorcentajeDR2$,PorcentajeDR3=$PorcentajeDR3$,PorcentajeDR4=$PorcentajeDR4$, PorcentajeDR5= $PorcentajeDR5$, ValPorcentajeDR1=$ValPorcentajeDR1$, ValPorcentajeDR2=$ValPorcentajeDR2$,ValPorcentajeDR3=$ValPorcentajeDR3$,ValPorcentajeDR4=$ValPorcentajeDR4$, ValPorcentajeDR5= $ValPorcentajeDR5$, ValPorcentajeDR1Ingreso=$ValPorcentajeDR1Ingreso$, ValPorcentajeDR2Ingreso=$ValPorcentajeDR2Ingreso$,ValPorcentajeDR3Ingreso=$ValPorcentajeDR3Ingreso$,ValPorcentajeDR4Ingreso=$ValPorcentajeDR4Ingreso$, ValPorcentajeDR5Ingreso= $ValPorcentajeDR5Ingreso$, ValPorcentajeDR1Bimoneda=$ValPorcentajeDR1Bimoneda$, ValPorcentajeDR2Bimoneda=$ValPorcentajeDR2Bimoneda$,ValPorcentajeDR3Bimoneda=$ValPorcentajeDR3Bimoneda$,ValPorcentajeDR4Bimoneda=$ValPorcentajeDR4Bimoneda$, ValPorcentajeDR5Bimoneda= $ValPorcentajeDR5Bimoneda$, Precio=$Precio$, SubTotal=$SubTotal$, Impuesto=$Impuesto$, Neto=$Neto$, DRGlobal=$DRGlobal$, DRGlobal1=$DRGlobal1$, DRGlobal2=$DRGlobal2$, DRGlobal3=$DRGlobal3$, DRGlobal4=$DRGlobal4$, DRGlobal5=$DRGlobal5$, Total=$Total$, PrecioAjustado=$PrecioAjustado$, Costo=$Costo$, UnidadIngreso='$UnidadIngreso$', CantidadIngreso=$CantidadIngreso$, PrecioIngreso=$PrecioIngreso$, SubTotalIngreso=$SubTotalIngreso$, ImpuestoIngreso=$ImpuestoIngreso$, NetoIngreso=$NetoIngreso$, DRGlobalIngreso=$DRGlobalIngreso$, DRGlobal1Ingreso=$DRGlobal1Ingreso$, DRGlobal2Ingreso=$DRGlobal2Ingreso$, DRGlobal3Ingreso=$DRGlobal3Ingreso$, DRGlobal4Ingreso=$DRGlobal4Ingreso$, DRGlobal5Ingreso=$DRGlobal5Ingreso$, TotalIngreso=$TotalIngreso$, Serie='$Serie$', Lote='$Lote$', FechaVcto='$FechaVcto$', FechaEntrega='$FechaEntrega$', CentroCosto='$CentroCosto$', TipoDoctoOrigen='$TipoDoctoOrigen$', CorrelativoOrigen=$CorrelativoOrigen$, SecuenciaOrigen=$SecuenciaOrigen$, Bodega='$Bodega$', CantidadAsignada=$CantidadAsignada$, Comentario='$Comentario$', FactorInventario=$FactorInventario$, FactorInvProyectado=$FactorInvProyectado$, Fecha='$Fecha$', Vigente='$Vigente$', Ubicacion = '$Ubicacion$', Cuenta = '$Cuenta$', Cup = $Costo$, FactorImpto = $FactorImpto$, SeriePrint = '$SeriePrint$', PrecioListaP = $PrecioListaP$, PrecioBimoneda = $PrecioBimoneda$, SubtotalBimoneda = $SubtotalBimoneda$, ImpuestoBimoneda = $ImpuestoBimoneda$, NetoBimoneda = $NetoBimoneda$, DrGlobalBimoneda = $DrGlobalBimoneda$, DRGlobal1Bimoneda=$DRGlobal1Bimoneda$, DRGlobal2Bimoneda=$DRGlobal2Bimoneda$, DRGlobal3Bimoneda=$DRGlobal3Bimoneda$, DRGlobal4Bimoneda=$DRGlobal4Bimoneda$, DRGlobal5Bimoneda=$DRGlobal5Bimoneda$, TotalBimoneda = $TotalBimoneda$, UniMedDynamic = $UniMedDynamic$,ProdAlias = '$ProdAlias$', FechaVigencialp = '$FechaVigencia$', MontoAsignado = $MontoAsignado$ , DoctoOrigenVal = '$DoctoOrigenVal$', receta='$Receta$' $AUXFIELDS$ $AUXANALISIS$ WHERE Empresa = '$Empresa$' and TipoDocto = '$TipoDocto$' and Correlativo = $Correlativo$ and Secuencia = $Secuencia$ "

    ''' <summary>
    ''' Writes the document's product lines to DocumentoD under Trans in a fixed order: deletes of
    ''' moved or removed lines, updates of changed stored lines, inserts of new lines, then an
    ''' optional rebuild of kit component rows. It returns ReturnErr at the first failing statement,
    ''' and statements already run stay executed under the shared transaction. Otherwise the result
    ''' of ActualizaDoctoDetalleProd is returned.
    ''' </summary>
    Function SaveProductos(ByRef msgerr As String) As Char
        Dim i As Integer

        Dim sqlExec As New VSQL
        Dim dtr As SqlClient.SqlDataReader
        Dim Success As Char
        Dim dSql As String
        Dim p As New Text.StringBuilder
        Dim psqlupd As String
        Dim psqlupcol As String
        Dim psqlinsertcol As String
        Dim psqlinsertv As String = ""
        Dim kSql As String
        Dim instmt As String
        Dim tabla As String = ""
        Dim dtrupd As Boolean

        ' The connection joins the class's Trans, so every delete, update and insert below belongs
        ' to the same transaction as the rest of the document save.
        sqlExec.Open(Documento.ConexionGL, Trans)

        sqlExec.ClearParameter()
        tabla = "DOCUMENTOD"
        ' One insert template serves both ordinary and kit rows. Nivel, SecciaProceso and
        ' UBICACION2 are fixed literals, and Cup takes the same $Costo$ value as Costo. The column
        ' list and the VALUES list each hold a pair of placeholders that are filled in step below,
        ' so their order must stay aligned.
        instmt = "INSERT INTO $TABLA$ ( Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, PorcentajeDR,  PorcentajeDR2, PorcentajeDR3, PorcentajeDR4 ,PorcentajeDR5, ValPorcentajeDR1, ValPorcentajeDR2, ValPorcentajeDR3, ValPorcentajeDR4 ,ValPorcentajeDR5,ValPorcentajeDR1Ingreso, ValPorcentajeDR2Ingreso, ValPorcentajeDR3Ingreso, ValPorcentajeDR4Ingreso ,ValPorcentajeDR5Ingreso,ValPorcentajeDR1Bimoneda, ValPorcentajeDR2Bimoneda, ValPorcentajeDR3Bimoneda, ValPorcentajeDR4Bimoneda ,ValPorcentajeDR5Bimoneda,Precio, SubTotal, Impuesto, Neto, DRGlobal, DRGlobal1, DRGlobal2, DRGlobal3, DRGlobal4, DRGlobal5, Total, PrecioAjustado, Costo, UnidadIngreso, CantidadIngreso, PrecioIngreso, SubTotalIngreso, ImpuestoIngreso, NetoIngreso, DRGlobalIngreso, DRGlobal1Ingreso, DRGlobal2Ingreso, DRGlobal3Ingreso, DRGlobal4Ingreso, DRGlobal5Ingreso, TotalIngreso, Serie, Lote, FechaVcto, FechaEntrega, CentroCosto, TipoDoctoOrigen, CorrelativoOrigen, SecuenciaOrigen, Bodega, CantidadAsignada, Comentario, FactorInventario, FactorInvProyectado, Fecha,  Vigente,  Ubicacion, Cuenta, Cup, FactorImpto, SeriePrint, PrecioListaP, PrecioBimoneda, SubtotalBimoneda, ImpuestoBimoneda, NetoBimoneda, DrGlobalBimoneda, DrGlobal1Bimoneda, DRGlobal2Bimoneda, DRGlobal3Bimoneda, DRGlobal4Bimoneda, DRGlobal5Bimoneda, TotalBimoneda, UniMedDynamic , ProdAlias, FechaVigencialp, MontoAsignado , DoctoOrigenVal, nivel,SecciaProceso, UBICACION2, receta, secuenciakit $AUXFIELDS$ $AUXANALISIS$, OrigenIngreso, OrigenCodigo) VALUES ( '$Empresa$', '$TipoDocto$', $Correlativo$, $Secuencia$, $Linea$, '$Producto$', $Cantidad$, $PorcentajeDR$, $PorcentajeDr2$,$PorcentajeDr3$, $PorcentajeDr4$, $PorcentajeDr5$, $ValPorcentajeDR1$, $ValPorcentajeDR2$, $ValPorcentajeDR3$, $ValPorcentajeDR4$ ,$ValPorcentajeDR5$,$ValPorcentajeDR1Ingreso$, $ValPorcentajeDR2Ingreso$, $ValPorcentajeDR3Ingreso$, $ValPorcentajeDR4Ingreso$ ,$ValPorcentajeDR5Ingreso$,$ValPorcentajeDR1Bimoneda$, $ValPorcentajeDR2Bimoneda$, $ValPorcentajeDR3Bimoneda$, $ValPorcentajeDR4Bimoneda$ ,$ValPorcentajeDR5Bimoneda$,$Precio$, $SubTotal$, $Impuesto$, $Neto$, $DRGlobal$, $DRGlobal1$, $DRGlobal2$, $DRGlobal3$, $DRGlobal4$, $DRGlobal5$, $Total$, $PrecioAjustado$, $Costo$, '$UnidadIngreso$', $CantidadIngreso$, $PrecioIngreso$, $SubTotalIngreso$, $ImpuestoIngreso$, $NetoIngreso$, $DRGlobalIngreso$, $DRGlobal1Ingreso$, $DRGlobal2Ingreso$, $DRGlobal3Ingreso$, $DRGlobal4Ingreso$, $DRGlobal5Ingreso$, $TotalIngreso$, '$Serie$', '$Lote$', '$FechaVcto$', '$FechaEntrega$', '$CentroCosto$', '$TipoDoctoOrigen$', $CorrelativoOrigen$, $SecuenciaOrigen$, '$Bodega$', $CantidadAsignada$, '$Comentario$', $FactorInventario$, $FactorInvProyectado$, '$Fecha$', '$Vigente$',  '$Ubicacion$',  '$Cuenta$' , $Costo$, $FactorImpto$, '$SeriePrint$', $PrecioListaP$, $PrecioBimoneda$, $SubtotalBimoneda$, $ImpuestoBimoneda$, $NetoBimoneda$, $DrGlobalBimoneda$, $DRGlobal1Bimoneda$, $DRGlobal2Bimoneda$, $DRGlobal3Bimoneda$, $DRGlobal4Bimoneda$, $DRGlobal5Bimoneda$, $TotalBimoneda$, $UniMedDynamic$, '$ProdAlias$',  '$FechaVigencia$',$MontoAsignado$ ,'$DoctoOrigenVal$' ,0,0 , 'PRINCIPAL', '$Receta$','$SecuenciaKit$' $AUXDFIELDS$ $AUXDANALISIS$, '$ORIGENINGRESO$', '$ORIGENCODIGO$') "

        ' Auxiliary columns are added only for document types with IsAuxContab. Each of the 20
        ' Aux_Valor and 20 Valor slots is included only when its ProdAux or ProdValor flag is
        ' true. For example, if only ProdAux(3) and ProdValor(5) are true, the columns become
        ' ",Aux_Valor3,Valor5" and the values become ",'$Aux_Valor3$','$Valor5$'".
        If Curtipodocto.IsAuxContab Then
            psqlinsertcol = ""
            psqlinsertv = ""
            For i = 1 To 20
                If CBool(Curtipodocto.ProdAux(i)) Then
                    psqlinsertcol = psqlinsertcol & ",Aux_Valor" & Trim(i)
                    psqlinsertv = psqlinsertv & ",'$Aux_Valor" & Trim(i) & "$'"
                End If
            Next
            For i = 1 To 20
                If CBool(Curtipodocto.ProdValor(i)) Then
                    psqlinsertcol = psqlinsertcol & ",Valor" & Trim(i)
                    psqlinsertv = psqlinsertv & ",'$Valor" & Trim(i) & "$'"
                End If
            Next
            ' $AUXFIELDS$ goes into the column list and $AUXDFIELDS$ into the VALUES list. Both
            ' are built in the same loop order, so each column lines up with its placeholder.
            instmt = Replace(instmt, "$AUXFIELDS$", psqlinsertcol)
            instmt = Replace(instmt, "$AUXDFIELDS$", psqlinsertv)
        Else
            instmt = Replace(instmt, "$AUXFIELDS$", "")
            instmt = Replace(instmt, "$AUXDFIELDS$", "")
        End If

        ' The two builders are cleared so the analysis columns don't pick up the auxiliary text.
        ' All 30 Analisis columns are always written, whatever IsAuxContab is.
        psqlinsertcol = ""
        psqlinsertv = ""
        For i = 1 To 30
            psqlinsertcol = psqlinsertcol & ",Analisis" & Trim(i)
            psqlinsertv = psqlinsertv & ",'$Analisis" & Trim(i) & "$'"
        Next
        instmt = Replace(instmt, "$AUXANALISIS$", psqlinsertcol)
        instmt = Replace(instmt, "$AUXDANALISIS$", psqlinsertv)

        If Not Documento.BNuevo Then

            ' For a saved document, a line whose product is set and whose Secuencia differs from
            ' the stored Save_Secuencia, or is 0, is turned into a new line. It is also queued for
            ' deletion, so its old row is removed and the line is inserted again under its current
            ' Secuencia.
            For Each Producto In CType(Documento.Productos, System.Collections.IEnumerable)

                With Producto
                    ' And does not short-circuit, so every operand is evaluated for each product.
                    If .producto <> "" And _
                           Not .bnuevo And (.Secuencia <> .Save_Secuencia Or .Secuencia = 0) Then
                        .bnuevo = True 'Se crea la variable que me sirve para el Eliminado
                        Documento.DeletedProductos.Add(Producto)
                    End If
                End With

            Next

            ' The list can also hold lines removed before this call, so the count covers both
            ' those and the lines queued just above.
            If Documento.DeletedProductos.Count > 0 Then

                ' The document keys are filled once. Only $Secuencia$ changes per line, and it is
                ' taken from Save_Secuencia because that is the key the row was stored under.
                dSql = "DELETE FROM DocumentoD WHERE Empresa = '$Empresa$' and TipoDocto = '$TipoDocto$' and Correlativo = $Correlativo$ and Secuencia = $Secuencia$ "
                dSql = Replace(dSql, "$Empresa$", Me.FuncGeneral.Vb2Sql(Documento.Empresa, [Global].TipoCampo.Varchar10))
                dSql = Replace(dSql, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Documento.TipoDocto, [Global].TipoCampo.Varchar10))
                dSql = Replace(dSql, "$Correlativo$", Me.FuncGeneral.Vb2Sql(Documento.Correlativo, [Global].TipoCampo.Entero))

                For Each Producto In CType(Documento.DeletedProductos, System.Collections.IEnumerable)

                    With Producto
                        ' The StringBuilder is reused for every statement, so it is emptied before
                        ' each one.
                        p.Remove(0, p.Length)
                        psqlupd = dSql
                        psqlupd = Replace(psqlupd, "$Secuencia$", Me.FuncGeneral.Vb2Sql(.Save_Secuencia, [Global].TipoCampo.Entero))
                        p.Append(psqlupd)
                        sqlExec.tSql = p.ToString()

                        dtr = sqlExec.ExecuteSql(msgerr)
                        If IsNothing(dtr) Then
                            Return Me.ReturnErr
                        End If
                        dtr.Close()
                    End With

                Next

            End If

            ' The update template is the shared SQLUpdateLinea constant. Its WHERE uses the
            ' current Secuencia, which matches the stored row only because lines with a changed
            ' Secuencia were moved to the insert path above.
            psqlupd = SQLUpdateLinea

            ' The update's auxiliary assignments follow the same ProdAux and ProdValor flags as
            ' the insert columns, as "col='$col$'" pairs.
            If Curtipodocto.IsAuxContab Then
                psqlupcol = ""
                For i = 1 To 20
                    If CBool(Curtipodocto.ProdAux(i)) Then
                        psqlupcol = psqlupcol & ",Aux_Valor" & Trim(i) & "='$Aux_Valor" & Trim(i) & "$'"
                    End If
                Next
                For i = 1 To 20
                    If CBool(Curtipodocto.ProdValor(i)) Then
                        psqlupcol = psqlupcol & ",Valor" & Trim(i) & "='$Valor" & Trim(i) & "$'"
                    End If
                Next
                psqlupd = Replace(psqlupd, "$AUXFIELDS$", psqlupcol)
            Else
                psqlupd = Replace(psqlupd, "$AUXFIELDS$", "")
            End If

            psqlupcol = ""
            For i = 1 To 30
                psqlupcol = psqlupcol & ",Analisis" & Trim(i) & "='$Analisis" & Trim(i) & "$'"
            Next
            psqlupd = Replace(psqlupd, "$AUXANALISIS$", psqlupcol)

            ' dtrupd records whether any update or insert ran. Together with the deleted count, it
            ' decides whether kit rows are rebuilt at the end.
            dtrupd = False

            ' The template is copied for each product, so its placeholders survive for the next
            ' one. Program_Write_Detail2Sql then fills the line's own values into the copy.
            For Each Producto In CType(Documento.Productos, System.Collections.IEnumerable)

                'Reemplaza campos que van en el documento
                kSql = psqlupd
                kSql = Replace(kSql, "$TABLA$", tabla)
                kSql = Replace(kSql, "$Empresa$", Me.FuncGeneral.Vb2Sql(Documento.Empresa, [Global].TipoCampo.Varchar10))
                kSql = Replace(kSql, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Documento.TipoDocto, [Global].TipoCampo.Varchar10))
                kSql = Replace(kSql, "$Correlativo$", Me.FuncGeneral.Vb2Sql(Documento.Correlativo, [Global].TipoCampo.Varchar5))

                With Producto
                    ' Only stored lines flagged modified and not flagged null are updated. Lines
                    ' made new above are skipped here and written by the insert loop.
                    If Not .bnuevo And .SysProductosModif And Not .SysProductosNull Then
                        dtrupd = True
                        p.Remove(0, p.Length)
                        dSql = Program_Write_Detail2Sql(kSql, Producto, False)
                        p.Append(dSql)
                        sqlExec.tSql = p.ToString()
                        dtr = sqlExec.ExecuteSql(msgerr)
                        If IsNothing(dtr) Then
                            Return Me.ReturnErr
                        End If
                        dtr.Close()
                    End If
                End With

            Next

        End If

        'Reemplaza campos que van en el documento
        kSql = instmt
        ' The table and document keys are filled once for all inserts. The finished statement for
        ' each product comes back from Program_Write_Detail2Sql in dSql.
        kSql = Replace(kSql, "$TABLA$", tabla)
        kSql = Replace(kSql, "$Empresa$", Me.FuncGeneral.Vb2Sql(Documento.Empresa, [Global].TipoCampo.Varchar10))
        kSql = Replace(kSql, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Documento.TipoDocto, [Global].TipoCampo.Varchar10))
        kSql = Replace(kSql, "$Correlativo$", Me.FuncGeneral.Vb2Sql(Documento.Correlativo, [Global].TipoCampo.Varchar5))

        ' Inserta solo productos nuevos
        '-------------------------------
        For Each Producto In CType(Documento.Productos, System.Collections.IEnumerable)

            ' New lines, including those re-flagged after a Secuencia change, are inserted unless
            ' flagged null.
            If Producto.bnuevo And Not Producto.SysProductosNull Then
                dtrupd = True
                p.Remove(0, p.Length)
                dSql = Program_Write_Detail2Sql(kSql, Producto, False)
                p.Append(dSql)
                sqlExec.tSql = p.ToString()
                dtr = sqlExec.ExecuteSql(msgerr)
                If IsNothing(dtr) Then
                    Return Me.ReturnErr
                End If
                dtr.Close()
            End If

        Next

        ' Kit components are rebuilt only for document types with KVirtual, and only when some
        ' line was written or deleted. If nothing changed, the stored kit rows are left as they
        ' are.
        If Me.Curtipodocto.KVirtual And (dtrupd Or Documento.DeletedProductos.Count > 0) Then

            Dim NextSecuencia As Long = -1

            'Borra los productos de tipo kit.
            ' Si es modificacion no hay kit, si es uno nuevo puede haber cambiado y se borra todo.
            '-------------------------------------------------------------------------------
            If Not Documento.BNuevo Then

                ' Every row of the document with a negative Secuencia is removed before the
                ' components are inserted again.
                dSql = "DELETE FROM DocumentoD WHERE Empresa = '$Empresa$' and TipoDocto = '$TipoDocto$' and Correlativo = $Correlativo$ and Secuencia < 0 "
                dSql = Replace(dSql, "$Empresa$", Me.FuncGeneral.Vb2Sql(Documento.Empresa, [Global].TipoCampo.Varchar10))
                dSql = Replace(dSql, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Documento.TipoDocto, [Global].TipoCampo.Varchar10))
                dSql = Replace(dSql, "$Correlativo$", Me.FuncGeneral.Vb2Sql(Documento.Correlativo, [Global].TipoCampo.Varchar5))
                p.Remove(0, p.Length)
                p.Append(dSql)
                sqlExec.tSql = p.ToString
                dtr = sqlExec.ExecuteSql(msgerr)
                If IsNothing(dtr) Then
                    Return Me.ReturnErr
                End If
                dtr.Close()

            End If

            'Reemplaza campos que van en el documento
            kSql = instmt
            kSql = Replace(kSql, "$TABLA$", tabla)
            kSql = Replace(kSql, "$Empresa$", Me.FuncGeneral.Vb2Sql(Documento.Empresa, [Global].TipoCampo.Varchar10))
            kSql = Replace(kSql, "$TipoDocto$", Me.FuncGeneral.Vb2Sql(Documento.TipoDocto, [Global].TipoCampo.Varchar10))
            kSql = Replace(kSql, "$Correlativo$", Me.FuncGeneral.Vb2Sql(Documento.Correlativo, [Global].TipoCampo.Varchar5))

            ' Inserta solo productos de tipo kit
            '-----------------------------------
            For Each Producto In CType(Documento.Productos, System.Collections.IEnumerable)

                ' Components are taken from Documento.DBDetailsKit, not from ProductosKit. Each
                ' component is matched to its parent by Receta equal to the product code and
                ' SecuenciaKit equal to the parent's Secuencia. Under Option Compare Text, the
                ' Receta comparison ignores case.
                If Not IsNothing(Producto.ProductosKit) Then
                    For Each ProductoK In CType(Documento.DBDetailsKit, System.Collections.IEnumerable)
                        With ProductoK
                            If .Receta = Producto.producto And Producto.Secuencia = .SecuenciaKit Then
                                ' Each component inherits the parent's warehouse, cost centre, all
                                ' 30 analysis values and its auxiliary values before it is
                                ' written. Editing the parent line therefore carries over to its
                                ' components on the next save.
                                .Bodega = Producto.Bodega
                                .CentroCosto = Producto.CentroCosto
                                .Analisis1 = Producto.Analisis1
                                .Analisis2 = Producto.Analisis2
                                .Analisis3 = Producto.Analisis3
                                .Analisis4 = Producto.Analisis4
                                .Analisis5 = Producto.Analisis5
                                .Analisis6 = Producto.Analisis6
                                .Analisis7 = Producto.Analisis7
                                .Analisis8 = Producto.Analisis8
                                .Analisis9 = Producto.Analisis9
                                .Analisis10 = Producto.Analisis10
                                .Analisis11 = Producto.Analisis11
                                .Analisis12 = Producto.Analisis12
                                .Analisis13 = Producto.Analisis13
                                .Analisis14 = Producto.Analisis14
                                .Analisis15 = Producto.Analisis15
                                .Analisis16 = Producto.Analisis16
                                .Analisis17 = Producto.Analisis17
                                .Analisis18 = Producto.Analisis18
                                .Analisis19 = Producto.Analisis19
                                .Analisis20 = Producto.Analisis20
                                .Analisis21 = Producto.Analisis21
                                .Analisis22 = Producto.Analisis22
                                .Analisis23 = Producto.Analisis23
                                .Analisis24 = Producto.Analisis24
                                .Analisis25 = Producto.Analisis25
                                .Analisis26 = Producto.Analisis26
                                .Analisis27 = Producto.Analisis27
                                .Analisis28 = Producto.Analisis28
                                .Analisis29 = Producto.Analisis29
                                .Analisis30 = Producto.Analisis30
                                .Aux_Valor = Producto.Aux_Valor
                                .Valor = Producto.Valor
                                .SecuenciaKit = Producto.Secuencia

                                p.Remove(0, p.Length)

                                ' Kit rows pass True to Program_Write_Detail2Sql, while ordinary
                                ' lines above pass False.
                                dSql = Program_Write_Detail2Sql(kSql, ProductoK, True)
                                p.Append(dSql)
                                sqlExec.tSql = p.ToString()
                                dtr = sqlExec.ExecuteSql(msgerr)
                                If IsNothing(dtr) Then
                                    Return Me.ReturnErr
                                End If
                                dtr.Close()
                                NextSecuencia -= 1
                            End If
                        End With
                    Next
                End If

            Next

        End If

        ' This runs on every path that reaches the end, whether or not any line changed, and its
        ' return value becomes the result of the whole save.
        Success = ActualizaDoctoDetalleProd(Documento.Empresa, Documento.TipoDocto, Documento.Correlativo, msgerr)

        Return Success

    End Function

End Class
