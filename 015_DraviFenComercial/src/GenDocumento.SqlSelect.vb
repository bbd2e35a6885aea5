' Builds the text of SELECT statements that read one fixed list of columns from the Documento
' table. There are five variants, and they differ only in the WHERE clause and in where the filter
' values come from. Each function fills a template holding $NAME$ placeholders, passes each
' substituted value through LiteralSqlTexto or Vb2Sql, and finally turns every \@ marker into a
' line break. Every variant takes the company from the class field gEmpresa, and three of them
' also read gTipoDocto, gCtaCte and gNumero, so those fields must hold the wanted values before
' the call.
Imports DraviFen.AccesoDatos
Imports DraviFen.AccesoDatos.FuncionesSQL

Partial Public Class GenDocumento

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe, so O'Brien
    ''' becomes O''Brien and the quote cannot close the literal early. Percent signs and underscores
    ''' are left untouched, so inside a LIKE comparison they still act as wildcards.
    ''' </summary>
    Private Shared Function LiteralSqlTexto(ByVal valor As String) As String
        ' Nothing is returned unchanged. The callers hand it to String.Replace, which removes the
        ' placeholder when the new value is Nothing, so a Nothing company yields empresa='' in the
        ' final text.
        If valor Is Nothing Then Return valor
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Filters by company, document type, account and number, all taken from the class fields.
    ''' There is no condition on vigencia, so matching rows come back whatever that column holds.
    ''' </summary>
    Private Function GetSqlSelect() As String
        Dim sSelect As String
        ' Each \@ pair is only a layout marker that is turned into a line break at the end. It may
        ' stand before a column name or keyword but must never split one, since the break would
        ' then fall inside the name.
        sSelect = _
        "select Empresa,TipoDocto,Correlativo,CtaCte,Numero,Fecha,\@Proveedor," & _
        "Cliente,Bodega,Bodega2,Local,Comprador,Vendedor," & _
        "CentroCosto,\@FechaVcto,ListaPrecio,Analisis,Zona,TipoCta," & _
        "Moneda,Paridad,RefTipoDocto,RefCorrelativo,ReferenciaExterna,Neto,SubTotal," & _
        "Total,NetoIngreso,\@SubTotalIngreso,TotalIngreso,Centraliza,Valoriza,Costeo,Aprobacion,\@TipoComprobante," & _
        "NroComprobante,FechaComprobante,PeriodoLibro,FactorMonto,\@FactorMontoProyectado,TipoCtaCte,IdCtaCte,Glosa," & _
        "Comentario1,Comentario2,\@Comentario3,Comentario4,Estado,FechaEstado,NroMensaje,Vigencia,Emitido," & _
        "\@PorcentajeAsignado,Adjuntos,Direccion,Ciudad,Comuna,EstadoDir,Pais,Contacto,\@FechaModif,FechaUModif," & _
        "UsuarioModif,ComisionCantidad,ComisionLPrecio,\@ComisionMonto,Hora,Caja,Pago,Donacion,IdApertura,DrCondPago,PorcDr1,PorcDr2,\@PorcDr3,PorcDr4,Multipagina" & _
        ",ParidadAdic,NetoBimoneda,SubtotalBimoneda,\@TotalBimoneda,ParidadBimoneda,AnalisisE1,AnalisisE2,AnalisisE3,AnalisisE4,\@UsuarioAprueba" & _
        ",ANALISISE5,ANALISISE6,ANALISISE7,ANALISISE8,ANALISISE9" & _
        ",\@ANALISISE10,ANALISISE11,ANALISISE12,ANALISISE13,ANALISISE14,ANALISISE15" & _
        ",\@ANALISISE16,ANALISISE17,ANALISISE18,ANALISISE19,ANALISISE20" & _
        ",\@ANALISISE21,ANALISISE22,ANALISISE23,ANALISISE24,ANALISISE25,ANALISISE26,ANALISISE27,ANALISISE28,ANALISISE29,ANALISISE30" & _
        ",\@AnalisisE31,AnalisisE32,AnalisisE33,AnalisisE34,AnalisisE35,AnalisisE36,AnalisisE37,AnalisisE38,AnalisisE39,ANALISISE40" & _
        ",\@AnalisisE41,AnalisisE42,AnalisisE43,AnalisisE44,AnalisisE45,AnalisisE46,AnalisisE47,AnalisisE48,AnalisisE49,ANALISISE50" & _
        ",\@AnalisisE51,AnalisisE52,AnalisisE53,AnalisisE54,AnalisisE55,AnalisisE56,AnalisisE57,AnalisisE58,AnalisisE59,ANALISISE60" & _
        ",\@IdFolioSucursal" & _
        " \@from Documento \@where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and ctacte like '$CTACTE$' and numero like '%$NUMERO$' "
        ' String.Replace returns a new string rather than changing the one it is called on, so
        ' each result must be assigned back to sSelect for the next step to see it.
        sSelect = sSelect.Replace("$EMPRESA$", LiteralSqlTexto(gEmpresa))
        sSelect = sSelect.Replace("$TIPODOCTO$", LiteralSqlTexto(gTipoDocto))
        ' The account is used as the whole LIKE pattern, so an account of % matches every account,
        ' while a plain value such as 1001 matches only 1001.
        sSelect = sSelect.Replace("$CTACTE$", LiteralSqlTexto(gCtaCte))
        ' The template puts % before the number, so a gNumero of 123 gives numero like '%123'.
        ' That matches any number ending in 123, such as 123 or 45123.
        sSelect = sSelect.Replace("$NUMERO$", LiteralSqlTexto(gNumero))
        ' The markers become CRLF only after all values are in place, which splits the single long
        ' literal into readable lines without changing what the statement selects.
        sSelect = sSelect.Replace("\@", vbCrLf)
        Return sSelect
    End Function

    ''' <summary>
    ''' Produces the same statement as the parameterless GetSqlSelect, with the same columns,
    ''' filters, fields and escaping. Only the position of one line break near ANALISISE21 differs,
    ''' so the returned text differs in layout but selects the same rows.
    ''' </summary>
    Private Function GetSqlSelectdocto() As String
        Dim sSelect As String
        sSelect = _
        "select Empresa,TipoDocto,Correlativo,CtaCte,Numero,Fecha,\@Proveedor," & _
        "Cliente,Bodega,Bodega2,Local,Comprador,Vendedor," & _
        "CentroCosto,\@FechaVcto,ListaPrecio,Analisis,Zona,TipoCta," & _
        "Moneda,Paridad,RefTipoDocto,RefCorrelativo,ReferenciaExterna,Neto,SubTotal," & _
        "Total,NetoIngreso,\@SubTotalIngreso,TotalIngreso,Centraliza,Valoriza,Costeo,Aprobacion,\@TipoComprobante," & _
        "NroComprobante,FechaComprobante,PeriodoLibro,FactorMonto,\@FactorMontoProyectado,TipoCtaCte,IdCtaCte,Glosa," & _
        "Comentario1,Comentario2,\@Comentario3,Comentario4,Estado,FechaEstado,NroMensaje,Vigencia,Emitido," & _
        "\@PorcentajeAsignado,Adjuntos,Direccion,Ciudad,Comuna,EstadoDir,Pais,Contacto,\@FechaModif,FechaUModif," & _
        "UsuarioModif,ComisionCantidad,ComisionLPrecio,\@ComisionMonto,Hora,Caja,Pago,Donacion,IdApertura,DrCondPago,PorcDr1,PorcDr2,\@PorcDr3,PorcDr4,Multipagina" & _
        ",ParidadAdic,NetoBimoneda,SubtotalBimoneda,\@TotalBimoneda,ParidadBimoneda,AnalisisE1,AnalisisE2,AnalisisE3,AnalisisE4,\@UsuarioAprueba" & _
        ",ANALISISE5,ANALISISE6,ANALISISE7,ANALISISE8,ANALISISE9" & _
        ",\@ANALISISE10,ANALISISE11,ANALISISE12,ANALISISE13,ANALISISE14,ANALISISE15" & _
        ",\@ANALISISE16,ANALISISE17,ANALISISE18,ANALISISE19,ANALISISE20,ANALISISE21" & _
        ",\@ANALISISE22,ANALISISE23,ANALISISE24,ANALISISE25,ANALISISE26,ANALISISE27,ANALISISE28,ANALISISE29,ANALISISE30" & _
        ",\@AnalisisE31,AnalisisE32,AnalisisE33,AnalisisE34,AnalisisE35,AnalisisE36,AnalisisE37,AnalisisE38,AnalisisE39,ANALISISE40" & _
        ",\@AnalisisE41,AnalisisE42,AnalisisE43,AnalisisE44,AnalisisE45,AnalisisE46,AnalisisE47,AnalisisE48,AnalisisE49,ANALISISE50" & _
        ",\@AnalisisE51,AnalisisE52,AnalisisE53,AnalisisE54,AnalisisE55,AnalisisE56,AnalisisE57,AnalisisE58,AnalisisE59,ANALISISE60" & _
        ",\@IdFolioSucursal" & _
        " \@from Documento \@where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and ctacte like '$CTACTE$' and numero like '%$NUMERO$' "
        ' Follows the same sequence as GetSqlSelect: escaped class fields go in first, and the \@
        ' markers become line breaks last.
        sSelect = sSelect.Replace("$EMPRESA$", LiteralSqlTexto(gEmpresa))
        sSelect = sSelect.Replace("$TIPODOCTO$", LiteralSqlTexto(gTipoDocto))
        sSelect = sSelect.Replace("$CTACTE$", LiteralSqlTexto(gCtaCte))
        sSelect = sSelect.Replace("$NUMERO$", LiteralSqlTexto(gNumero))
        sSelect = sSelect.Replace("\@", vbCrLf)
        Return sSelect
    End Function


    ''' <summary>
    ''' Looks up a document by type and correlativo passed as arguments rather than read from
    ''' fields, and keeps only rows with vigencia='S'. The company still comes from gEmpresa.
    ''' </summary>
    Private Function GetSqlSelect(ByVal tTipoDocto As String, ByVal tCorrelativo As String) As String
        Dim sSelect As String
        ' The column list is the same in all five templates, so every variant returns rows of the
        ' same shape. A column added to one template has to be added to each of the others to keep
        ' them aligned.
        sSelect = _
        "select Empresa,TipoDocto,Correlativo,CtaCte,Numero,Fecha,\@Proveedor," & _
        "Cliente,Bodega,Bodega2,Local,Comprador,Vendedor," & _
        "CentroCosto,\@FechaVcto,ListaPrecio,Analisis,Zona,TipoCta," & _
        "Moneda,Paridad,RefTipoDocto,RefCorrelativo,ReferenciaExterna,Neto,SubTotal," & _
        "Total,NetoIngreso,\@SubTotalIngreso,TotalIngreso,Centraliza,Valoriza,Costeo,Aprobacion,\@TipoComprobante," & _
        "NroComprobante,FechaComprobante,PeriodoLibro,FactorMonto,\@FactorMontoProyectado,TipoCtaCte,IdCtaCte,Glosa," & _
        "Comentario1,Comentario2,\@Comentario3,Comentario4,Estado,FechaEstado,NroMensaje,Vigencia,Emitido," & _
        "\@PorcentajeAsignado,Adjuntos,Direccion,Ciudad,Comuna,EstadoDir,Pais,Contacto,\@FechaModif,FechaUModif," & _
        "UsuarioModif,ComisionCantidad,ComisionLPrecio,\@ComisionMonto,Hora,Caja,Pago,Donacion,IdApertura,DrCondPago,PorcDr1,PorcDr2,\@PorcDr3,PorcDr4,Multipagina" & _
        ",ParidadAdic,NetoBimoneda,SubtotalBimoneda,\@TotalBimoneda,ParidadBimoneda,AnalisisE1,AnalisisE2,AnalisisE3,AnalisisE4,\@UsuarioAprueba" & _
        ",ANALISISE5,ANALISISE6,ANALISISE7,ANALISISE8,ANALISISE9" & _
        ",\@ANALISISE10,ANALISISE11,ANALISISE12,ANALISISE13,ANALISISE14,ANALISISE15" & _
        ",\@ANALISISE16,ANALISISE17,ANALISISE18,ANALISISE19,ANALISISE20,ANALISISE21" & _
        ",\@ANALISISE22,ANALISISE23,ANALISISE24,ANALISISE25,ANALISISE26,ANALISISE27,ANALISISE28,ANALISISE29,ANALISISE30" & _
        ",\@AnalisisE31,AnalisisE32,AnalisisE33,AnalisisE34,AnalisisE35,AnalisisE36,AnalisisE37,AnalisisE38,AnalisisE39,ANALISISE40" & _
        ",\@AnalisisE41,AnalisisE42,AnalisisE43,AnalisisE44,AnalisisE45,AnalisisE46,AnalisisE47,AnalisisE48,AnalisisE49,ANALISISE50" & _
        ",\@AnalisisE51,AnalisisE52,AnalisisE53,AnalisisE54,AnalisisE55,AnalisisE56,AnalisisE57,AnalisisE58,AnalisisE59,ANALISISE60" & _
        ",\@IdFolioSucursal" & _
        " \@from Documento \@where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and correlativo=$CORRELATIVO$ and vigencia='S'"
        sSelect = sSelect.Replace("$EMPRESA$", LiteralSqlTexto(gEmpresa))
        ' Unlike the other variants, these two values go through Vb2Sql instead of
        ' LiteralSqlTexto, so their final form is whatever Vb2Sql makes of a value declared as
        ' VariantType.String.
        sSelect = sSelect.Replace("$TIPODOCTO$", Vb2Sql(tTipoDocto, VariantType.String))
        ' In the template, $CORRELATIVO$ stands bare after correlativo=, while $TIPODOCTO$ sits
        ' between quotes. The text Vb2Sql returns is inserted as it is into each of those two
        ' positions.
        sSelect = sSelect.Replace("$CORRELATIVO$", Vb2Sql(tCorrelativo, VariantType.String))
        sSelect = sSelect.Replace("\@", vbCrLf)
        Return sSelect
    End Function

    ''' <summary>
    ''' Builds the same company, type, account and number filter as the parameterless GetSqlSelect,
    ''' from the same class fields, and adds the condition vigencia='S'.
    ''' </summary>
    Private Function GetSqlSelect(ByVal sWhere As String) As String
        Dim sSelect As String
        sSelect = _
        "select Empresa,TipoDocto,Correlativo,CtaCte,Numero,Fecha,\@Proveedor," & _
        "Cliente,Bodega,Bodega2,Local,Comprador,Vendedor," & _
        "CentroCosto,\@FechaVcto,ListaPrecio,Analisis,Zona,TipoCta," & _
        "Moneda,Paridad,RefTipoDocto,RefCorrelativo,ReferenciaExterna,Neto,SubTotal," & _
        "Total,NetoIngreso,\@SubTotalIngreso,TotalIngreso,Centraliza,Valoriza,Costeo,Aprobacion,\@TipoComprobante," & _
        "NroComprobante,FechaComprobante,PeriodoLibro,FactorMonto,\@FactorMontoProyectado,TipoCtaCte,IdCtaCte,Glosa," & _
        "Comentario1,Comentario2,\@Comentario3,Comentario4,Estado,FechaEstado,NroMensaje,Vigencia,Emitido," & _
        "\@PorcentajeAsignado,Adjuntos,Direccion,Ciudad,Comuna,EstadoDir,Pais,Contacto,\@FechaModif,FechaUModif," & _
        "UsuarioModif,ComisionCantidad,ComisionLPrecio,\@ComisionMonto,Hora,Caja,Pago,Donacion,IdApertura,DrCondPago,PorcDr1,PorcDr2,\@PorcDr3,PorcDr4,Multipagina" & _
        ",ParidadAdic,NetoBimoneda,SubtotalBimoneda,\@TotalBimoneda,ParidadBimoneda,AnalisisE1,AnalisisE2,AnalisisE3,AnalisisE4,\@UsuarioAprueba" & _
        ",ANALISISE5,ANALISISE6,ANALISISE7,ANALISISE8,ANALISISE9" & _
        ",\@ANALISISE10,ANALISISE11,ANALISISE12,ANALISISE13,ANALISISE14,ANALISISE15" & _
        ",\@ANALISISE16,ANALISISE17,ANALISISE18,ANALISISE19,ANALISISE20,ANALISISE21" & _
        ",\@ANALISISE22,ANALISISE23,ANALISISE24,ANALISISE25,ANALISISE26,ANALISISE27,ANALISISE28,ANALISISE29,ANALISISE30" & _
        ",\@AnalisisE31,AnalisisE32,AnalisisE33,AnalisisE34,AnalisisE35,AnalisisE36,AnalisisE37,AnalisisE38,AnalisisE39,ANALISISE40" & _
        ",\@AnalisisE41,AnalisisE42,AnalisisE43,AnalisisE44,AnalisisE45,AnalisisE46,AnalisisE47,AnalisisE48,AnalisisE49,ANALISISE50" & _
        ",\@AnalisisE51,AnalisisE52,AnalisisE53,AnalisisE54,AnalisisE55,AnalisisE56,AnalisisE57,AnalisisE58,AnalisisE59,ANALISISE60" & _
        ",\@IdFolioSucursal" & _
        " \@from Documento \@where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and ctacte like '$CTACTE$' and numero like '%$NUMERO$' and vigencia='S'"
        ' Uses the same four fields and the same escaping as GetSqlSelect(). Apart from the
        ' vigencia condition and one line-break position, the returned text matches that
        ' function's output.
        sSelect = sSelect.Replace("$EMPRESA$", LiteralSqlTexto(gEmpresa))
        sSelect = sSelect.Replace("$TIPODOCTO$", LiteralSqlTexto(gTipoDocto))
        sSelect = sSelect.Replace("$CTACTE$", LiteralSqlTexto(gCtaCte))
        sSelect = sSelect.Replace("$NUMERO$", LiteralSqlTexto(gNumero))
        sSelect = sSelect.Replace("\@", vbCrLf)
        Return sSelect
    End Function

    ''' <summary>
    ''' Searches by document type, account type and account id, all passed as arguments and all
    ''' compared with LIKE. A caller can therefore pass a pattern such as % to leave one of them
    ''' open. Only rows with vigencia='S' are kept.
    ''' </summary>
    Private Function GetSqlSelect(ByVal TipoDocto As String, ByVal TipoCtaCte As String, ByVal IdCtaCte As String) As String
        Dim sSelect As String
        ' Here a \@ marker also sits inside the WHERE clause, so the condition is split over two
        ' lines just before tipoctacte. This changes only the layout of the text.
        sSelect = _
        "select Empresa,TipoDocto,Correlativo,CtaCte,Numero,Fecha,\@Proveedor," & _
        "Cliente,Bodega,Bodega2,Local,Comprador,Vendedor," & _
        "CentroCosto,\@FechaVcto,ListaPrecio,Analisis,Zona,TipoCta," & _
        "Moneda,Paridad,RefTipoDocto,RefCorrelativo,ReferenciaExterna,Neto,SubTotal," & _
        "Total,NetoIngreso,\@SubTotalIngreso,TotalIngreso,Centraliza,Valoriza,Costeo,Aprobacion,\@TipoComprobante," & _
        "NroComprobante,FechaComprobante,PeriodoLibro,FactorMonto,\@FactorMontoProyectado,TipoCtaCte,IdCtaCte,Glosa," & _
        "Comentario1,Comentario2,\@Comentario3,Comentario4,Estado,FechaEstado,NroMensaje,Vigencia,Emitido," & _
        "\@PorcentajeAsignado,Adjuntos,Direccion,Ciudad,Comuna,EstadoDir,Pais,Contacto,\@FechaModif,FechaUModif," & _
        "UsuarioModif,ComisionCantidad,ComisionLPrecio,\@ComisionMonto,Hora,Caja,Pago,Donacion,IdApertura,DrCondPago,PorcDr1,PorcDr2,\@PorcDr3,PorcDr4,Multipagina" & _
        ",ParidadAdic,NetoBimoneda,SubtotalBimoneda,\@TotalBimoneda,ParidadBimoneda,AnalisisE1,AnalisisE2,AnalisisE3,AnalisisE4,\@UsuarioAprueba" & _
        ",ANALISISE5,ANALISISE6,ANALISISE7,ANALISISE8,ANALISISE9" & _
        ",\@ANALISISE10,ANALISISE11,ANALISISE12,ANALISISE13,ANALISISE14,ANALISISE15" & _
        ",\@ANALISISE16,ANALISISE17,ANALISISE18,ANALISISE19,ANALISISE20,ANALISISE21" & _
        ",\@ANALISISE22,ANALISISE23,ANALISISE24,ANALISISE25,ANALISISE26,ANALISISE27,ANALISISE28,ANALISISE29,ANALISISE30" & _
        ",\@AnalisisE31,AnalisisE32,AnalisisE33,AnalisisE34,AnalisisE35,AnalisisE36,AnalisisE37,AnalisisE38,AnalisisE39,ANALISISE40" & _
        ",\@AnalisisE41,AnalisisE42,AnalisisE43,AnalisisE44,AnalisisE45,AnalisisE46,AnalisisE47,AnalisisE48,AnalisisE49,ANALISISE50" & _
        ",\@AnalisisE51,AnalisisE52,AnalisisE53,AnalisisE54,AnalisisE55,AnalisisE56,AnalisisE57,AnalisisE58,AnalisisE59,ANALISISE60" & _
        ",\@IdFolioSucursal" & _
        " \@from Documento \@where empresa='$EMPRESA$' and tipodocto like '$TIPODOCTO$' and \@tipoctacte like '$TIPOCTACTE$' and idctacte like '$IDCTACTE$' and vigencia='S'"
        ' The company is the only value taken from a class field in this variant. The other three
        ' come from the arguments and are escaped the same way, so quotes in a pattern such as O'%
        ' are doubled while its wildcard stays active.
        sSelect = sSelect.Replace("$EMPRESA$", LiteralSqlTexto(gEmpresa))
        sSelect = sSelect.Replace("$TIPODOCTO$", LiteralSqlTexto(TipoDocto))
        sSelect = sSelect.Replace("$TIPOCTACTE$", LiteralSqlTexto(TipoCtaCte))
        sSelect = sSelect.Replace("$IDCTACTE$", LiteralSqlTexto(IdCtaCte))
        sSelect = sSelect.Replace("\@", vbCrLf)
        Return sSelect
    End Function

End Class
