Option Strict Off
Option Explicit On

Imports DraviFen.AccesoDatos
Imports DraviFen.AccesoDatos.FuncionesSQL
Imports DraviFen.TipoDocumento

Partial Public Class GenDocumento
    ''' <summary>
    ''' Builds a single INSERT for gen_documento from the current g* field values and returns it as
    ''' text. The statement is built in three steps: a template with one $Name$ placeholder per
    ''' column, one Replace per placeholder, then a snapshot of the values into the gSave_ fields.
    ''' </summary>
    Private Function GetSqlInsert() As String
        ' lsql is reassigned at every step below because String.Replace returns a new string and
        ' leaves the one it was called on unchanged. A Replace call whose result is not assigned
        ' back to lsql would leave its placeholder in the finished statement.
        Dim lsql As String
#Region "campos del documento"
        ' Column order here only has to agree with the values list below. The Replace calls match
        ' by placeholder name, so their order can differ, as with ParidadAdic.
        lsql = " insert into gen_documento (Empresa,TipoDocto,Correlativo,CtaCte,Numero,Fecha,Proveedor,Cliente,Bodega,Bodega2,Local,Comprador, " &
                            "Vendedor,CentroCosto,FechaVcto,ListaPrecio,Analisis,Zona,TipoCta,Moneda,Paridad,RefTipoDocto,RefCorrelativo,  " &
                            "ReferenciaExterna, Neto, Subtotal, Total, NetoIngreso, SubTotalIngreso, TotalIngreso, Centraliza, Valoriza, " &
                            " costeo, Aprobacion, TipoComprobante, NroComprobante, FechaComprobante, PeriodoLibro, FactorMonto, FactorMontoProyectado, TipoCtaCte, " &
                            "IdCtaCte, Glosa, Comentario1, Comentario2, Comentario3, Comentario4, Estado, FechaEstado, NroMensaje, " &
                            " Vigencia, Emitido, PorcentajeAsignado, Adjuntos, direccion, Ciudad, comuna, EstadoDir, Pais, Contacto, FechaModif, " &
                            "FechaUModif, UsuarioModif, ComisionCantidad, comisionLPrecio, ComisionMonto, Hora, Caja, Pago, Donacion, IdApertura, " &
                            "DrCondPago, PorcDr1, PorcDr2, PorcDr3, PorcDr4, Multipagina, NetoBimoneda, SubtotalBimoneda, TotalBimoneda, ParidadBimoneda, " &
                            "ParidadAdic, AnalisisE1, AnalisisE2, AnalisisE3, AnalisisE4, UsuarioAprueba, AnalisisE5, AnalisisE6, AnalisisE7, AnalisisE8, AnalisisE9, " &
                            "AnalisisE10, AnalisisE11, AnalisisE12, AnalisisE13, AnalisisE14, AnalisisE15, AnalisisE16, AnalisisE17, AnalisisE18, AnalisisE19, " &
                            "AnalisisE20,IdFolioSucursal,SUPER_DR,usuariocierre,FechaCierre, " &
                "AnalisisE21,AnalisisE22,AnalisisE23,AnalisisE24,AnalisisE25,AnalisisE26,AnalisisE27,AnalisisE28,AnalisisE29,AnalisisE30, " &
                "AnalisisE31,AnalisisE32,AnalisisE33,AnalisisE34,AnalisisE35,AnalisisE36,AnalisisE37,AnalisisE38,AnalisisE39,AnalisisE40, " &
                "AnalisisE41,AnalisisE42,AnalisisE43,AnalisisE44,AnalisisE45,AnalisisE46,AnalisisE47,AnalisisE48,AnalisisE49,AnalisisE50, " &
                "AnalisisE51,AnalisisE52,AnalisisE53,AnalisisE54,AnalisisE55,AnalisisE56,AnalisisE57,AnalisisE58,AnalisisE59,AnalisisE60, " &
                            "FechaAprueba,nroimprimir,telefono,fax,clasificacion) "

        ' The value list must match the column list above one for one, in the same order and
        ' count. Adding a column means adding its placeholder at the same position here and a
        ' Replace call below. The template already wraps each placeholder in single quotes, so
        ' each Vb2Sql result lands between them.
        lsql = lsql & "values ('$Empresa$','$TipoDocto$','$Correlativo$','$CtaCte$','$Numero$','$Fecha$','$Proveedor$','$Cliente$','$Bodega$','$Bodega2$','$Local$','$Comprador$', " &
                            "'$Vendedor$','$CentroCosto$','$FechaVcto$','$ListaPrecio$','$Analisis$','$Zona$','$TipoCta$','$Moneda$','$Paridad$','$RefTipoDocto$','$RefCorrelativo$', " &
                            "'$ReferenciaExterna$','$Neto$','$SubTotal$','$Total$','$NetoIngreso$','$SubTotalIngreso$','$TotalIngreso$','$Centraliza$','$Valoriza$', " &
                            "'$Costeo$','$Aprobacion$','$TipoComprobante$','$NroComprobante$','$FechaComprobante$','$PeriodoLibro$','$FactorMonto$','$FactorMontoProyectado$', " &
                            "'$TipoCtaCte$','$IdCtaCte$','$Glosa$','$Comentario1$','$Comentario2$','$Comentario3$','$Comentario4$','$Estado$','$FechaEstado$','$NroMensaje$', " &
                            "'$Vigencia$','$Emitido$','$PorcentajeAsignado$','$Adjuntos$','$Direccion$','$Ciudad$','$Comuna$','$EstadoDir$','$Pais$','$Contacto$','$FechaModif$', " &
                            "'$FechaUModif$','$UsuarioModif$','$ComisionCantidad$','$ComisionLPrecio$','$ComisionMonto$','$Hora$','$Caja$','$Pago$','$Donacion$','$IdApertura$', " &
                            "'$DrCondPago$','$PorcDr1$','$PorcDr2$','$PorcDr3$','$PorcDr4$','$Multipagina$','$NetoBimoneda$','$SubtotalBimoneda$','$TotalBimoneda$','$ParidadBimoneda$', " &
                            "'$ParidadAdic$','$AnalisisE1$','$AnalisisE2$','$AnalisisE3$','$AnalisisE4$','$UsuarioAprueba$','$AnalisisE5$','$AnalisisE6$','$AnalisisE7$','$AnalisisE8$','$AnalisisE9$', " &
                            "'$AnalisisE10$','$AnalisisE11$','$AnalisisE12$','$AnalisisE13$','$AnalisisE14$','$AnalisisE15$','$AnalisisE16$','$AnalisisE17$','$AnalisisE18$','$AnalisisE19$', " &
                            "'$AnalisisE20$','$IdFolioSucursal$','$SUPER_DR$','$usuariocierre$','$FechaCierre$', " &
                            "'$AnalisisE21$','$AnalisisE22$','$AnalisisE23$','$AnalisisE24$','$AnalisisE25$','$AnalisisE26$','$AnalisisE27$','$AnalisisE28$','$AnalisisE29$','$AnalisisE30$', " &
                            "'$AnalisisE31$','$AnalisisE32$','$AnalisisE33$','$AnalisisE34$','$AnalisisE35$','$AnalisisE36$','$AnalisisE37$','$AnalisisE38$','$AnalisisE39$','$AnalisisE40$', " &
                            "'$AnalisisE41$','$AnalisisE42$','$AnalisisE43$','$AnalisisE44$','$AnalisisE45$','$AnalisisE46$','$AnalisisE47$','$AnalisisE48$','$AnalisisE49$','$AnalisisE50$', " &
                            "'$AnalisisE51$','$AnalisisE52$','$AnalisisE53$','$AnalisisE54$','$AnalisisE55$','$AnalisisE56$','$AnalisisE57$','$AnalisisE58$','$AnalisisE59$','$AnalisisE60$', " &
                            "'$FechaAprueba$','$nroimprimir$','$telefono$','$fax$','$clasificacion$')"
#End Region

        ' Each Replace scans the whole string, including values already substituted. A value that
        ' contains the exact text of a later placeholder, dollar signs included, is rewritten by
        ' that later call. String.Replace is ordinal and case-sensitive, so a placeholder whose
        ' spelling or case differs from the template is left in the SQL as literal text.
        ' The "\@" markers become line breaks before any value is filled, so a "\@" inside a value stays.
        lsql = lsql.Replace("\@", vbCrLf)
        ' The first five calls fill the identifying columns. If Vb2Sql returns 01 for gEmpresa,
        ' the template text '$Empresa$' becomes '01': the surrounding quotes come from the
        ' template, not from Vb2Sql.
        lsql = lsql.Replace("$Empresa$", Vb2Sql(gEmpresa, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$TipoDocto$", Vb2Sql(gTipoDocto, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Correlativo$", Vb2Sql(gCorrelativo, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$CtaCte$", Vb2Sql(gCtaCte, FuncionesSQL.VB2SQLType.TipoString))
        ' CtaCte and Numero are written from their fields exactly as they stand, through the same
        ' TipoString path as the key columns above.
        lsql = lsql.Replace("$Numero$", Vb2Sql(gNumero, FuncionesSQL.VB2SQLType.TipoString))
        ' These columns use TipoFecha: Fecha, FechaVcto, FechaComprobante, FechaEstado,
        ' FechaModif, FechaUModif, FechaCierre and FechaAprueba. Hora goes through TipoString like
        ' the other columns.
        lsql = lsql.Replace("$Fecha$", Vb2Sql(gFecha, FuncionesSQL.VB2SQLType.TipoFecha))
        ' Proveedor and Cliente are separate columns filled from separate fields. Nothing here
        ' checks that only one of them is set, so both are written as they are.
        lsql = lsql.Replace("$Proveedor$", Vb2Sql(gProveedor, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Cliente$", Vb2Sql(gCliente, FuncionesSQL.VB2SQLType.TipoString))
        ' $Bodega$ is replaced before $Bodega2$ without harm. After "Bodega" the template holds
        ' "2", not "$", so the first pattern cannot match inside '$Bodega2$'. The same closing
        ' dollar keeps $Fecha$ away from $FechaVcto$, $Estado$ from $EstadoDir$ and $TipoCta$ from
        ' $TipoCtaCte$.
        lsql = lsql.Replace("$Bodega$", Vb2Sql(gBodega, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Bodega2$", Vb2Sql(gBodega2, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Local$", Vb2Sql(gLocal, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Comprador$", Vb2Sql(gComprador, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Vendedor$", Vb2Sql(gVendedor, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$CentroCosto$", Vb2Sql(gCentroCosto, FuncionesSQL.VB2SQLType.TipoString))
        ' Whatever text Vb2Sql produces for a TipoFecha value is placed inside the template's
        ' quotes like every other value. The date and string paths differ only in how Vb2Sql
        ' formats the field.
        lsql = lsql.Replace("$FechaVcto$", Vb2Sql(gFechaVcto, FuncionesSQL.VB2SQLType.TipoFecha))
        lsql = lsql.Replace("$ListaPrecio$", Vb2Sql(gListaPrecio, FuncionesSQL.VB2SQLType.TipoString))
        ' $Analisis$ cannot match any '$AnalisisE..$' placeholder, because the character after
        ' "Analisis" there is "E", not "$". That is why this call can run before all sixty
        ' AnalisisE replacements.
        lsql = lsql.Replace("$Analisis$", Vb2Sql(gAnalisis, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Zona$", Vb2Sql(gZona, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$TipoCta$", Vb2Sql(gTipoCta, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Moneda$", Vb2Sql(gMoneda, FuncionesSQL.VB2SQLType.TipoString))
        ' Paridad, like the amounts, factors, percentages and commissions further down, is passed
        ' as TipoString. Numeric-looking fields therefore reach the statement as quoted text from
        ' Vb2Sql's string path rather than as bare numbers.
        lsql = lsql.Replace("$Paridad$", Vb2Sql(gParidad, FuncionesSQL.VB2SQLType.TipoString))
        ' Columns with these same names in the documento table are what Referente, OTsReferentes
        ' and cotizacionesReferentes filter on, compared against another document's gTipoDocto and
        ' gCorrelativo.
        lsql = lsql.Replace("$RefTipoDocto$", Vb2Sql(gRefTipoDocto, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$RefCorrelativo$", Vb2Sql(gRefCorrelativo, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$ReferenciaExterna$", Vb2Sql(gReferenciaExterna, FuncionesSQL.VB2SQLType.TipoString))
        ' Neto, SubTotal and Total are taken as they stand from their fields. Nothing here
        ' recomputes them from oDetalle, so they must already be set when this method runs.
        ' '$Total$' cannot match inside '$SubTotal$' or '$TotalIngreso$', because the characters
        ' next to "Total" there are not dollar signs.
        lsql = lsql.Replace("$Neto$", Vb2Sql(gNeto, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$SubTotal$", Vb2Sql(gSubTotal, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Total$", Vb2Sql(gTotal, FuncionesSQL.VB2SQLType.TipoString))
        ' The Ingreso amounts are filled independently of Neto, SubTotal and Total. No relation
        ' between the two sets is enforced here.
        lsql = lsql.Replace("$NetoIngreso$", Vb2Sql(gNetoIngreso, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$SubTotalIngreso$", Vb2Sql(gSubTotalIngreso, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$TotalIngreso$", Vb2Sql(gTotalIngreso, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Centraliza$", Vb2Sql(gCentraliza, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Valoriza$", Vb2Sql(gValoriza, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Costeo$", Vb2Sql(gCosteo, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Aprobacion$", Vb2Sql(gAprobacion, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$TipoComprobante$", Vb2Sql(gTipoComprobante, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$NroComprobante$", Vb2Sql(gNroComprobante, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$FechaComprobante$", Vb2Sql(gFechaComprobante, FuncionesSQL.VB2SQLType.TipoFecha))
        lsql = lsql.Replace("$PeriodoLibro$", Vb2Sql(gPeriodoLibro, FuncionesSQL.VB2SQLType.TipoString))
        ' '$FactorMonto$' is replaced before '$FactorMontoProyectado$'. The second survives
        ' because its "Monto" is followed by "P", not "$".
        lsql = lsql.Replace("$FactorMonto$", Vb2Sql(gFactorMonto, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$FactorMontoProyectado$", Vb2Sql(gFactorMontoProyectado, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$TipoCtaCte$", Vb2Sql(gTipoCtaCte, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$IdCtaCte$", Vb2Sql(gIdCtaCte, FuncionesSQL.VB2SQLType.TipoString))
        ' Glosa and the four comment fields look like free text. They pass through Vb2Sql like any
        ' other value and then sit between the template's quotes, so whatever Vb2Sql returns for
        ' them decides what the statement contains.
        lsql = lsql.Replace("$Glosa$", Vb2Sql(gGlosa, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Comentario1$", Vb2Sql(gComentario1, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Comentario2$", Vb2Sql(gComentario2, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Comentario3$", Vb2Sql(gComentario3, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Comentario4$", Vb2Sql(gComentario4, FuncionesSQL.VB2SQLType.TipoString))
        ' Estado and FechaEstado are filled from their own fields. This method does not set
        ' FechaEstado when Estado changes, so the caller must set both.
        lsql = lsql.Replace("$Estado$", Vb2Sql(gEstado, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$FechaEstado$", Vb2Sql(gFechaEstado, FuncionesSQL.VB2SQLType.TipoFecha))
        lsql = lsql.Replace("$NroMensaje$", Vb2Sql(gNroMensaje, FuncionesSQL.VB2SQLType.TipoString))
        ' Vigencia is written as given. In the documento queries of the read methods, rows whose
        ' vigencia is 'A' are left out.
        lsql = lsql.Replace("$Vigencia$", Vb2Sql(gVigencia, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Emitido$", Vb2Sql(gEmitido, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$PorcentajeAsignado$", Vb2Sql(gPorcentajeAsignado, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Adjuntos$", Vb2Sql(gAdjuntos, FuncionesSQL.VB2SQLType.TipoString))
        ' In the address group, the column list spells direccion and comuna in lower case while
        ' the placeholders are '$Direccion$' and '$Comuna$'. Only the placeholder has to match its
        ' Replace call; the column names are SQL text that this method does not rewrite.
        lsql = lsql.Replace("$Direccion$", Vb2Sql(gDireccion, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Ciudad$", Vb2Sql(gCiudad, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Comuna$", Vb2Sql(gComuna, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$EstadoDir$", Vb2Sql(gEstadoDir, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Pais$", Vb2Sql(gPais, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Contacto$", Vb2Sql(gContacto, FuncionesSQL.VB2SQLType.TipoString))
        ' FechaModif and FechaUModif come from their own fields. Unlike the user columns, neither
        ' is taken from gUsuario or worked out by this method.
        lsql = lsql.Replace("$FechaModif$", Vb2Sql(gFechaModif, FuncionesSQL.VB2SQLType.TipoFecha))
        lsql = lsql.Replace("$FechaUModif$", Vb2Sql(gFechaUModif, FuncionesSQL.VB2SQLType.TipoFecha))
        ' UsuarioModif, UsuarioAprueba and usuariocierre are all filled from gUsuario, not from a
        ' per-column field. On insert all three therefore hold the same user.
        lsql = lsql.Replace("$UsuarioModif$", Vb2Sql(gUsuario, FuncionesSQL.VB2SQLType.TipoString))

        ' The three commission values are written as the fields hold them, with no calculation
        ' here.
        lsql = lsql.Replace("$ComisionCantidad$", Vb2Sql(gComisionCantidad, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$ComisionLPrecio$", Vb2Sql(gComisionLPrecio, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$ComisionMonto$", Vb2Sql(gComisionMonto, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Hora$", Vb2Sql(gHora, FuncionesSQL.VB2SQLType.TipoString))
        ' Caja, Pago, Donacion and IdApertura are plain pass-through values. Their placeholders
        ' are distinct enough that the order of these calls does not matter.
        lsql = lsql.Replace("$Caja$", Vb2Sql(gCaja, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Pago$", Vb2Sql(gPago, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$Donacion$", Vb2Sql(gDonacion, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$IdApertura$", Vb2Sql(gIdApertura, FuncionesSQL.VB2SQLType.TipoString))

        ' No sum or range check is made on the four PorcDr percentages, so any values the fields
        ' hold are written.
        lsql = lsql.Replace("$DrCondPago$", Vb2Sql(gDrCondPago, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$PorcDr1$", Vb2Sql(gPorcDr1, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$PorcDr2$", Vb2Sql(gPorcDr2, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$PorcDr3$", Vb2Sql(gPorcDr3, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$PorcDr4$", Vb2Sql(gPorcDr4, FuncionesSQL.VB2SQLType.TipoString))
        ' '$Multipagina$' is the last of the run that follows the column list in order. The next
        ' call jumps to ParidadAdic, which the template places after ParidadBimoneda.
        lsql = lsql.Replace("$Multipagina$", Vb2Sql(gMultipagina, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$ParidadAdic$", Vb2Sql(gParidadAdic, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$NetoBimoneda$", Vb2Sql(gNetoBimoneda, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$SubtotalBimoneda$", Vb2Sql(gSubtotalBimoneda, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$TotalBimoneda$", Vb2Sql(gTotalBimoneda, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$ParidadBimoneda$", Vb2Sql(gParidadBimoneda, FuncionesSQL.VB2SQLType.TipoString))
        ' $AnalisisE1$ runs before $AnalisisE10$ to $AnalisisE19$ without touching them. In
        ' '$AnalisisE10$' the character after "E1" is "0", while the pattern needs "$" there. The
        ' same holds for E2 against E20 to E29, and so on up to E6 against E60.
        lsql = lsql.Replace("$AnalisisE1$", Vb2Sql(gAnalisisE1, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE2$", Vb2Sql(gAnalisisE2, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE3$", Vb2Sql(gAnalisisE3, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE4$", Vb2Sql(gAnalisisE4, FuncionesSQL.VB2SQLType.TipoString))
        ' This placeholder sits between $AnalisisE4$ and $AnalisisE5$ in both the column list and
        ' the value list. Its position therefore lines up even though it breaks the numbered run.
        lsql = lsql.Replace("$UsuarioAprueba$", Vb2Sql(gUsuario, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE5$", Vb2Sql(gAnalisisE5, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE6$", Vb2Sql(gAnalisisE6, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE7$", Vb2Sql(gAnalisisE7, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE8$", Vb2Sql(gAnalisisE8, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE9$", Vb2Sql(gAnalisisE9, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE10$", Vb2Sql(gAnalisisE10, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE11$", Vb2Sql(gAnalisisE11, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE12$", Vb2Sql(gAnalisisE12, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE13$", Vb2Sql(gAnalisisE13, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE14$", Vb2Sql(gAnalisisE14, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE15$", Vb2Sql(gAnalisisE15, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE16$", Vb2Sql(gAnalisisE16, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE17$", Vb2Sql(gAnalisisE17, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE18$", Vb2Sql(gAnalisisE18, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE19$", Vb2Sql(gAnalisisE19, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE20$", Vb2Sql(gAnalisisE20, FuncionesSQL.VB2SQLType.TipoString))

        ' AnalisisE21 to AnalisisE60 come after IdFolioSucursal, SUPER_DR, usuariocierre and
        ' FechaCierre in the template, yet they are filled straight after E20. What matters is the
        ' placeholder's position in the template, not the order of the calls.
        lsql = lsql.Replace("$AnalisisE21$", Vb2Sql(gAnalisisE21, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE22$", Vb2Sql(gAnalisisE22, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE23$", Vb2Sql(gAnalisisE23, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE24$", Vb2Sql(gAnalisisE24, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE25$", Vb2Sql(gAnalisisE25, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE26$", Vb2Sql(gAnalisisE26, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE27$", Vb2Sql(gAnalisisE27, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE28$", Vb2Sql(gAnalisisE28, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE29$", Vb2Sql(gAnalisisE29, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE30$", Vb2Sql(gAnalisisE30, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE31$", Vb2Sql(gAnalisisE31, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE32$", Vb2Sql(gAnalisisE32, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE33$", Vb2Sql(gAnalisisE33, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE34$", Vb2Sql(gAnalisisE34, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE35$", Vb2Sql(gAnalisisE35, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE36$", Vb2Sql(gAnalisisE36, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE37$", Vb2Sql(gAnalisisE37, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE38$", Vb2Sql(gAnalisisE38, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE39$", Vb2Sql(gAnalisisE39, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE40$", Vb2Sql(gAnalisisE40, FuncionesSQL.VB2SQLType.TipoString))

        ' Together with the calls above, each of AnalisisE1 through AnalisisE60 has exactly one
        ' Replace call, each fed from the field with the same number.
        lsql = lsql.Replace("$AnalisisE41$", Vb2Sql(gAnalisisE41, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE42$", Vb2Sql(gAnalisisE42, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE43$", Vb2Sql(gAnalisisE43, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE44$", Vb2Sql(gAnalisisE44, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE45$", Vb2Sql(gAnalisisE45, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE46$", Vb2Sql(gAnalisisE46, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE47$", Vb2Sql(gAnalisisE47, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE48$", Vb2Sql(gAnalisisE48, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE49$", Vb2Sql(gAnalisisE49, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE50$", Vb2Sql(gAnalisisE50, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE51$", Vb2Sql(gAnalisisE51, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE52$", Vb2Sql(gAnalisisE52, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE53$", Vb2Sql(gAnalisisE53, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE54$", Vb2Sql(gAnalisisE54, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE55$", Vb2Sql(gAnalisisE55, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE56$", Vb2Sql(gAnalisisE56, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE57$", Vb2Sql(gAnalisisE57, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE58$", Vb2Sql(gAnalisisE58, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE59$", Vb2Sql(gAnalisisE59, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$AnalisisE60$", Vb2Sql(gAnalisisE60, FuncionesSQL.VB2SQLType.TipoString))
        ' IdFolioSucursal sits among the AnalisisE columns in the list but is filled here. Any
        ' placeholder without a Replace call stays in the SQL as literal text.
        lsql = lsql.Replace("$IdFolioSucursal$", Vb2Sql(gIdFolioSucursal, FuncionesSQL.VB2SQLType.TipoString))

        ' The placeholder is upper case with an underscore and must be written exactly so in this
        ' call. The field's case does not matter, because Visual Basic identifiers are
        ' case-insensitive.
        lsql = lsql.Replace("$SUPER_DR$", Vb2Sql(gSuper_DR, FuncionesSQL.VB2SQLType.TipoString))
        ' This takes the same gUsuario value as UsuarioModif and UsuarioAprueba.
        lsql = lsql.Replace("$usuariocierre$", Vb2Sql(gUsuario, FuncionesSQL.VB2SQLType.TipoString))
        ' FechaCierre is a TipoFecha value from its own field, while the user column beside it in
        ' the list takes gUsuario. The closing date and the closing user therefore come from
        ' different sources.
        lsql = lsql.Replace("$FechaCierre$", Vb2Sql(gFechaCierre, FuncionesSQL.VB2SQLType.TipoFecha))
        ' FechaAprueba sits after AnalisisE60 in both lists, at the start of the final group of
        ' five placeholders.
        lsql = lsql.Replace("$FechaAprueba$", Vb2Sql(gFechaAprueba, FuncionesSQL.VB2SQLType.TipoFecha))
        ' The last four placeholders are lower case in the template, so these calls must keep that
        ' case. For example, a call for '$NroImprimir$' would not match the template's
        ' '$nroimprimir$'.
        lsql = lsql.Replace("$nroimprimir$", Vb2Sql(gNroImprimir, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$telefono$", Vb2Sql(gTelefono, FuncionesSQL.VB2SQLType.TipoString))
        lsql = lsql.Replace("$fax$", Vb2Sql(gFax, FuncionesSQL.VB2SQLType.TipoString))
        ' After this call, every placeholder written in the template has had a Replace call with
        ' the same spelling and case.
        lsql = lsql.Replace("$clasificacion$", Vb2Sql(gClasificacion, FuncionesSQL.VB2SQLType.TipoString))



        ' The gSave_ copies are taken only after the SQL text has been built, and this method
        ' never runs the statement. The snapshot therefore reflects the values sent, not
        ' confirmation that the row was stored. Empresa, TipoDocto, Correlativo, CtaCte, Numero,
        ' IdFolioSucursal, SUPER_DR, usuariocierre, FechaCierre and FechaAprueba get no gSave_
        ' copy here.
        gSave_Fecha = gFecha
        ' This method assigns no g field between the Replace calls and here, so each gSave_ field
        ' receives the same field value that was passed to Vb2Sql above. A second call to
        ' GetSqlInsert overwrites the whole snapshot with whatever the fields hold then.
        gSave_Proveedor = gProveedor
        gSave_Cliente = gCliente
        gSave_Bodega = gBodega
        gSave_Bodega2 = gBodega2
        gSave_Local = gLocal
        gSave_Comprador = gComprador
        gSave_Vendedor = gVendedor
        gSave_CentroCosto = gCentroCosto
        gSave_FechaVcto = gFechaVcto
        gSave_ListaPrecio = gListaPrecio
        gSave_Analisis = gAnalisis
        gSave_Zona = gZona
        gSave_TipoCta = gTipoCta
        gSave_Moneda = gMoneda
        gSave_Paridad = gParidad
        gSave_RefTipoDocto = gRefTipoDocto
        gSave_RefCorrelativo = gRefCorrelativo
        gSave_ReferenciaExterna = gReferenciaExterna
        ' The amount snapshots record the totals exactly as written above, including any values
        ' the caller never recalculated.
        gSave_Neto = gNeto
        gSave_SubTotal = gSubTotal
        gSave_Total = gTotal
        gSave_NetoIngreso = gNetoIngreso
        gSave_SubTotalIngreso = gSubTotalIngreso
        gSave_TotalIngreso = gTotalIngreso
        gSave_Centraliza = gCentraliza
        gSave_Valoriza = gValoriza
        gSave_Costeo = gCosteo
        ' gSave_Aprobacion follows the Costeo snapshot in the same order as the Replace calls.
        ' Each line is an independent assignment, so reordering them changes nothing.
        gSave_Aprobacion = gAprobacion
        gSave_TipoComprobante = gTipoComprobante
        gSave_NroComprobante = gNroComprobante
        gSave_FechaComprobante = gFechaComprobante
        gSave_PeriodoLibro = gPeriodoLibro
        gSave_FactorMonto = gFactorMonto
        gSave_FactorMontoProyectado = gFactorMontoProyectado
        gSave_TipoCtaCte = gTipoCtaCte
        gSave_IdCtaCte = gIdCtaCte
        ' Glosa and the four comment snapshots take the raw field values, not the text Vb2Sql
        ' produced for the statement.
        gSave_Glosa = gGlosa
        gSave_Comentario1 = gComentario1
        gSave_Comentario2 = gComentario2
        gSave_Comentario3 = gComentario3
        gSave_Comentario4 = gComentario4
        gSave_Estado = gEstado
        gSave_FechaEstado = gFechaEstado
        gSave_NroMensaje = gNroMensaje
        ' gSave_Vigencia records the vigencia sent with this insert.
        gSave_Vigencia = gVigencia
        gSave_Emitido = gEmitido
        gSave_PorcentajeAsignado = gPorcentajeAsignado
        gSave_Adjuntos = gAdjuntos
        gSave_Direccion = gDireccion
        gSave_Ciudad = gCiudad
        gSave_Comuna = gComuna
        gSave_EstadoDir = gEstadoDir
        gSave_Pais = gPais
        gSave_Contacto = gContacto
        ' gSave_FechaModif and gSave_FechaUModif hold the field values themselves, not the
        ' formatted text Vb2Sql produced for the TipoFecha columns.
        gSave_FechaModif = gFechaModif
        gSave_FechaUModif = gFechaUModif
        ' The snapshot records gUsuario here, matching the value written to UsuarioModif above
        ' rather than any earlier stored user.
        gSave_UsuarioModif = gUsuario
        ' The commission snapshots, like the others, are plain assignments with no conversion
        ' written in this method.
        gSave_ComisionCantidad = gComisionCantidad
        gSave_ComisionLPrecio = gComisionLPrecio
        gSave_ComisionMonto = gComisionMonto
        gSave_Hora = gHora
        gSave_Caja = gCaja
        gSave_Pago = gPago
        gSave_Donacion = gDonacion
        gSave_IdApertura = gIdApertura
        ' The discount group is snapshotted in the same order as its Replace calls.
        gSave_DrCondPago = gDrCondPago
        gSave_PorcDr1 = gPorcDr1
        gSave_PorcDr2 = gPorcDr2
        gSave_PorcDr3 = gPorcDr3
        gSave_PorcDr4 = gPorcDr4
        gSave_Multipagina = gMultipagina
        ' The snapshot follows the Replace order, with ParidadAdic before NetoBimoneda, rather
        ' than the column list. Since each line stands alone, the order has no effect.
        gSave_ParidadAdic = gParidadAdic
        gSave_NetoBimoneda = gNetoBimoneda
        gSave_SubtotalBimoneda = gSubtotalBimoneda
        gSave_TotalBimoneda = gTotalBimoneda
        gSave_ParidadBimoneda = gParidadBimoneda
        ' The AnalisisE snapshots run from E1 to E60, with gSave_UsuarioAprueba placed between E4
        ' and E5 as in the lists above.
        gSave_AnalisisE1 = gAnalisisE1
        gSave_AnalisisE2 = gAnalisisE2
        gSave_AnalisisE3 = gAnalisisE3
        gSave_AnalisisE4 = gAnalisisE4
        ' The snapshot records gUsuario here, matching what was written to UsuarioAprueba.
        gSave_UsuarioAprueba = gUsuario
        gSave_AnalisisE5 = gAnalisisE5
        gSave_AnalisisE6 = gAnalisisE6
        gSave_AnalisisE7 = gAnalisisE7
        gSave_AnalisisE8 = gAnalisisE8
        gSave_AnalisisE9 = gAnalisisE9
        gSave_AnalisisE10 = gAnalisisE10
        gSave_AnalisisE11 = gAnalisisE11
        gSave_AnalisisE12 = gAnalisisE12
        gSave_AnalisisE13 = gAnalisisE13
        gSave_AnalisisE14 = gAnalisisE14
        gSave_AnalisisE15 = gAnalisisE15
        gSave_AnalisisE16 = gAnalisisE16
        gSave_AnalisisE17 = gAnalisisE17
        gSave_AnalisisE18 = gAnalisisE18
        gSave_AnalisisE19 = gAnalisisE19
        gSave_AnalisisE20 = gAnalisisE20
        gSave_AnalisisE21 = gAnalisisE21
        gSave_AnalisisE22 = gAnalisisE22
        gSave_AnalisisE23 = gAnalisisE23
        gSave_AnalisisE24 = gAnalisisE24
        gSave_AnalisisE25 = gAnalisisE25
        gSave_AnalisisE26 = gAnalisisE26
        gSave_AnalisisE27 = gAnalisisE27
        gSave_AnalisisE28 = gAnalisisE28
        gSave_AnalisisE29 = gAnalisisE29
        gSave_AnalisisE30 = gAnalisisE30
        ' The E21 to E60 snapshots follow on directly from E20 here. The interleaved columns of
        ' the insert have no copy in between.
        gSave_AnalisisE31 = gAnalisisE31
        gSave_AnalisisE32 = gAnalisisE32
        gSave_AnalisisE33 = gAnalisisE33
        gSave_AnalisisE34 = gAnalisisE34
        gSave_AnalisisE35 = gAnalisisE35
        gSave_AnalisisE36 = gAnalisisE36
        gSave_AnalisisE37 = gAnalisisE37
        gSave_AnalisisE38 = gAnalisisE38
        gSave_AnalisisE39 = gAnalisisE39
        gSave_AnalisisE40 = gAnalisisE40
        gSave_AnalisisE41 = gAnalisisE41
        gSave_AnalisisE42 = gAnalisisE42
        gSave_AnalisisE43 = gAnalisisE43
        gSave_AnalisisE44 = gAnalisisE44
        gSave_AnalisisE45 = gAnalisisE45
        gSave_AnalisisE46 = gAnalisisE46
        gSave_AnalisisE47 = gAnalisisE47
        gSave_AnalisisE48 = gAnalisisE48
        gSave_AnalisisE49 = gAnalisisE49
        gSave_AnalisisE50 = gAnalisisE50
        gSave_AnalisisE51 = gAnalisisE51
        gSave_AnalisisE52 = gAnalisisE52
        gSave_AnalisisE53 = gAnalisisE53
        gSave_AnalisisE54 = gAnalisisE54
        gSave_AnalisisE55 = gAnalisisE55
        gSave_AnalisisE56 = gAnalisisE56
        gSave_AnalisisE57 = gAnalisisE57
        gSave_AnalisisE58 = gAnalisisE58
        gSave_AnalisisE59 = gAnalisisE59
        gSave_AnalisisE60 = gAnalisisE60
        ' gSave_NroImprimir and the three after it use mixed-case Visual Basic names while their
        ' placeholders are lower case. Case matters only for the placeholder strings, not for
        ' these identifiers.
        gSave_NroImprimir = gNroImprimir
        gSave_Telefono = gTelefono
        gSave_Fax = gFax
        ' Clasificacion is the last field both written and snapshotted. A new column that should
        ' be tracked needs its own gSave_ line added here as well, because the snapshot is not
        ' derived from the column list.
        gSave_Clasificacion = gClasificacion


        ' Only the text is returned. Running it, and deciding what to do if it fails, is left to
        ' the caller.
        Return lsql

    End Function

End Class
