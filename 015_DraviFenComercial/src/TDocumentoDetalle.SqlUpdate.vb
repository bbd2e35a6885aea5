' Builds the text of an UPDATE statement that writes the detail columns of one Documentod row from
' this object's g-prefixed fields. GetSqlUpdate starts from a fixed template of $NAME$ tokens and
' turns its \@ markers into CRLF breaks. It then replaces the tokens one by one, each with its
' field formatted by AccesoDatos.FuncionesSQL.Vb2Sql under the VariantType named on that line.
' Nothing is sent to the database here; the caller gets the finished string and decides when to
' run it. The fields are read at call time, and ActualizaSave is called only after the text is
' complete.
Partial Public Class TDocumentoDetalle

    ''' <summary>
    ''' The statement is rebuilt on every call from the fields as they are at that moment. Changing
    ''' a field after the call has no effect on a string already returned. The values are embedded
    ''' directly in the SQL text rather than passed as command parameters, so the statement is only
    ''' as correct as the text Vb2Sql produces for each field.
    ''' </summary>
    Public Function GetSqlUpdate() As String
        ' Each $NAME$ token is replaced by a formatted field value further down. Each \@ marker
        ' becomes a line break first. Tokens for text and date columns sit inside single
        ' quotes here, and numeric tokens are bare. The VariantType passed for each field must
        ' match that quoting, so changing a column's type means editing both this template and its
        ' Replace line. A token with no matching Replace stays in the SQL as literal $NAME$ text.
        ' A Replace whose token is not in the template silently does nothing.
        Dim Sql As String = "Update Documentod set linea=$LINEA$,producto='$PRODUCTO$',cantidad=$CANTIDAD$,precio=$PRECIO$,\@porcentajedr=$PORCENTAJEDR$,subtotal=$SUBTOTAL$,impuesto=$IMPUESTO$,neto=$NETO$,drglobal=$DRGLOBAL$,\@costo=$COSTO$,total=$TOTAL$,precioajustado=$PRECIOAJUSTADO$,unidadingreso='$UNIDADINGRESO$',\@cantidadingreso=$CANTIDADINGRESO$,precioingreso=$PRECIOINGRESO$,subtotalingreso=$SUBTOTALINGRESO$,\@impuestoingreso=$IMPUESTOINGRESO$,netoingreso=$NETOINGRESO$,drglobalingreso=$DRGLOBALINGRESO$,\@totalingreso=$TOTALINGRESO$,serie='$SERIE$',lote='$LOTE$',fechavcto='$FECHAVCTO$',\@tipodoctoorigen='$TIPODOCTOORIGEN$',correlativoorigen=$CORRELATIVOORIGEN$,\@secuenciaorigen=$SECUENCIAORIGEN$,bodega='$BODEGA$',centrocosto='$CENTROCOSTO$',\@proceso='$PROCESO$',factorinventario=$FACTORINVENTARIO$,factorinvproyectado=$FACTORINVPROYECTADO$,\@fechaentrega='$FECHAENTREGA$',cantidadasignada=$CANTIDADASIGNADA$,fecha='$FECHA$',nivel=$NIVEL$,\@secciaproceso=$SECCIAPROCESO$,comentario='$COMENTARIO$',vigente='$VIGENTE$',fechamodif='$FECHAMODIF$',aux_valor1='$AUX_VALOR1$',aux_valor2='$AUX_VALOR2$',aux_valor3='$AUX_VALOR3$',\@aux_valor4='$AUX_VALOR4$',aux_valor5='$AUX_VALOR5$',aux_valor6='$AUX_VALOR6$',\@aux_valor7='$AUX_VALOR7$',aux_valor8='$AUX_VALOR8$',aux_valor9='$AUX_VALOR9$',\@aux_valor10='$AUX_VALOR10$',aux_valor11='$AUX_VALOR11$',aux_valor12='$AUX_VALOR12$',\@aux_valor13='$AUX_VALOR13$',aux_valor14='$AUX_VALOR14$',aux_valor15='$AUX_VALOR15$',\@aux_valor16='$AUX_VALOR16$',aux_valor17='$AUX_VALOR17$',aux_valor18='$AUX_VALOR18$',\@aux_valor19='$AUX_VALOR19$',aux_valor20='$AUX_VALOR20$',\@valor1='$VALOR1$',valor2='$VALOR2$',valor3='$VALOR3$',valor4='$VALOR4$',valor5='$VALOR5$',\@valor6='$VALOR6$',valor7='$VALOR7$',valor8='$VALOR8$',valor9='$VALOR9$',valor10='$VALOR10$',\@valor11='$VALOR11$',valor12='$VALOR12$',valor13='$VALOR13$',valor14='$VALOR14$',valor15='$VALOR15$',\@valor16='$VALOR16$',valor17='$VALOR17$',valor18='$VALOR18$',valor19='$VALOR19$',valor20='$VALOR20$',\@cup=$CUP$,ubicacion='$UBICACION$',ubicacion2='$UBICACION2$',cuenta='$CUENTA$',rfgrupo1='$RFGRUPO1$',\@rfgrupo2='$RFGRUPO2$',rfgrupo3='$RFGRUPO3$',estado_prod='$ESTADO_PROD$',placa='$PLACA$',\@transportista='$TRANSPORTISTA$',tipopallet='$TIPOPALLET$',tipocaja='$TIPOCAJA$',\@factorimpto=$FACTORIMPTO$,serieprint='$SERIEPRINT$',preciobimoneda=$PRECIOBIMONEDA$,\@subtotalbimoneda=$SUBTOTALBIMONEDA$,impuestobimoneda=$IMPUESTOBIMONEDA$,\@netobimoneda=$NETOBIMONEDA$,drglobalbimoneda=$DRGLOBALBIMONEDA$,totalbimoneda=$TOTALBIMONEDA$,\@preciolistap=$PRECIOLISTAP$,analisis1='$ANALISIS1$',analisis2='$ANALISIS2$',analisis3='$ANALISIS3$',\@analisis4='$ANALISIS4$',analisis5='$ANALISIS5$',analisis6='$ANALISIS6$',analisis7='$ANALISIS7$',\@analisis8='$ANALISIS8$',analisis9='$ANALISIS9$',analisis10='$ANALISIS10$',analisis11='$ANALISIS11$',\@analisis12='$ANALISIS12$',analisis13='$ANALISIS13$',analisis14='$ANALISIS14$',analisis15='$ANALISIS15$',\@analisis16='$ANALISIS16$',analisis17='$ANALISIS17$',analisis18='$ANALISIS18$',analisis19='$ANALISIS19$',\@analisis20='$ANALISIS20$',analisis21='$ANALISIS21$',analisis22='$ANALISIS22$',analisis23='$ANALISIS23$',\@analisis24='$ANALISIS24$',analisis25='$ANALISIS25$',analisis26='$ANALISIS26$',analisis27='$ANALISIS27$',\@analisis28='$ANALISIS28$',analisis29='$ANALISIS29$',analisis30='$ANALISIS30$',fechavigencialp='$FECHAVIGENCIALP$',\@lotedestino='$LOTEDESTINO$',seriedestino='$SERIEDESTINO$',unimeddynamic=$UNIMEDDYNAMIC$,prodalias='$PRODALIAS$',\@doctoorigenval='$DOCTOORIGENVAL$',drglobal1=$DRGLOBAL1$,drglobal2=$DRGLOBAL2$,\@drglobal3=$DRGLOBAL3$,drglobal4=$DRGLOBAL4$,drglobal5=$DRGLOBAL5$,drglobal1ingreso=$DRGLOBAL1INGRESO$,\@drglobal2ingreso=$DRGLOBAL2INGRESO$,drglobal3ingreso=$DRGLOBAL3INGRESO$,drglobal4ingreso=$DRGLOBAL4INGRESO$,\@drglobal5ingreso=$DRGLOBAL5INGRESO$,drglobal1bimoneda=$DRGLOBAL1BIMONEDA$,drglobal2bimoneda=$DRGLOBAL2BIMONEDA$,\@drglobal3bimoneda=$DRGLOBAL3BIMONEDA$,drglobal4bimoneda=$DRGLOBAL4BIMONEDA$,drglobal5bimoneda=$DRGLOBAL5BIMONEDA$,\@porcentajedr2=$PORCENTAJEDR2$,porcentajedr3=$PORCENTAJEDR3$,porcentajedr4=$PORCENTAJEDR4$,\@porcentajedr5=$PORCENTAJEDR5$,valporcentajedr1=$VALPORCENTAJEDR1$,valporcentajedr2=$VALPORCENTAJEDR2$,\@valporcentajedr3=$VALPORCENTAJEDR3$,valporcentajedr4=$VALPORCENTAJEDR4$,valporcentajedr5=$VALPORCENTAJEDR5$,\@valporcentajedr1ingreso=$VALPORCENTAJEDR1INGRESO$,valporcentajedr2ingreso=$VALPORCENTAJEDR2INGRESO$,\@valporcentajedr3ingreso=$VALPORCENTAJEDR3INGRESO$,valporcentajedr4ingreso=$VALPORCENTAJEDR4INGRESO$,\@valporcentajedr5ingreso=$VALPORCENTAJEDR5INGRESO$,valporcentajedr1bimoneda=$VALPORCENTAJEDR1BIMONEDA$,\@valporcentajedr2bimoneda=$VALPORCENTAJEDR2BIMONEDA$,valporcentajedr3bimoneda=$VALPORCENTAJEDR3BIMONEDA$,\@valporcentajedr4bimoneda=$VALPORCENTAJEDR4BIMONEDA$,valporcentajedr5bimoneda=$VALPORCENTAJEDR5BIMONEDA$,\@costobimoneda=$COSTOBIMONEDA$,cupbimoneda=$CUPBIMONEDA$,montoasignado=$MONTOASIGNADO$ \@where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and correlativo=$CORRELATIVO$ and secuencia=$SECUENCIA$ "
        ' These four tokens appear only in the WHERE clause, so the update cannot change the row's
        ' key. The row is found by company, document type, correlative and sequence. If no row has
        ' that key, the statement updates nothing.
        ' The "\@" markers become line breaks before any value is filled, so a "\@" inside a value stays.
        Sql = Sql.Replace("\@", vbCrLf)
        ' The key tokens are filled first, but the order of the Replace lines does not change the
        ' result: each search text ends with its own closing $, so it matches only its own token.
        ' If gEmpresa, gTipoDocto, gCorrelativo or gSecuencia change before the call, the
        ' statement targets the row with the new key values.
        Sql = Sql.Replace("$EMPRESA$", AccesoDatos.FuncionesSQL.Vb2Sql(gEmpresa, VariantType.String))
        Sql = Sql.Replace("$TIPODOCTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gTipoDocto, VariantType.String))
        ' Correlativo and secuencia are formatted as Long and left bare. For example, with
        ' gCorrelativo = 15 and gSecuencia = 2 the WHERE clause ends with correlativo= and
        ' secuencia= followed by Vb2Sql's text for 15 and 2, with no quotes added by the template.
        Sql = Sql.Replace("$CORRELATIVO$", AccesoDatos.FuncionesSQL.Vb2Sql(gCorrelativo, VariantType.Long))
        Sql = Sql.Replace("$SECUENCIA$", AccesoDatos.FuncionesSQL.Vb2Sql(gSecuencia, VariantType.Long))
        ' Linea is an ordinary SET column formatted as Long, not part of the WHERE clause. Giving
        ' gLinea a new number renumbers the line in place, and the row is still addressed by its
        ' secuencia.
        Sql = Sql.Replace("$LINEA$", AccesoDatos.FuncionesSQL.Vb2Sql(gLinea, VariantType.Long))
        Sql = Sql.Replace("$PRODUCTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gProducto, VariantType.String))
        Sql = Sql.Replace("$CANTIDAD$", AccesoDatos.FuncionesSQL.Vb2Sql(gCantidad, VariantType.Double))
        Sql = Sql.Replace("$PRECIO$", AccesoDatos.FuncionesSQL.Vb2Sql(gPrecio, VariantType.Double))
        ' The first discount percentage uses the token $PORCENTAJEDR$ with no digit. The later
        ' ones are $PORCENTAJEDR2$ to $PORCENTAJEDR5$, so there is no $PORCENTAJEDR1$ in the
        ' template.
        Sql = Sql.Replace("$PORCENTAJEDR$", AccesoDatos.FuncionesSQL.Vb2Sql(gPorcentajeDR, VariantType.Double))
        ' No arithmetic happens anywhere in this method. Subtotal, impuesto, neto and total are
        ' copied from their fields exactly as set, so keeping them consistent with cantidad and
        ' precio is the caller's job before calling.
        Sql = Sql.Replace("$SUBTOTAL$", AccesoDatos.FuncionesSQL.Vb2Sql(gSubTotal, VariantType.Double))
        Sql = Sql.Replace("$IMPUESTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gImpuesto, VariantType.Double))
        Sql = Sql.Replace("$NETO$", AccesoDatos.FuncionesSQL.Vb2Sql(gNeto, VariantType.Double))
        ' $DRGLOBAL$ does not collide with $DRGLOBAL1$ to $DRGLOBAL5$ further down. After DRGLOBAL
        ' the next character there is a digit, not $.
        Sql = Sql.Replace("$DRGLOBAL$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal, VariantType.Double))
        Sql = Sql.Replace("$COSTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gCosto, VariantType.Double))
        Sql = Sql.Replace("$TOTAL$", AccesoDatos.FuncionesSQL.Vb2Sql(gTotal, VariantType.Double))
        Sql = Sql.Replace("$PRECIOAJUSTADO$", AccesoDatos.FuncionesSQL.Vb2Sql(gPrecioAjustado, VariantType.Double))
        ' UnidadIngreso is the only text column in the ingreso group, so it is passed as String
        ' and quoted. The ingreso amounts that follow are Double and bare. They are written to
        ' their own columns, and nothing here derives them from the main amounts above or the
        ' reverse.
        Sql = Sql.Replace("$UNIDADINGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gUnidadIngreso, VariantType.String))
        Sql = Sql.Replace("$CANTIDADINGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gCantidadIngreso, VariantType.Double))
        Sql = Sql.Replace("$PRECIOINGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gPrecioIngreso, VariantType.Double))
        Sql = Sql.Replace("$SUBTOTALINGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gSubTotalIngreso, VariantType.Double))
        Sql = Sql.Replace("$IMPUESTOINGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gImpuestoIngreso, VariantType.Double))
        Sql = Sql.Replace("$NETOINGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gNetoIngreso, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBALINGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobalIngreso, VariantType.Double))
        Sql = Sql.Replace("$TOTALINGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gTotalIngreso, VariantType.Double))
        ' $SERIE$ and $LOTE$ are replaced before $SERIEPRINT$, $SERIEDESTINO$ and $LOTEDESTINO$,
        ' and they leave those longer tokens alone because the closing $ must follow immediately.
        Sql = Sql.Replace("$SERIE$", AccesoDatos.FuncionesSQL.Vb2Sql(gSerie, VariantType.String))
        Sql = Sql.Replace("$LOTE$", AccesoDatos.FuncionesSQL.Vb2Sql(gLote, VariantType.String))
        ' FechaVcto is passed as Date, and the template already supplies the surrounding quotes.
        ' Whatever date text Vb2Sql returns lands between them, and the server must accept that
        ' text as a date for the statement to run.
        Sql = Sql.Replace("$FECHAVCTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gFechaVcto, VariantType.Date))
        Sql = Sql.Replace("$TIPODOCTOORIGEN$", AccesoDatos.FuncionesSQL.Vb2Sql(gTipoDoctoOrigen, VariantType.String))
        ' The three origin fields use the same formatting as the key fields: String for the
        ' document type, Long for correlativo and secuencia. They are plain SET columns, and
        ' nothing here looks up or checks the values.
        Sql = Sql.Replace("$CORRELATIVOORIGEN$", AccesoDatos.FuncionesSQL.Vb2Sql(gCorrelativoOrigen, VariantType.Long))
        Sql = Sql.Replace("$SECUENCIAORIGEN$", AccesoDatos.FuncionesSQL.Vb2Sql(gSecuenciaOrigen, VariantType.Long))
        Sql = Sql.Replace("$BODEGA$", AccesoDatos.FuncionesSQL.Vb2Sql(gBodega, VariantType.String))
        Sql = Sql.Replace("$CENTROCOSTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gCentroCosto, VariantType.String))
        Sql = Sql.Replace("$PROCESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gProceso, VariantType.String))
        ' Both inventory factors are formatted as Long, not Double like the amounts. Moving them
        ' to fractional values means changing the VariantType on these two lines; the bare tokens
        ' in the template can stay as they are.
        Sql = Sql.Replace("$FACTORINVENTARIO$", AccesoDatos.FuncionesSQL.Vb2Sql(gFactorInventario, VariantType.Long))
        Sql = Sql.Replace("$FACTORINVPROYECTADO$", AccesoDatos.FuncionesSQL.Vb2Sql(gFactorInvProyectado, VariantType.Long))
        Sql = Sql.Replace("$FECHAENTREGA$", AccesoDatos.FuncionesSQL.Vb2Sql(gFechaEntrega, VariantType.Date))
        Sql = Sql.Replace("$CANTIDADASIGNADA$", AccesoDatos.FuncionesSQL.Vb2Sql(gCantidadAsignada, VariantType.Double))
        ' $FECHA$ matches only itself. It is not matched inside $FECHAVCTO$, $FECHAENTREGA$,
        ' $FECHAMODIF$ or $FECHAVIGENCIALP$, because in those tokens a letter follows FECHA
        ' instead of $.
        Sql = Sql.Replace("$FECHA$", AccesoDatos.FuncionesSQL.Vb2Sql(gFecha, VariantType.Date))
        ' Nivel is the only field passed as Integer. The other numeric fields use Long or Double.
        Sql = Sql.Replace("$NIVEL$", AccesoDatos.FuncionesSQL.Vb2Sql(gNivel, VariantType.Integer))
        Sql = Sql.Replace("$SECCIAPROCESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gSecciaProceso, VariantType.Long))
        ' Replacements run over the whole string built so far. If a value already inserted, such
        ' as a comentario, contains the text of a token replaced on a later line (for example
        ' $VIGENTE$), that text is replaced as well.
        Sql = Sql.Replace("$COMENTARIO$", AccesoDatos.FuncionesSQL.Vb2Sql(gComentario, VariantType.String))
        ' Vigente is stored as quoted text and passed as String, so any flag value goes to the
        ' column exactly as Vb2Sql renders it.
        Sql = Sql.Replace("$VIGENTE$", AccesoDatos.FuncionesSQL.Vb2Sql(gVigente, VariantType.String))
        ' FechaModif is taken from the field as it stands; this method does not set it to the
        ' current time.
        Sql = Sql.Replace("$FECHAMODIF$", AccesoDatos.FuncionesSQL.Vb2Sql(gFechaModif, VariantType.Date))
        ' The twenty aux_valor fields are all passed as String into quoted tokens. $AUX_VALOR1$ is
        ' not matched inside $AUX_VALOR10$ to $AUX_VALOR19$, because after AUX_VALOR1 those tokens
        ' continue with a digit rather than $.
        Sql = Sql.Replace("$AUX_VALOR1$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor1, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR2$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor2, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR3$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor3, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR4$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor4, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR5$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor5, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR6$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor6, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR7$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor7, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR8$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor8, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR9$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor9, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR10$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor10, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR11$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor11, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR12$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor12, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR13$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor13, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR14$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor14, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR15$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor15, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR16$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor16, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR17$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor17, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR18$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor18, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR19$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor19, VariantType.String))
        Sql = Sql.Replace("$AUX_VALOR20$", AccesoDatos.FuncionesSQL.Vb2Sql(gAux_valor20, VariantType.String))
        ' Valor1 to Valor20 are text here: String type, quoted tokens. $VALOR1$ never matches
        ' inside $AUX_VALOR1$, because the search text starts with $ while the character before
        ' VALOR1 in that token is an underscore.
        Sql = Sql.Replace("$VALOR1$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor1, VariantType.String))
        Sql = Sql.Replace("$VALOR2$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor2, VariantType.String))
        Sql = Sql.Replace("$VALOR3$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor3, VariantType.String))
        Sql = Sql.Replace("$VALOR4$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor4, VariantType.String))
        Sql = Sql.Replace("$VALOR5$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor5, VariantType.String))
        Sql = Sql.Replace("$VALOR6$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor6, VariantType.String))
        Sql = Sql.Replace("$VALOR7$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor7, VariantType.String))
        Sql = Sql.Replace("$VALOR8$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor8, VariantType.String))
        Sql = Sql.Replace("$VALOR9$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor9, VariantType.String))
        Sql = Sql.Replace("$VALOR10$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor10, VariantType.String))
        Sql = Sql.Replace("$VALOR11$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor11, VariantType.String))
        Sql = Sql.Replace("$VALOR12$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor12, VariantType.String))
        Sql = Sql.Replace("$VALOR13$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor13, VariantType.String))
        Sql = Sql.Replace("$VALOR14$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor14, VariantType.String))
        Sql = Sql.Replace("$VALOR15$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor15, VariantType.String))
        Sql = Sql.Replace("$VALOR16$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor16, VariantType.String))
        Sql = Sql.Replace("$VALOR17$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor17, VariantType.String))
        Sql = Sql.Replace("$VALOR18$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor18, VariantType.String))
        Sql = Sql.Replace("$VALOR19$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor19, VariantType.String))
        Sql = Sql.Replace("$VALOR20$", AccesoDatos.FuncionesSQL.Vb2Sql(gValor20, VariantType.String))
        ' CUP is numeric: Double, bare token.
        Sql = Sql.Replace("$CUP$", AccesoDatos.FuncionesSQL.Vb2Sql(gCUP, VariantType.Double))
        ' $UBICACION$ is replaced before $UBICACION2$ without affecting it, since the 2 comes
        ' before the closing $.
        Sql = Sql.Replace("$UBICACION$", AccesoDatos.FuncionesSQL.Vb2Sql(gUbicacion, VariantType.String))
        Sql = Sql.Replace("$UBICACION2$", AccesoDatos.FuncionesSQL.Vb2Sql(gUbicacion2, VariantType.String))
        Sql = Sql.Replace("$CUENTA$", AccesoDatos.FuncionesSQL.Vb2Sql(gCuenta, VariantType.String))
        ' The grouping, state and transport fields down to TIPOCAJA are all String into quoted
        ' tokens.
        Sql = Sql.Replace("$RFGRUPO1$", AccesoDatos.FuncionesSQL.Vb2Sql(gRFGrupo1, VariantType.String))
        Sql = Sql.Replace("$RFGRUPO2$", AccesoDatos.FuncionesSQL.Vb2Sql(gRFGrupo2, VariantType.String))
        Sql = Sql.Replace("$RFGRUPO3$", AccesoDatos.FuncionesSQL.Vb2Sql(gRFGrupo3, VariantType.String))
        Sql = Sql.Replace("$ESTADO_PROD$", AccesoDatos.FuncionesSQL.Vb2Sql(gEstado_Prod, VariantType.String))
        Sql = Sql.Replace("$PLACA$", AccesoDatos.FuncionesSQL.Vb2Sql(gPlaca, VariantType.String))
        Sql = Sql.Replace("$TRANSPORTISTA$", AccesoDatos.FuncionesSQL.Vb2Sql(gTransportista, VariantType.String))
        Sql = Sql.Replace("$TIPOPALLET$", AccesoDatos.FuncionesSQL.Vb2Sql(gTipoPallet, VariantType.String))
        Sql = Sql.Replace("$TIPOCAJA$", AccesoDatos.FuncionesSQL.Vb2Sql(gTipoCaja, VariantType.String))
        ' FactorImpto is passed as Double, unlike the inventory factors, which are Long.
        Sql = Sql.Replace("$FACTORIMPTO$", AccesoDatos.FuncionesSQL.Vb2Sql(gFactorImpto, VariantType.Double))
        Sql = Sql.Replace("$SERIEPRINT$", AccesoDatos.FuncionesSQL.Vb2Sql(gSeriePrint, VariantType.String))
        ' The bimoneda amounts form a third group of numeric columns beside the main and ingreso
        ' amounts. All are Double and bare, and each is copied from its own field with no
        ' conversion between currencies here.
        Sql = Sql.Replace("$PRECIOBIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gPrecioBimoneda, VariantType.Double))
        Sql = Sql.Replace("$SUBTOTALBIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gSubtotalBimoneda, VariantType.Double))
        Sql = Sql.Replace("$IMPUESTOBIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gImpuestoBimoneda, VariantType.Double))
        Sql = Sql.Replace("$NETOBIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gNetoBimoneda, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBALBIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gDrGlobalBimoneda, VariantType.Double))
        Sql = Sql.Replace("$TOTALBIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gTotalBimoneda, VariantType.Double))
        ' PrecioListaP is numeric, passed as Double and left bare.
        Sql = Sql.Replace("$PRECIOLISTAP$", AccesoDatos.FuncionesSQL.Vb2Sql(gPrecioListaP, VariantType.Double))
        ' Analisis1 to Analisis30 are all String into quoted tokens. The same trailing-$ rule
        ' keeps $ANALISIS1$ from touching $ANALISIS10$ to $ANALISIS19$, and $ANALISIS2$ from
        ' touching $ANALISIS20$ to $ANALISIS29$.
        Sql = Sql.Replace("$ANALISIS1$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis1, VariantType.String))
        Sql = Sql.Replace("$ANALISIS2$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis2, VariantType.String))
        Sql = Sql.Replace("$ANALISIS3$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis3, VariantType.String))
        Sql = Sql.Replace("$ANALISIS4$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis4, VariantType.String))
        Sql = Sql.Replace("$ANALISIS5$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis5, VariantType.String))
        Sql = Sql.Replace("$ANALISIS6$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis6, VariantType.String))
        Sql = Sql.Replace("$ANALISIS7$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis7, VariantType.String))
        Sql = Sql.Replace("$ANALISIS8$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis8, VariantType.String))
        Sql = Sql.Replace("$ANALISIS9$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis9, VariantType.String))
        Sql = Sql.Replace("$ANALISIS10$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis10, VariantType.String))
        Sql = Sql.Replace("$ANALISIS11$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis11, VariantType.String))
        Sql = Sql.Replace("$ANALISIS12$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis12, VariantType.String))
        Sql = Sql.Replace("$ANALISIS13$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis13, VariantType.String))
        Sql = Sql.Replace("$ANALISIS14$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis14, VariantType.String))
        Sql = Sql.Replace("$ANALISIS15$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis15, VariantType.String))
        Sql = Sql.Replace("$ANALISIS16$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis16, VariantType.String))
        Sql = Sql.Replace("$ANALISIS17$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis17, VariantType.String))
        Sql = Sql.Replace("$ANALISIS18$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis18, VariantType.String))
        Sql = Sql.Replace("$ANALISIS19$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis19, VariantType.String))
        Sql = Sql.Replace("$ANALISIS20$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis20, VariantType.String))
        Sql = Sql.Replace("$ANALISIS21$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis21, VariantType.String))
        Sql = Sql.Replace("$ANALISIS22$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis22, VariantType.String))
        Sql = Sql.Replace("$ANALISIS23$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis23, VariantType.String))
        Sql = Sql.Replace("$ANALISIS24$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis24, VariantType.String))
        Sql = Sql.Replace("$ANALISIS25$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis25, VariantType.String))
        Sql = Sql.Replace("$ANALISIS26$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis26, VariantType.String))
        Sql = Sql.Replace("$ANALISIS27$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis27, VariantType.String))
        Sql = Sql.Replace("$ANALISIS28$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis28, VariantType.String))
        Sql = Sql.Replace("$ANALISIS29$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis29, VariantType.String))
        Sql = Sql.Replace("$ANALISIS30$", AccesoDatos.FuncionesSQL.Vb2Sql(gAnalisis30, VariantType.String))
        ' FechaVigenciaLp follows the same pattern as the other dates: Date type inside a quoted
        ' token.
        Sql = Sql.Replace("$FECHAVIGENCIALP$", AccesoDatos.FuncionesSQL.Vb2Sql(gFechaVigenciaLp, VariantType.Date))
        Sql = Sql.Replace("$LOTEDESTINO$", AccesoDatos.FuncionesSQL.Vb2Sql(gLoteDestino, VariantType.String))
        Sql = Sql.Replace("$SERIEDESTINO$", AccesoDatos.FuncionesSQL.Vb2Sql(gSerieDestino, VariantType.String))
        ' UniMedDynamic is numeric, passed as Double and left bare.
        Sql = Sql.Replace("$UNIMEDDYNAMIC$", AccesoDatos.FuncionesSQL.Vb2Sql(gUniMedDynamic, VariantType.Double))
        Sql = Sql.Replace("$PRODALIAS$", AccesoDatos.FuncionesSQL.Vb2Sql(gProdAlias, VariantType.String))
        ' DoctoOrigenVal is stored as text, quoted and passed as String, not as a number.
        Sql = Sql.Replace("$DOCTOORIGENVAL$", AccesoDatos.FuncionesSQL.Vb2Sql(gDoctoOrigenVal, VariantType.String))
        ' DRGlobal1 to DRGlobal5 are Double. They are written alongside DRGlobal, and this method
        ' does not combine or check them against it.
        Sql = Sql.Replace("$DRGLOBAL1$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal1, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL2$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal2, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL3$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal3, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL4$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal4, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL5$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal5, VariantType.Double))
        ' The same five amounts for the ingreso group, also Double and bare.
        Sql = Sql.Replace("$DRGLOBAL1INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal1Ingreso, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL2INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal2Ingreso, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL3INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal3Ingreso, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL4INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal4Ingreso, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL5INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal5Ingreso, VariantType.Double))
        ' The same five amounts for the bimoneda group, also Double and bare.
        Sql = Sql.Replace("$DRGLOBAL1BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal1Bimoneda, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL2BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal2Bimoneda, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL3BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal3Bimoneda, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL4BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal4Bimoneda, VariantType.Double))
        Sql = Sql.Replace("$DRGLOBAL5BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gDRGlobal5Bimoneda, VariantType.Double))
        Sql = Sql.Replace("$PORCENTAJEDR2$", AccesoDatos.FuncionesSQL.Vb2Sql(gPorcentajeDr2, VariantType.Double))
        Sql = Sql.Replace("$PORCENTAJEDR3$", AccesoDatos.FuncionesSQL.Vb2Sql(gPorcentajeDr3, VariantType.Double))
        Sql = Sql.Replace("$PORCENTAJEDR4$", AccesoDatos.FuncionesSQL.Vb2Sql(gPorcentajeDr4, VariantType.Double))
        Sql = Sql.Replace("$PORCENTAJEDR5$", AccesoDatos.FuncionesSQL.Vb2Sql(gPorcentajeDr5, VariantType.Double))
        ' Unlike the percentages, the ValPorcentajeDr tokens start at 1, so this set runs
        ' $VALPORCENTAJEDR1$ to $VALPORCENTAJEDR5$.
        Sql = Sql.Replace("$VALPORCENTAJEDR1$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr1, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR2$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr2, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR3$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr3, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR4$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr4, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR5$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr5, VariantType.Double))
        ' The ingreso versions of the five amounts above, each in its own column.
        Sql = Sql.Replace("$VALPORCENTAJEDR1INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr1Ingreso, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR2INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr2Ingreso, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR3INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr3Ingreso, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR4INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr4Ingreso, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR5INGRESO$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr5Ingreso, VariantType.Double))
        ' The bimoneda versions of the five amounts, each in its own column.
        Sql = Sql.Replace("$VALPORCENTAJEDR1BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr1Bimoneda, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR2BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr2Bimoneda, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR3BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr3Bimoneda, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR4BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr4Bimoneda, VariantType.Double))
        Sql = Sql.Replace("$VALPORCENTAJEDR5BIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gValPorcentajeDr5Bimoneda, VariantType.Double))
        ' CostoBimoneda and CupBimoneda are Double, matching costo and cup in the main group.
        Sql = Sql.Replace("$COSTOBIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gCostoBimoneda, VariantType.Double))
        Sql = Sql.Replace("$CUPBIMONEDA$", AccesoDatos.FuncionesSQL.Vb2Sql(gCupBimoneda, VariantType.Double))
        ' This is the last Replace; after it the string is complete and is no longer changed
        ' before it is returned.
        Sql = Sql.Replace("$MONTOASIGNADO$", AccesoDatos.FuncionesSQL.Vb2Sql(gMontoAsignado, VariantType.Double))

        ' ActualizaSave is called only after the SQL text is finished, so anything it changes in
        ' the object's fields cannot reach the returned string. It runs on every call, even if the
        ' caller never executes the statement.
        ActualizaSave()
        ' The returned text contains CRLF breaks between groups of assignments and before the
        ' WHERE clause. It has not been executed; running it is left to the caller.
        Return Sql
    End Function

End Class
