' Builds the SQL text that reads detail rows from table DocumentoD, in two shapes: every line of
' one document, or the lines of one product whose serie starts with a given value. Both methods
' fill a text template with the class's gEmpresa, gTipoDocto and related fields, converted through
' AccesoDatos.FuncionesSQL.Vb2Sql, then turn each "\@" marker into a CRLF line break. Nothing is
' run against the database here: each method only returns the finished string, so those fields
' must be set before calling it.
Partial Public Class TDocumentoDetalle



    ''' <summary>
    ''' Returns the query for every line of one document, keyed by gEmpresa, gTipoDocto and
    ''' gCorrelativo and ordered by linea, so rows come back in line order.
    ''' </summary>
    Function GetSqlSelect() As String

        Dim sSQL As String
        ' "\@" marks where line breaks go. $EMPRESA$ and $TIPODOCTO$ sit inside single quotes in
        ' the template, while $CORRELATIVO$ stands bare because it is compared as a number.
        sSQL = "select Empresa,TipoDocto,Correlativo,Secuencia,Linea,Producto,Cantidad,Precio,PorcentajeDR,\@SubTotal,Impuesto,Neto,DRGlobal,Costo,Total,PrecioAjustado,UnidadIngreso,CantidadIngreso,\@PrecioIngreso,SubTotalIngreso,ImpuestoIngreso,NetoIngreso,DRGlobalIngreso,TotalIngreso,Serie,\@Lote,FechaVcto,TipoDoctoOrigen,CorrelativoOrigen,SecuenciaOrigen,Bodega,CentroCosto,Proceso,\@FactorInventario,FactorInvProyectado,FechaEntrega,CantidadAsignada,Fecha,Nivel,SecciaProceso,\@Comentario,Vigente,FechaModif,\@Aux_valor1,Aux_valor2,Aux_valor3,Aux_valor4,Aux_valor5,Aux_valor6,Aux_valor7,Aux_valor8,Aux_valor9,\@Aux_valor10,Aux_valor11,Aux_valor12,Aux_valor13,Aux_valor14,Aux_valor15,Aux_valor16,Aux_valor17,\@Aux_valor18,Aux_valor19,Aux_valor20,\@Valor1,Valor2,Valor3,Valor4,Valor5,Valor6,Valor7,Valor8,Valor9,Valor10,Valor11,Valor12,Valor13,\@Valor14,Valor15,Valor16,Valor17,Valor18,Valor19,Valor20,\@CUP,Ubicacion,Ubicacion2,Cuenta,RFGrupo1,RFGrupo2,RFGrupo3,Estado_Prod,Placa,Transportista,\@TipoPallet,TipoCaja,FactorImpto,SeriePrint,PrecioBimoneda,SubtotalBimoneda,ImpuestoBimoneda,\@NetoBimoneda,DrGlobalBimoneda,TotalBimoneda,PrecioListaP,\@Analisis1,Analisis2,Analisis3,Analisis4,Analisis5,Analisis6,Analisis7,Analisis8,Analisis9,Analisis10,\@Analisis11,Analisis12,Analisis13,Analisis14,Analisis15,Analisis16,Analisis17,Analisis18,Analisis19,Analisis20,\@Analisis21,Analisis22,Analisis23,Analisis24,Analisis25,Analisis26,Analisis27,Analisis28,Analisis29,Analisis30,\@FechaVigenciaLp,LoteDestino,SerieDestino,UniMedDynamic,ProdAlias,DoctoOrigenVal,DRGlobal1,DRGlobal2,\@DRGlobal3,DRGlobal4,DRGlobal5,DRGlobal1Ingreso,DRGlobal2Ingreso,DRGlobal3Ingreso,DRGlobal4Ingreso,\@DRGlobal5Ingreso,DRGlobal1Bimoneda,DRGlobal2Bimoneda,DRGlobal3Bimoneda,DRGlobal4Bimoneda,DRGlobal5Bimoneda,\@PorcentajeDr2,PorcentajeDr3,PorcentajeDr4,PorcentajeDr5,ValPorcentajeDr1,ValPorcentajeDr2,\@ValPorcentajeDr3,ValPorcentajeDr4,ValPorcentajeDr5,ValPorcentajeDr1Ingreso,ValPorcentajeDr2Ingreso,\@ValPorcentajeDr3Ingreso,ValPorcentajeDr4Ingreso,ValPorcentajeDr5Ingreso,ValPorcentajeDr1Bimoneda,\@ValPorcentajeDr2Bimoneda,ValPorcentajeDr3Bimoneda,ValPorcentajeDr4Bimoneda,ValPorcentajeDr5Bimoneda,\@CostoBimoneda,CupBimoneda,MontoAsignado \@From DocumentoD \@where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and correlativo=$CORRELATIVO$ \@order by linea "
        sSQL = sSQL.Replace("$EMPRESA$", AccesoDatos.FuncionesSQL.Vb2Sql(gEmpresa, VariantType.String))
        sSQL = sSQL.Replace("$TIPODOCTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gTipoDocto, VariantType.String))
        ' The Long type hint matches the unquoted slot: whatever text Vb2Sql returns for
        ' gCorrelativo is placed directly after "correlativo=", so 1500 would read
        ' "correlativo=1500" if it comes back as plain digits.
        sSQL = sSQL.Replace("$CORRELATIVO$", AccesoDatos.FuncionesSQL.Vb2Sql(gCorrelativo, VariantType.Long))
        ' Line breaks are inserted only after all values are in, so a substituted value that
        ' itself held "\@" would also be turned into a line break.
        sSQL = sSQL.Replace("\@", vbCrLf)

        Return sSQL
    End Function

    ''' <summary>
    ''' Returns the query for lines of any document of type gTipoDocto that hold product gProducto
    ''' and whose serie begins with gSerie. Correlativo is not filtered here, so the rows can come
    ''' from many documents.
    ''' </summary>
    Function GetSqlSelectProductoSerie() As String

        Dim sSQL As String
        ' The column list repeats the one in GetSqlSelect, so a column added to one query must be
        ' added to the other by hand. The "%" after $SERIE$ makes this a prefix match: "A1", "A10"
        ' and "A1X" all match when gSerie converts to "A1". With no order by clause, row order is
        ' left to the database.
        sSQL = "select Empresa,TipoDocto,Correlativo,Secuencia,Linea,Producto,Cantidad,Precio,PorcentajeDR,\@SubTotal,Impuesto,Neto,DRGlobal,Costo,Total,PrecioAjustado,UnidadIngreso,CantidadIngreso,\@PrecioIngreso,SubTotalIngreso,ImpuestoIngreso,NetoIngreso,DRGlobalIngreso,TotalIngreso,Serie,\@Lote,FechaVcto,TipoDoctoOrigen,CorrelativoOrigen,SecuenciaOrigen,Bodega,CentroCosto,Proceso,\@FactorInventario,FactorInvProyectado,FechaEntrega,CantidadAsignada,Fecha,Nivel,SecciaProceso,\@Comentario,Vigente,FechaModif,\@Aux_valor1,Aux_valor2,Aux_valor3,Aux_valor4,Aux_valor5,Aux_valor6,Aux_valor7,Aux_valor8,Aux_valor9,\@Aux_valor10,Aux_valor11,Aux_valor12,Aux_valor13,Aux_valor14,Aux_valor15,Aux_valor16,Aux_valor17,\@Aux_valor18,Aux_valor19,Aux_valor20,\@Valor1,Valor2,Valor3,Valor4,Valor5,Valor6,Valor7,Valor8,Valor9,Valor10,Valor11,Valor12,Valor13,\@Valor14,Valor15,Valor16,Valor17,Valor18,Valor19,Valor20,\@CUP,Ubicacion,Ubicacion2,Cuenta,RFGrupo1,RFGrupo2,RFGrupo3,Estado_Prod,Placa,Transportista,\@TipoPallet,TipoCaja,FactorImpto,SeriePrint,PrecioBimoneda,SubtotalBimoneda,ImpuestoBimoneda,\@NetoBimoneda,DrGlobalBimoneda,TotalBimoneda,PrecioListaP,\@Analisis1,Analisis2,Analisis3,Analisis4,Analisis5,Analisis6,Analisis7,Analisis8,Analisis9,Analisis10,\@Analisis11,Analisis12,Analisis13,Analisis14,Analisis15,Analisis16,Analisis17,Analisis18,Analisis19,Analisis20,\@Analisis21,Analisis22,Analisis23,Analisis24,Analisis25,Analisis26,Analisis27,Analisis28,Analisis29,Analisis30,\@FechaVigenciaLp,LoteDestino,SerieDestino,UniMedDynamic,ProdAlias,DoctoOrigenVal,DRGlobal1,DRGlobal2,\@DRGlobal3,DRGlobal4,DRGlobal5,DRGlobal1Ingreso,DRGlobal2Ingreso,DRGlobal3Ingreso,DRGlobal4Ingreso,\@DRGlobal5Ingreso,DRGlobal1Bimoneda,DRGlobal2Bimoneda,DRGlobal3Bimoneda,DRGlobal4Bimoneda,DRGlobal5Bimoneda,\@PorcentajeDr2,PorcentajeDr3,PorcentajeDr4,PorcentajeDr5,ValPorcentajeDr1,ValPorcentajeDr2,\@ValPorcentajeDr3,ValPorcentajeDr4,ValPorcentajeDr5,ValPorcentajeDr1Ingreso,ValPorcentajeDr2Ingreso,\@ValPorcentajeDr3Ingreso,ValPorcentajeDr4Ingreso,ValPorcentajeDr5Ingreso,ValPorcentajeDr1Bimoneda,\@ValPorcentajeDr2Bimoneda,ValPorcentajeDr3Bimoneda,ValPorcentajeDr4Bimoneda,ValPorcentajeDr5Bimoneda,\@CostoBimoneda,CupBimoneda,MontoAsignado \@From DocumentoD \@where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and producto='$PRODUCTO$' and serie LIKE '$SERIE$%' \@"
        sSQL = sSQL.Replace("$EMPRESA$", AccesoDatos.FuncionesSQL.Vb2Sql(gEmpresa, VariantType.String))
        sSQL = sSQL.Replace("$TIPODOCTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gTipoDocto, VariantType.String))
        sSQL = sSQL.Replace("$PRODUCTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gProducto, VariantType.String))
        ' Any "%" or "_" that survives conversion inside gSerie also acts as a LIKE wildcard,
        ' which widens the prefix match.
        sSQL = sSQL.Replace("$SERIE$", AccesoDatos.FuncionesSQL.Vb2Sql(gSerie, VariantType.String))
        sSQL = sSQL.Replace("\@", vbCrLf)

        Return sSQL
    End Function
End Class
