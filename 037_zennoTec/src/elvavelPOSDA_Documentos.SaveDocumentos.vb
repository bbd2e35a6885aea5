Option Compare Text

Imports System.Data.SqlClient
Imports ElvavelGeneral
Imports flexcompensacion.FuncGeneral

Partial Public Class elvavelPOSDA_Documentos
    ''' <summary>
    ''' Builds one INSERT or UPDATE on table DOCUMENTO for the document header by filling $Name$
    ''' placeholders in a SQL template. Inherited analysis files are copied before the statement
    ''' runs, and the statement runs on Documento.ConexionGL with the class-level Trans.
    ''' DoctoRequiereAprobacion only decides whether the current user and date are stamped as
    ''' approver. Returns ReturnOk, or ReturnErr when the statement or an attachment copy fails.
    ''' </summary>
    Public Function SaveDocumentos(ByRef MsgErr As String, ByVal DoctoRequiereAprobacion As Boolean) As Char
        ' cmd is the command wrapper that carries the finished text in tSql and runs it through
        ' ExecuteSql, and dr only receives that call's reader. sqlstr collects the template and
        ' every substitution, while Sql2 holds the VALUES half of the INSERT until it is appended
        ' to the column list.
        Dim cmd As New welreLix.VSQL, dr As SqlDataReader, Connection As SqlConnection
        Dim sqlstr As String, Sql2 As String, Tabla As String
        Dim sql As New System.Text.StringBuilder
        ' Both the connection and Trans come from outside this method. The header write therefore
        ' joins whatever transaction the caller opened in Trans, and committing or rolling back
        ' this statement, together with anything done earlier on that transaction, stays with the
        ' caller.
        Connection = Documento.ConexionGL
        ' cmd is bound to the connection and transaction once, up front. Everything after this
        ' only builds the text it will run.
        cmd.Open(Connection, Trans)
        ' No parameters are added afterwards, because every value goes into the statement as text
        ' through the placeholders. The command therefore runs with an empty parameter list.
        cmd.ClearParameter()
        ' The builder is emptied so that after the single append near the end it holds exactly the
        ' finished statement and nothing else.
        sql.Remove(0, sql.Length)
        ' Tabla is the only value for $TABLA$, which each template uses once as the target table
        ' of the UPDATE or the INSERT.
        Tabla = "DOCUMENTO"
        ' An existing document is updated by its key (Empresa, TipoDocto, Correlativo), which the
        ' UPDATE never changes; a new document is inserted with that key. Both statements set Hora
        ' from the server clock with style 108, for example "14:05:09".
        If Documento.BNuevo = False Then
            ' This is the template for an existing document, and it continues with the analysis
            ' slots in the next concatenation. String and date values sit between single quotes,
            ' numeric ones stand bare, so each Vb2Sql call below must render text that fits its
            ' slot. FechaModif, FechaUModif and super_dr do not appear here. UsuarioCierre and
            ' fechaCierre carry bare placeholders so the close block can put either a value or the
            ' column's own name there.
            sqlstr = "UPDATE $TABLA$ SET CtaCte='$CtaCte$', Numero='$Numero$', Fecha='$Fecha$', IdCtaCte='$IdCtaCte$', Proveedor='$Proveedor$', Cliente='$Cliente$', Bodega='$Bodega$', Bodega2='$Bodega2$', Local='$Local$', Comprador='$Comprador$', Vendedor='$Vendedor$', CentroCosto='$CentroCosto$', FechaVcto='$FechaVcto$', ListaPrecio='$ListaPrecio$', Analisis='$Analisis$', Zona='$Zona$', TipoCta='$TipoCta$', Moneda='$Moneda$', Paridad=$Paridad$, RefTipoDocto='$RefTipoDocto$', RefCorrelativo=$RefCorrelativo$, ReferenciaExterna='$ReferenciaExterna$', Neto=$Neto$, SubTotal=$SubTotal$, Total=$Total$, NetoIngreso=$NetoIngreso$, SubTotalIngreso=$SubTotalIngreso$, TotalIngreso=$TotalIngreso$, Centraliza='$Centraliza$', Valoriza='$Valoriza$', Costeo='$Costeo$', Aprobacion='$Aprobacion$', TipoComprobante='$TipoComprobante$', NroComprobante=$NroComprobante$, FechaComprobante='$FechaComprobante$', PeriodoLibro=$PeriodoLibro$, FactorMonto=$FactorMonto$, FactorMontoProyectado=$FactorMontoProyectado$, TipoCtaCte='$TipoCtaCte$', Glosa='$Glosa$', Comentario1='$Comentario1$', Comentario2='$Comentario2$', Comentario3='$Comentario3$', Comentario4='$Comentario4$', Estado='$Estado$', FechaEstado='$FechaEstado$', NroMensaje=$NroMensaje$,  IdFolioSucursal='$IdFolioSucursal$', Vigencia='$Vigencia$', Emitido='$Emitido$', PorcentajeAsignado=$PorcentajeAsignado$, Adjuntos='$Adjuntos$', Direccion='$Direccion$', Ciudad='$Ciudad$', Comuna='$Comuna$', EstadoDir='$EstadoDir$', Pais='$Pais$', Contacto='$Contacto$', Caja = '$Caja$', Hora = convert(varchar,getdate(),108), Donacion = $Donacion$, Pago = $Pago$, IdApertura = $IdApertura$, DrCondPago = $DrCondPago$, PorcDr1 = $PorcDr1$, PorcDr2 = $PorcDr2$, PorcDr3 = $PorcDr3$, PorcDr4 = $PorcDr4$, NetoBimoneda = $NetoBimoneda$ , SubTotalBimoneda = $SubTotalBimoneda$, TotalBimoneda = $TotalBimoneda$, ParidadBimoneda = $ParidadBimoneda$, ParidadAdic = $ParidadAdic$, "
            'ExisteAnalisis
            sqlstr = sqlstr & "AnalisisE1='$Analisis1$', AnalisisE2='$Analisis2$', AnalisisE3='$Analisis3$', AnalisisE4='$Analisis4$', AnalisisE5='$Analisis5$', AnalisisE6='$Analisis6$', AnalisisE7='$Analisis7$', AnalisisE8='$Analisis8$', AnalisisE9='$Analisis9$', AnalisisE10='$Analisis10$', AnalisisE11='$Analisis11$', AnalisisE12='$Analisis12$', AnalisisE13='$Analisis13$', AnalisisE14='$Analisis14$', AnalisisE15='$Analisis15$', AnalisisE16='$Analisis16$', AnalisisE17='$Analisis17$', AnalisisE18='$Analisis18$', AnalisisE19='$Analisis19$', AnalisisE20='$Analisis20$', AnalisisE21='$Analisis21$', AnalisisE22='$Analisis22$', AnalisisE23='$Analisis23$', AnalisisE24='$Analisis24$', AnalisisE25='$Analisis25$', AnalisisE26='$Analisis26$', AnalisisE27='$Analisis27$', AnalisisE28='$Analisis28$', AnalisisE29='$Analisis29$', AnalisisE30='$Analisis30$', AnalisisEJSON1='$AnalisisEJSON1$', AnalisisE31='$Analisis31$', AnalisisE32='$Analisis32$', AnalisisE33='$Analisis33$', AnalisisE34='$Analisis34$', AnalisisE35='$Analisis35$', AnalisisE36='$Analisis36$', AnalisisE37='$Analisis37$', AnalisisE38='$Analisis38$', AnalisisE39='$Analisis39$', AnalisisE40='$Analisis40$', AnalisisE41='$Analisis41$', AnalisisE42='$Analisis42$', AnalisisE43='$Analisis43$', AnalisisE44='$Analisis44$', AnalisisE45='$Analisis45$', AnalisisE46='$Analisis46$', AnalisisE47='$Analisis47$', AnalisisE48='$Analisis48$', AnalisisE49='$Analisis49$', AnalisisE50='$Analisis50$', AnalisisE51='$Analisis51$', AnalisisE52='$Analisis52$', AnalisisE53='$Analisis53$', AnalisisE54='$Analisis54$', AnalisisE55='$Analisis55$', AnalisisE56='$Analisis56$', AnalisisE57='$Analisis57$', AnalisisE58='$Analisis58$', AnalisisE59='$Analisis59$', AnalisisE60='$Analisis60$', UsuarioAprueba='$UsuarioAprueba$' , FechaAprueba=$FechaAprueba$ ,UsuarioModif ='$UsuarioModif$' , UsuarioCierre= $usuarioCierre$, fechaCierre= $fechaCierre$, Clasificacion= '$Clasificacion$' WHERE Empresa = '$Empresa$' and TipoDocto = '$TipoDocto$' and Correlativo = $Correlativo$ "
        Else
            ' The INSERT column list ends with two markers, $UsuariofechacierreI$ and $FieldPos$,
            ' that expand into extra columns later. Each has a partner in Sql2,
            ' $UsuariofechacierreI2$ and $ValuePos$, at the same position. Values are matched to
            ' columns by position only, so any column added here needs its value at the same index
            ' in Sql2.
            sqlstr = "INSERT INTO $TABLA$ ( Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, IdCtaCte, Proveedor, Cliente, Bodega, Bodega2, Local, Comprador, Vendedor, CentroCosto, FechaVcto, ListaPrecio, Analisis, Zona, TipoCta, Moneda, Paridad, RefTipoDocto, RefCorrelativo, ReferenciaExterna, Neto, SubTotal, Total, NetoIngreso, SubTotalIngreso, TotalIngreso, Centraliza, Valoriza, Costeo, Aprobacion, TipoComprobante, NroComprobante, FechaComprobante, PeriodoLibro, FactorMonto, FactorMontoProyectado, TipoCtaCte, Glosa, Comentario1, Comentario2, Comentario3, Comentario4, Estado, FechaEstado, NroMensaje,  IdFolioSucursal,Vigencia, Emitido, PorcentajeAsignado, Adjuntos, Direccion, Ciudad, Comuna, EstadoDir, Pais, Contacto, FechaModif, FechaUModif, UsuarioModif , Hora, DrCondPago, PorcDr1, PorcDr2, PorcDr3, PorcDr4, NetoBimoneda, SubTotalBimoneda, TotalBimoneda, ParidadBimoneda, ParidadAdic,  AnalisisE1, AnalisisE2, AnalisisE3, AnalisisE4 ,AnalisisE5, AnalisisE6, AnalisisE7, AnalisisE8, AnalisisE9, AnalisisE10,  AnalisisE11 , AnalisisE12 , AnalisisE13, AnalisisE14, AnalisisE15, AnalisisE16, AnalisisE17, AnalisisE18, AnalisisE19, AnalisisE20,  AnalisisE21 , AnalisisE22 , AnalisisE23, AnalisisE24, AnalisisE25, AnalisisE26, AnalisisE27, AnalisisE28, AnalisisE29, AnalisisE30,  AnalisisEJSON1,  AnalisisE31, AnalisisE32, AnalisisE33, AnalisisE34 ,AnalisisE35, AnalisisE36, AnalisisE37, AnalisisE38, AnalisisE39, AnalisisE40,  AnalisisE41, AnalisisE42, AnalisisE43, AnalisisE44 ,AnalisisE45, AnalisisE46, AnalisisE47, AnalisisE48, AnalisisE49, AnalisisE50,  AnalisisE51, AnalisisE52, AnalisisE53, AnalisisE54 ,AnalisisE55, AnalisisE56, AnalisisE57, AnalisisE58, AnalisisE59, AnalisisE60,  super_dr,  UsuarioAprueba, Clasificacion, FechaAprueba $UsuariofechacierreI$ $FieldPos$ ) "
            ' Positions line up with the column list. AnalisisEJSON1 sits between slot 30 and slot
            ' 31 in both lists, and super_dr pairs with $UsuarioSuper$. '$FechaModif$' appears
            ' twice, so one replacement fills both FechaModif and FechaUModif. $FechaAprueba$ is
            ' unquoted here, matching how it is filled near the end.
            Sql2 = "VALUES ( '$Empresa$', '$TipoDocto$', '$CtaCte$', '$Numero$', $Correlativo$, '$Fecha$', '$IdCtaCte$', '$Proveedor$', '$Cliente$', '$Bodega$', '$Bodega2$', '$Local$', '$Comprador$', '$Vendedor$', '$CentroCosto$', '$FechaVcto$', '$ListaPrecio$', '$Analisis$', '$Zona$', '$TipoCta$', '$Moneda$', $Paridad$, '$RefTipoDocto$', $RefCorrelativo$, '$ReferenciaExterna$', $Neto$, $SubTotal$, $Total$, $NetoIngreso$, $SubTotalIngreso$, $TotalIngreso$, '$Centraliza$', '$Valoriza$', '$Costeo$',  '$Aprobacion$', '$TipoComprobante$', $NroComprobante$, '$FechaComprobante$', $PeriodoLibro$, $FactorMonto$, $FactorMontoProyectado$, '$TipoCtaCte$', '$Glosa$', '$Comentario1$', '$Comentario2$', '$Comentario3$', '$Comentario4$', '$Estado$', '$FechaEstado$', $NroMensaje$, '$IdFolioSucursal$', '$Vigencia$', '$Emitido$', $PorcentajeAsignado$, '$Adjuntos$', '$Direccion$', '$Ciudad$', '$Comuna$', '$EstadoDir$', '$Pais$', '$Contacto$', '$FechaModif$', '$FechaModif$', '$UsuarioModif$',  Convert(Varchar,Getdate(),108), $DrCondPago$, $PorcDr1$, $PorcDr2$, $PorcDr3$, $PorcDr4$,  $NetoBimoneda$, $SubTotalBimoneda$, $TotalBimoneda$, $ParidadBimoneda$, $ParidadAdic$, '$Analisis1$', '$Analisis2$', '$Analisis3$', '$Analisis4$', '$Analisis5$', '$Analisis6$', '$Analisis7$', '$Analisis8$','$Analisis9$', '$Analisis10$', '$Analisis11$','$Analisis12$','$Analisis13$', '$Analisis14$', '$Analisis15$', '$Analisis16$', '$Analisis17$', '$Analisis18$','$Analisis19$', '$Analisis20$', '$Analisis21$', '$Analisis22$', '$Analisis23$', '$Analisis24$', '$Analisis25$', '$Analisis26$', '$Analisis27$', '$Analisis28$','$Analisis29$', '$Analisis30$', '$AnalisisEJSON1$', '$Analisis31$', '$Analisis32$', '$Analisis33$', '$Analisis34$', '$Analisis35$', '$Analisis36$', '$Analisis37$', '$Analisis38$','$Analisis39$', '$Analisis40$', '$Analisis41$', '$Analisis42$', '$Analisis43$', '$Analisis44$', '$Analisis45$', '$Analisis46$', '$Analisis47$', '$Analisis48$','$Analisis49$', '$Analisis50$', '$Analisis51$', '$Analisis52$', '$Analisis53$', '$Analisis54$', '$Analisis55$', '$Analisis56$', '$Analisis57$', '$Analisis58$','$Analisis59$', '$Analisis60$', '$UsuarioSuper$', '$UsuarioAprueba$','$Clasificacion$', $FechaAprueba$ $UsuariofechacierreI2$ $ValuePos$ )"
            ' The column list ends with ") " and Sql2 starts with "VALUES", so plain concatenation
            ' yields a complete INSERT ... VALUES (...) text.
            sqlstr += Sql2

        End If
        ' Every placeholder is filled with Replace. Under Option Compare Text, Replace in this
        ' file ignores case, so keys like "$ANALISIS1$" or "$fechacierre$" still match
        ' "$Analisis1$" and "$fechaCierre$" in the templates. Each key keeps both dollar signs so
        ' it never matches inside a longer key. For example, "$Total$" leaves "$SubTotal$" and
        ' "$TotalIngreso$" alone, and "$ANALISIS1$" leaves "$Analisis10$" alone.
        sqlstr = Replace(sqlstr, "$TABLA$", Tabla)
        ' In the INSERT, Empresa, TipoDocto and Correlativo are the first, second and fifth
        ' columns. In the UPDATE they appear only in the WHERE clause.
        sqlstr = Replace(sqlstr, "$Empresa$", Vb2Sql(Documento.Empresa, vbString))
        ' TipoDocto is used twice: here as part of the key, and unchanged as the target document
        ' type passed to every attachment copy in slots 1 to 30.
        sqlstr = Replace(sqlstr, "$TipoDocto$", Vb2Sql(Documento.TipoDocto, vbString))
        ' Correlativo is rendered as a double and placed bare, both in the VALUES list and in
        ' "Correlativo = $Correlativo$" of the WHERE clause. It is also passed to each attachment
        ' copy as this document's correlative.
        sqlstr = Replace(sqlstr, "$Correlativo$", Vb2Sql(Documento.Correlativo, vbDouble))
        ' $CtaCte$ does not touch $IdCtaCte$ or $TipoCtaCte$, because in those keys the character
        ' before "CtaCte" is a letter, not a dollar sign. Their replacements further on still find
        ' their placeholders intact.
        sqlstr = Replace(sqlstr, "$CtaCte$", Vb2Sql(Documento.ctacte, vbString))
        sqlstr = Replace(sqlstr, "$Numero$", Vb2Sql(Documento.Numero, vbString))
        ' Dates are rendered with vbDate and land inside the template's quotes. Fecha, FechaVcto,
        ' FechaComprobante and FechaEstado all follow this pattern, unlike FechaAprueba and
        ' FechaModif further down, which are placed without template quotes.
        sqlstr = Replace(sqlstr, "$Fecha$", Vb2Sql(Documento.Fecha, vbDate))
        sqlstr = Replace(sqlstr, "$Proveedor$", Vb2Sql(Documento.Proveedor, vbString))
        sqlstr = Replace(sqlstr, "$IdCtaCte$", Vb2Sql(Documento.IdCtacte, vbString))
        sqlstr = Replace(sqlstr, "$Cliente$", Vb2Sql(Documento.Cliente, vbString))
        sqlstr = Replace(sqlstr, "$Bodega$", Vb2Sql(Documento.Bodega, vbString))
        ' Bodega2, NroMensaje and IdFolioSucursal get fixed values (empty, 0, empty) rather than
        ' Documento fields. An UPDATE therefore overwrites whatever those columns held.
        sqlstr = Replace(sqlstr, "$Bodega2$", Vb2Sql("", vbString))
        ' The Local column is fed from Documento.CodLocal. Because the column and field names
        ' differ, a search by column name alone will not find where this value comes from.
        sqlstr = Replace(sqlstr, "$Local$", Vb2Sql(Documento.CodLocal, vbString))
        ' Comprador and Vendedor are both written on every save, each as Documento holds it, in
        ' the INSERT as well as the UPDATE.
        sqlstr = Replace(sqlstr, "$Comprador$", Vb2Sql(Documento.Comprador, vbString))
        sqlstr = Replace(sqlstr, "$Vendedor$", Vb2Sql(Documento.Vendedor, vbString))
        sqlstr = Replace(sqlstr, "$CentroCosto$", Vb2Sql(Documento.CentroCosto, vbString))
        sqlstr = Replace(sqlstr, "$FechaVcto$", Vb2Sql(Documento.FechaVcto, vbDate))
        sqlstr = Replace(sqlstr, "$ListaPrecio$", Vb2Sql(Documento.ListaPrecio, vbString))
        ' $Analisis$ is filled before the numbered slots. Its closing dollar sign keeps it from
        ' matching $Analisis1$ to $Analisis60$ or $AnalisisEJSON1$.
        sqlstr = Replace(sqlstr, "$Analisis$", Vb2Sql(Documento.Analisis, vbString))

        'ACA ENTRAMOS A MODIFICAR LO PRIMERO PARA (EXISTE ANALISIS MANUAL) 

        'ACA ENTRAMOS A MODIFICAR LO PRIMERO PARA (EXISTE ANALISIS MANUAL) 
        If GetTextElement(Documento.BAnalisis1, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis1, "Archivo") = Documento.Analisis1 Then
            ' A failed copy jumps to Salida, so the header is neither inserted nor updated. Copies
            ' already made for lower-numbered slots are not undone here. The function then returns
            ' ReturnErr.
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis1, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis1, "CorrelativoO"), "Analisis1", Documento.Analisis1) Then GoTo Salida
            ' After the copy succeeds, the column is written as an empty string rather than the
            ' file name. Inheritance needs two things from the BAnalisis1 text read by
            ' GetTextElement: a non-empty TipodoctoO, and an Archivo equal to the slot's current
            ' value. Under Option Compare Text both tests ignore case, and And evaluates both
            ' sides even when the first is false.
            sqlstr = Replace(sqlstr, "$ANALISIS1$", Vb2Sql("", vbString))
        Else
            ' A slot with no source type, or whose value no longer equals the recorded Archivo, is
            ' written with its own value and no copy is attempted. For example, a file name
            ' replaced after inheritance takes this branch.
            sqlstr = Replace(sqlstr, "$ANALISIS1$", Vb2Sql(Documento.Analisis1, vbString))
        End If

        If GetTextElement(Documento.BAnalisis2, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis2, "Archivo") = Documento.Analisis2 Then
            ' The copy gets both keys. This document's Empresa, TipoDocto and Correlativo form the
            ' target, and TipodoctoO and CorrelativoO from BAnalisis2 form the source, together
            ' with the slot name "Analisis2" and the file name. MsgErr is handed over by
            ' reference, so on the Salida path the caller sees what this call left in it.
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis2, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis2, "CorrelativoO"), "Analisis2", Documento.Analisis2) Then GoTo Salida
            ' The key is spelled $Analisis2$ here and $ANALISIS2$ in the else branch. Both match
            ' the template's $Analisis2$ because Replace ignores case in this file.
            sqlstr = Replace(sqlstr, "$Analisis2$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS2$", Vb2Sql(Documento.Analisis2, vbString))
        End If

        If GetTextElement(Documento.BAnalisis3, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis3, "Archivo") = Documento.Analisis3 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis3, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis3, "CorrelativoO"), "Analisis3", Documento.Analisis3) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS3$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS3$", Vb2Sql(Documento.Analisis3, vbString))
        End If

        If GetTextElement(Documento.BAnalisis4, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis4, "Archivo") = Documento.Analisis4 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis4, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis4, "CorrelativoO"), "Analisis4", Documento.Analisis4) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS4$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS4$", Vb2Sql(Documento.Analisis4, vbString))
        End If

        If GetTextElement(Documento.BAnalisis5, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis5, "Archivo") = Documento.Analisis5 Then
            ' Copies run strictly in slot order. If the slot 5 copy fails, slots 1 to 4 have
            ' already been copied, slots 6 to 30 are never examined, and no statement is run.
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis5, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis5, "CorrelativoO"), "Analisis5", Documento.Analisis5) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS5$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS5$", Vb2Sql(Documento.Analisis5, vbString))
        End If

        If GetTextElement(Documento.BAnalisis6, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis6, "Archivo") = Documento.Analisis6 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis6, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis6, "CorrelativoO"), "Analisis6", Documento.Analisis6) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS6$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS6$", Vb2Sql(Documento.Analisis6, vbString))
        End If

        If GetTextElement(Documento.BAnalisis7, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis7, "Archivo") = Documento.Analisis7 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis7, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis7, "CorrelativoO"), "Analisis7", Documento.Analisis7) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS7$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS7$", Vb2Sql(Documento.Analisis7, vbString))
        End If

        If GetTextElement(Documento.BAnalisis8, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis8, "Archivo") = Documento.Analisis8 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis8, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis8, "CorrelativoO"), "Analisis8", Documento.Analisis8) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS8$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS8$", Vb2Sql(Documento.Analisis8, vbString))
        End If

        If GetTextElement(Documento.BAnalisis9, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis9, "Archivo") = Documento.Analisis9 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis9, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis9, "CorrelativoO"), "Analisis9", Documento.Analisis9) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS9$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS9$", Vb2Sql(Documento.Analisis9, vbString))
        End If

        If GetTextElement(Documento.BAnalisis10, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis10, "Archivo") = Documento.Analisis10 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis10, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis10, "CorrelativoO"), "Analisis10", Documento.Analisis10) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS10$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS10$", Vb2Sql(Documento.Analisis10, vbString))
        End If

        ' Slots 11 to 30 follow the same rule, each reading its own BAnalisis text. Apart from
        ' that text and the file name, the quoted slot name is the only argument that changes
        ' between slots, so it has to match the slot number whenever this pattern is edited.
        If GetTextElement(Documento.BAnalisis11, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis11, "Archivo") = Documento.Analisis11 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis11, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis11, "CorrelativoO"), "Analisis11", Documento.Analisis11) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS11$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS11$", Vb2Sql(Documento.Analisis11, vbString))
        End If

        If GetTextElement(Documento.BAnalisis12, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis12, "Archivo") = Documento.Analisis12 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis12, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis12, "CorrelativoO"), "Analisis12", Documento.Analisis12) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS12$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS12$", Vb2Sql(Documento.Analisis12, vbString))
        End If

        If GetTextElement(Documento.BAnalisis13, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis13, "Archivo") = Documento.Analisis13 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis13, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis13, "CorrelativoO"), "Analisis13", Documento.Analisis13) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS13$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS13$", Vb2Sql(Documento.Analisis13, vbString))
        End If

        If GetTextElement(Documento.BAnalisis14, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis14, "Archivo") = Documento.Analisis14 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis14, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis14, "CorrelativoO"), "Analisis14", Documento.Analisis14) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS14$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS14$", Vb2Sql(Documento.Analisis14, vbString))
        End If

        If GetTextElement(Documento.BAnalisis15, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis15, "Archivo") = Documento.Analisis15 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis15, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis15, "CorrelativoO"), "Analisis15", Documento.Analisis15) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS15$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS15$", Vb2Sql(Documento.Analisis15, vbString))
        End If

        If GetTextElement(Documento.BAnalisis16, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis16, "Archivo") = Documento.Analisis16 Then
            ' The copy runs before the header row is written, whether that row is being inserted
            ' or updated. The target key it receives is the one the statement below will use.
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis16, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis16, "CorrelativoO"), "Analisis16", Documento.Analisis16) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS16$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS16$", Vb2Sql(Documento.Analisis16, vbString))
        End If

        If GetTextElement(Documento.BAnalisis17, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis17, "Archivo") = Documento.Analisis17 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis17, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis17, "CorrelativoO"), "Analisis17", Documento.Analisis17) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS17$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS17$", Vb2Sql(Documento.Analisis17, vbString))
        End If

        If GetTextElement(Documento.BAnalisis18, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis18, "Archivo") = Documento.Analisis18 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis18, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis18, "CorrelativoO"), "Analisis18", Documento.Analisis18) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS18$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS18$", Vb2Sql(Documento.Analisis18, vbString))
        End If

        If GetTextElement(Documento.BAnalisis19, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis19, "Archivo") = Documento.Analisis19 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis19, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis19, "CorrelativoO"), "Analisis19", Documento.Analisis19) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS19$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS19$", Vb2Sql(Documento.Analisis19, vbString))
        End If

        If GetTextElement(Documento.BAnalisis20, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis20, "Archivo") = Documento.Analisis20 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis20, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis20, "CorrelativoO"), "Analisis20", Documento.Analisis20) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS20$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS20$", Vb2Sql(Documento.Analisis20, vbString))
        End If

        If GetTextElement(Documento.BAnalisis21, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis21, "Archivo") = Documento.Analisis21 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis21, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis21, "CorrelativoO"), "Analisis21", Documento.Analisis21) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS21$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS21$", Vb2Sql(Documento.Analisis21, vbString))
        End If

        If GetTextElement(Documento.BAnalisis22, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis22, "Archivo") = Documento.Analisis22 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis22, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis22, "CorrelativoO"), "Analisis22", Documento.Analisis22) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS22$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS22$", Vb2Sql(Documento.Analisis22, vbString))
        End If

        If GetTextElement(Documento.BAnalisis23, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis23, "Archivo") = Documento.Analisis23 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis23, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis23, "CorrelativoO"), "Analisis23", Documento.Analisis23) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS23$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS23$", Vb2Sql(Documento.Analisis23, vbString))
        End If

        If GetTextElement(Documento.BAnalisis24, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis24, "Archivo") = Documento.Analisis24 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis24, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis24, "CorrelativoO"), "Analisis24", Documento.Analisis24) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS24$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS24$", Vb2Sql(Documento.Analisis24, vbString))
        End If

        If GetTextElement(Documento.BAnalisis25, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis25, "Archivo") = Documento.Analisis25 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis25, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis25, "CorrelativoO"), "Analisis25", Documento.Analisis25) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS25$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS25$", Vb2Sql(Documento.Analisis25, vbString))
        End If

        If GetTextElement(Documento.BAnalisis26, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis26, "Archivo") = Documento.Analisis26 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis26, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis26, "CorrelativoO"), "Analisis26", Documento.Analisis26) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS26$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS26$", Vb2Sql(Documento.Analisis26, vbString))
        End If

        If GetTextElement(Documento.BAnalisis27, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis27, "Archivo") = Documento.Analisis27 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis27, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis27, "CorrelativoO"), "Analisis27", Documento.Analisis27) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS27$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS27$", Vb2Sql(Documento.Analisis27, vbString))
        End If

        If GetTextElement(Documento.BAnalisis28, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis28, "Archivo") = Documento.Analisis28 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis28, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis28, "CorrelativoO"), "Analisis28", Documento.Analisis28) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS28$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS28$", Vb2Sql(Documento.Analisis28, vbString))
        End If

        If GetTextElement(Documento.BAnalisis29, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis29, "Archivo") = Documento.Analisis29 Then
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis29, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis29, "CorrelativoO"), "Analisis29", Documento.Analisis29) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS29$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS29$", Vb2Sql(Documento.Analisis29, vbString))
        End If

        If GetTextElement(Documento.BAnalisis30, "TipodoctoO") <> "" And GetTextElement(Documento.BAnalisis30, "Archivo") = Documento.Analisis30 Then
            ' Slot 30 is the last slot with this copy step. From slot 31 onward there is no
            ' BAnalisis check, so a file in those slots is never copied from a preceding document
            ' here, and its name is written as it stands.
            If Not CopiaBlobPrecedenteDocumento(MsgErr, Documento.Empresa, Documento.TipoDocto, GetTextElement(Documento.BAnalisis30, "TipodoctoO"), Documento.Correlativo, GetTextElement(Documento.BAnalisis30, "CorrelativoO"), "Analisis30", Documento.Analisis30) Then GoTo Salida
            sqlstr = Replace(sqlstr, "$ANALISIS30$", Vb2Sql("", vbString))
        Else
            sqlstr = Replace(sqlstr, "$ANALISIS30$", Vb2Sql(Documento.Analisis30, vbString))
        End If

        ' Slots 31 to 60 are filled here only when their rendered value is non-empty; the
        ' placeholders left behind are cleared further down.
        If Vb2Sql(Documento.Analisis31, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS31$", Vb2Sql(Documento.Analisis31, vbString))
        ' For example, Analisis31 = "ABC" is written as its rendered value, while an empty
        ' Analisis32 is skipped now and cleared by the blanking pass, ending as '' in either
        ' template. Each condition calls Vb2Sql twice for the same field, once to test and once to
        ' insert.
        If Vb2Sql(Documento.Analisis32, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS32$", Vb2Sql(Documento.Analisis32, vbString))
        If Vb2Sql(Documento.Analisis33, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS33$", Vb2Sql(Documento.Analisis33, vbString))
        If Vb2Sql(Documento.Analisis34, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS34$", Vb2Sql(Documento.Analisis34, vbString))
        If Vb2Sql(Documento.Analisis35, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS35$", Vb2Sql(Documento.Analisis35, vbString))
        If Vb2Sql(Documento.Analisis36, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS36$", Vb2Sql(Documento.Analisis36, vbString))
        If Vb2Sql(Documento.Analisis37, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS37$", Vb2Sql(Documento.Analisis37, vbString))
        If Vb2Sql(Documento.Analisis38, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS38$", Vb2Sql(Documento.Analisis38, vbString))
        If Vb2Sql(Documento.Analisis39, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS39$", Vb2Sql(Documento.Analisis39, vbString))
        If Vb2Sql(Documento.Analisis40, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS40$", Vb2Sql(Documento.Analisis40, vbString))
        If Vb2Sql(Documento.Analisis41, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS41$", Vb2Sql(Documento.Analisis41, vbString))
        If Vb2Sql(Documento.Analisis42, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS42$", Vb2Sql(Documento.Analisis42, vbString))
        If Vb2Sql(Documento.Analisis43, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS43$", Vb2Sql(Documento.Analisis43, vbString))
        If Vb2Sql(Documento.Analisis44, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS44$", Vb2Sql(Documento.Analisis44, vbString))
        If Vb2Sql(Documento.Analisis45, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS45$", Vb2Sql(Documento.Analisis45, vbString))
        If Vb2Sql(Documento.Analisis46, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS46$", Vb2Sql(Documento.Analisis46, vbString))
        If Vb2Sql(Documento.Analisis47, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS47$", Vb2Sql(Documento.Analisis47, vbString))
        If Vb2Sql(Documento.Analisis48, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS48$", Vb2Sql(Documento.Analisis48, vbString))
        If Vb2Sql(Documento.Analisis49, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS49$", Vb2Sql(Documento.Analisis49, vbString))
        If Vb2Sql(Documento.Analisis50, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS50$", Vb2Sql(Documento.Analisis50, vbString))
        If Vb2Sql(Documento.Analisis51, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS51$", Vb2Sql(Documento.Analisis51, vbString))
        If Vb2Sql(Documento.Analisis52, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS52$", Vb2Sql(Documento.Analisis52, vbString))
        If Vb2Sql(Documento.Analisis53, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS53$", Vb2Sql(Documento.Analisis53, vbString))
        If Vb2Sql(Documento.Analisis54, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS54$", Vb2Sql(Documento.Analisis54, vbString))
        If Vb2Sql(Documento.Analisis55, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS55$", Vb2Sql(Documento.Analisis55, vbString))
        If Vb2Sql(Documento.Analisis56, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS56$", Vb2Sql(Documento.Analisis56, vbString))
        If Vb2Sql(Documento.Analisis57, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS57$", Vb2Sql(Documento.Analisis57, vbString))
        If Vb2Sql(Documento.Analisis58, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS58$", Vb2Sql(Documento.Analisis58, vbString))
        If Vb2Sql(Documento.Analisis59, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS59$", Vb2Sql(Documento.Analisis59, vbString))
        ' Slot 60 is the last numbered slot in both templates. Another slot would need its
        ' placeholder in the UPDATE, in the INSERT column list and in Sql2 at matching positions,
        ' plus a fill line and a blanking line here.
        If Vb2Sql(Documento.Analisis60, vbString) <> "" Then sqlstr = Replace(sqlstr, "$ANALISIS60$", Vb2Sql(Documento.Analisis60, vbString))


        ' This blanking pass must stay after the conditional fill above, or it would wipe out the
        ' values of slots 31 to 60. A slot whose value renders empty is skipped above and ends up
        ' here as '' in the statement, so an empty slot is written as an empty string either way.
        sqlstr = Replace(sqlstr, "$ANALISIS31$", "")
        ' Blanking uses a plain empty string rather than Vb2Sql. The quotes around each slot
        ' placeholder stay in both templates, so what remains is ''.
        sqlstr = Replace(sqlstr, "$ANALISIS32$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS33$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS34$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS35$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS36$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS37$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS38$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS39$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS40$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS41$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS42$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS43$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS44$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS45$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS46$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS47$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS48$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS49$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS50$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS51$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS52$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS53$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS54$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS55$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS56$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS57$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS58$", "")
        sqlstr = Replace(sqlstr, "$ANALISIS59$", "")
        ' Once this line runs, no slot placeholder is left in the text. Slots 1 to 30 were all
        ' filled by one branch or the other above, and slots 31 to 60 by the fill or by this pass.
        sqlstr = Replace(sqlstr, "$ANALISIS60$", "")
        ' AnalisisEJSON1 takes no value from Documento, so both the INSERT and the UPDATE write it
        ' as an empty string on every save.
        sqlstr = Replace(sqlstr, "$ANALISISEJSON1$", "")

        ' From here the remaining header fields are filled. Their relative order is free, except
        ' where a later comment names a dependency.
        sqlstr = Replace(sqlstr, "$Zona$", Vb2Sql(Documento.Zona, vbString))
        sqlstr = Replace(sqlstr, "$TipoCta$", Vb2Sql(Documento.TipoCta, vbString))
        sqlstr = Replace(sqlstr, "$Moneda$", Vb2Sql(Documento.Moneda, vbString))
        ' Paridad, like the other vbDouble fields, stands bare in both templates, so its rendered
        ' text becomes the numeric SQL value directly.
        sqlstr = Replace(sqlstr, "$Paridad$", Vb2Sql(Documento.Paridad, vbDouble))
        sqlstr = Replace(sqlstr, "$RefTipoDocto$", Vb2Sql(Documento.RefTipoDocto, vbString))
        ' RefTipoDocto and RefCorrelativo are written as a pair, one quoted string and one bare
        ' number, in the same way as the document's own TipoDocto and Correlativo.
        sqlstr = Replace(sqlstr, "$RefCorrelativo$", Vb2Sql(Documento.RefCorrelativo, vbDouble))
        sqlstr = Replace(sqlstr, "$ReferenciaExterna$", Vb2Sql(Documento.ReferenciaExterna, vbString))
        ' Three parallel sets of amounts are stored: Neto, SubTotal and Total; their Ingreso
        ' counterparts; and the Bimoneda set further down. Each has its own placeholder, so
        ' filling one set never touches another.
        sqlstr = Replace(sqlstr, "$Neto$", Vb2Sql(Documento.Neto, vbDouble))
        sqlstr = Replace(sqlstr, "$SubTotal$", Vb2Sql(Documento.SubTotal, vbDouble))
        sqlstr = Replace(sqlstr, "$Total$", Vb2Sql(Documento.Total, vbDouble))
        sqlstr = Replace(sqlstr, "$NetoIngreso$", Vb2Sql(Documento.NetoIngreso, vbDouble))
        sqlstr = Replace(sqlstr, "$SubTotalIngreso$", Vb2Sql(Documento.SubTotalIngreso, vbDouble))
        sqlstr = Replace(sqlstr, "$TotalIngreso$", Vb2Sql(Documento.TotalIngreso, vbDouble))
        sqlstr = Replace(sqlstr, "$Centraliza$", Vb2Sql(Documento.Centraliza, vbString))
        sqlstr = Replace(sqlstr, "$Valoriza$", Vb2Sql(Documento.Valoriza, vbString))
        sqlstr = Replace(sqlstr, "$Costeo$", Vb2Sql(Documento.Costeo, vbString))
        ' Aprobacion is written from Documento as it stands. The same value, compared with "S"
        ' without regard to case, also decides the approver stamp further down.
        sqlstr = Replace(sqlstr, "$Aprobacion$", Vb2Sql(Documento.Aprobacion, vbString))
        sqlstr = Replace(sqlstr, "$TipoComprobante$", Vb2Sql(Documento.TipoComprobante, vbString))
        ' NroComprobante is a bare double and FechaComprobante a quoted date. Both are copied from
        ' Documento on every save, including an UPDATE.
        sqlstr = Replace(sqlstr, "$NroComprobante$", Vb2Sql(Documento.NroComprobante, vbDouble))
        sqlstr = Replace(sqlstr, "$FechaComprobante$", Vb2Sql(Documento.FechaComprobante, vbDate))
        ' PeriodoLibro and the two factor fields are rendered with vbLong, unlike the other
        ' numbers here, which use vbDouble.
        sqlstr = Replace(sqlstr, "$PeriodoLibro$", Vb2Sql(Documento.PeriodoLibro, vbLong))
        sqlstr = Replace(sqlstr, "$FactorMonto$", Vb2Sql(Documento.FactorMonto, vbLong))
        sqlstr = Replace(sqlstr, "$FactorMontoProyectado$", Vb2Sql(Documento.FactorMontoProyectado, vbLong))
        sqlstr = Replace(sqlstr, "$TipoCtaCte$", Vb2Sql(Documento.TipoCtaCte, vbString))
        sqlstr = Replace(sqlstr, "$Glosa$", Vb2Sql(Documento.Glosa, vbString))
        ' The comment is cut into four 255-character columns: characters 1–255, 256–510, 511–765
        ' and 766–1020. For example, a 600-character comment fills Comentario1 and Comentario2,
        ' puts characters 511–600 (90 characters) in Comentario3, and leaves Comentario4 empty.
        ' Anything past character 1020 is not stored.
        sqlstr = Replace(sqlstr, "$Comentario1$", Vb2Sql(Mid(Documento.Comentario, 1, 255), vbString))
        sqlstr = Replace(sqlstr, "$Comentario2$", Vb2Sql(Mid(Documento.Comentario, 256, 255), vbString))
        sqlstr = Replace(sqlstr, "$Comentario3$", Vb2Sql(Mid(Documento.Comentario, 511, 255), vbString))
        ' Mid returns an empty string when the start position lies past the end of the text. For a
        ' 300-character comment, Comentario3 and Comentario4 are therefore written as ''.
        sqlstr = Replace(sqlstr, "$Comentario4$", Vb2Sql(Mid(Documento.Comentario, 766, 255), vbString))
        sqlstr = Replace(sqlstr, "$Estado$", Vb2Sql(Documento.Estado, vbString))
        ' Estado and FechaEstado are both taken from Documento, the date quoted by the template
        ' like the other vbDate fields.
        sqlstr = Replace(sqlstr, "$FechaEstado$", Vb2Sql(Documento.FechaEstado, vbDate))
        sqlstr = Replace(sqlstr, "$NroMensaje$", Vb2Sql(0, vbDouble))
        sqlstr = Replace(sqlstr, "$IdFolioSucursal$", Vb2Sql("", vbString))
        sqlstr = Replace(sqlstr, "$Vigencia$", Vb2Sql(Documento.Vigencia, vbString))
        ' Emitido and Adjuntos are rendered with vbBoolean and placed inside quotes in both
        ' templates.
        sqlstr = Replace(sqlstr, "$Emitido$", Vb2Sql(Documento.Emitido, vbBoolean))
        sqlstr = Replace(sqlstr, "$PorcentajeAsignado$", Vb2Sql(Documento.PorcentajeAsignado, vbDouble))
        sqlstr = Replace(sqlstr, "$Adjuntos$", Vb2Sql(Documento.Adjuntos, vbBoolean))
        sqlstr = Replace(sqlstr, "$Direccion$", Vb2Sql(Documento.Direccion, vbString))
        sqlstr = Replace(sqlstr, "$Ciudad$", Vb2Sql(Documento.Ciudad, vbString))
        sqlstr = Replace(sqlstr, "$Comuna$", Vb2Sql(Documento.comuna, vbString))
        sqlstr = Replace(sqlstr, "$EstadoDir$", Vb2Sql(Documento.EstadoDir, vbString))
        sqlstr = Replace(sqlstr, "$Pais$", Vb2Sql(Documento.pais, vbString))
        ' Direccion, Ciudad, Comuna, EstadoDir, Pais and Contacto are all quoted strings and are
        ' rewritten on every save, including an UPDATE.
        sqlstr = Replace(sqlstr, "$Contacto$", Vb2Sql(Documento.Contacto, vbString))
        ' The quotes around the placeholder are replaced along with it, so ParamGeneral.FechaSql
        ' lands unquoted as an expression. The INSERT uses it for both FechaModif and FechaUModif.
        ' The UPDATE has neither column, so an update leaves them as stored.
        sqlstr = Replace(sqlstr, "'$FechaModif$'", Vb2Sql(ParamGeneral.FechaSql, vbString))
        ' Documento.Usuario is the user written as modifier here, as approver when approval is
        ' stamped, and as UsuarioCierre when a close is recorded.
        sqlstr = Replace(sqlstr, "$UsuarioModif$", Vb2Sql(Documento.Usuario, vbString))
        ' DrCondPago and PorcDr1 to PorcDr4 are bare doubles. In the INSERT they follow Hora,
        ' whose value is the server-clock expression rather than a placeholder.
        sqlstr = Replace(sqlstr, "$DrCondPago$", Vb2Sql(Documento.DrCondPago, vbDouble))
        sqlstr = Replace(sqlstr, "$PorcDr1$", Vb2Sql(Documento.PorcDr1, vbDouble))
        sqlstr = Replace(sqlstr, "$PorcDr2$", Vb2Sql(Documento.PorcDr2, vbDouble))
        sqlstr = Replace(sqlstr, "$PorcDr3$", Vb2Sql(Documento.PorcDr3, vbDouble))
        sqlstr = Replace(sqlstr, "$PorcDr4$", Vb2Sql(Documento.PorcDr4, vbDouble))
        sqlstr = Replace(sqlstr, "$NetoBimoneda$", Vb2Sql(Documento.NetoBimoneda, vbDouble))
        sqlstr = Replace(sqlstr, "$SubTotalBimoneda$", Vb2Sql(Documento.SubTotalBimoneda, vbDouble))
        sqlstr = Replace(sqlstr, "$TotalBimoneda$", Vb2Sql(Documento.TotalBimoneda, vbDouble))
        sqlstr = Replace(sqlstr, "$ParidadBimoneda$", Vb2Sql(Documento.ParidadBimoneda, vbDouble))
        ' ParidadAdic closes the Bimoneda group. In the INSERT it is the last value before the
        ' first analysis slot.
        sqlstr = Replace(sqlstr, "$ParidadAdic$", Vb2Sql(Documento.ParidadAdic, vbDouble))

        ' The approver and the approval date (two statements down) share one condition: Aprobacion
        ' "S", the caller requiring approval, and Aprueba_P. When all three hold, the saving user
        ' and ParamGeneral.FechaSql are stamped; otherwise the values already on Documento are
        ' written back. Keep both conditions identical, or the approver and date can disagree. IIf
        ' evaluates both branches, so both Vb2Sql calls run either way.
        sqlstr = Replace(sqlstr, "$UsuarioAprueba$", IIf(Documento.Aprobacion = "S" And DoctoRequiereAprobacion And Documento.Aprueba_P, Vb2Sql(Documento.Usuario, vbEmpty), Vb2Sql(Documento.UsuarioAprueb, vbEmpty)))
        ' In the INSERT, Clasificacion sits between UsuarioAprueba and FechaAprueba in both lists,
        ' so these three must keep that order whenever either list changes.
        sqlstr = Replace(sqlstr, "$Clasificacion$", Vb2Sql(Documento.Clasificacion, vbString))
        ' The template has no quotes around $FechaAprueba$, so the stored-date branch adds them
        ' itself, while FechaSql goes in bare as an expression.
        sqlstr = Replace(sqlstr, "$FechaAprueba$", IIf(Documento.Aprobacion = "S" And DoctoRequiereAprobacion And Documento.Aprueba_P, ParamGeneral.FechaSql, "'" & Vb2Sql(Documento.FechaAprueb, vbDate) & "'"))

        Dim ValuePos As String, FieldPos As String
        FieldPos = "$Caja$, $Donacion$, $Pago$ , $IdApertura$"
        ' ValuePos starts with a comma because it follows the last fixed value, $FechaAprueba$, or
        ' the close values when those are added. Caja is its only quoted entry; Donacion, Pago and
        ' IdApertura stand bare as numbers.
        ValuePos = ", '$Caja$', $Donacion$, $Pago$ , $IdApertura$"


        ' These two lines must run before the $Caja$, $Donacion$, $Pago$ and $IdApertura$
        ' replacements below, because they add those placeholders to the INSERT text. The UPDATE
        ' template already holds them and has no $FieldPos$ or $ValuePos$. The column list and
        ' ValuePos must keep the same order: Caja, Donacion, Pago, IdApertura.
        sqlstr = Replace(sqlstr, "$FieldPos$", Vb2Sql(",  Caja,  Donacion, Pago, IdApertura ", vbString))
        ' After this line the INSERT holds the same four placeholders as the UPDATE, so the four
        ' replacements that follow serve both statements.
        sqlstr = Replace(sqlstr, "$ValuePos$", ValuePos)

        ' Caja bypasses Vb2Sql and has its single quotes doubled here. An empty Caja becomes ''
        ' inside the template quotes.
        sqlstr = Replace(sqlstr, "$Caja$", IIf(Documento.caja = "", "", Replace(Documento.caja, "'", "''")))
        ' Pago and IdApertura take Documento.PagoDocto and Documento.IdMovCaja, fields whose names
        ' differ from the columns they fill. Donacion takes Documento.Donacion. All three are bare
        ' doubles.
        sqlstr = Replace(sqlstr, "$Pago$", Vb2Sql(Documento.PagoDocto, vbDouble))
        sqlstr = Replace(sqlstr, "$Donacion$", Vb2Sql(Documento.Donacion, vbDouble))
        sqlstr = Replace(sqlstr, "$IdApertura$", Vb2Sql(Documento.IdMovCaja, vbDouble))
        ' UsuarioSuper appears only in the INSERT, where it feeds super_dr. An UPDATE leaves
        ' super_dr as stored.
        sqlstr = Replace(sqlstr, "$UsuarioSuper$", Vb2Sql(Documento.UsuarioAutDescuento, vbString))

        '-----MOV 87318
        If Documento.Vigencia = "N" And Documento.Save_Vigencia = "S" Then
            ' The columns and values are added in the same order, UsuarioCierre then fechaCierre.
            ' Both sit ahead of the $FieldPos$ and $ValuePos$ group in their lists, so the two
            ' lists stay aligned.
            sqlstr = Replace(sqlstr, "$UsuariofechacierreI$", ",UsuarioCierre, fechaCierre ")
            ' Single quotes in the user name are doubled, so a name with an apostrophe stays one
            ' SQL literal. ParamGeneral.FechaSql is appended without quotes and stands as an SQL
            ' expression.
            sqlstr = Replace(sqlstr, "$UsuariofechacierreI2$", " , '" & Replace(Documento.Usuario, "'", "''") & "' , " & ParamGeneral.FechaSql)


            ' The close is recorded only when Vigencia is "N" and Save_Vigencia is "S", and under
            ' Option Compare Text "n" and "s" qualify too. In the UPDATE, a user written a'b
            ' becomes 'a''b' here, the same doubling the INSERT branch uses.
            sqlstr = Replace(sqlstr, "$usuarioCierre$", "'" & Replace(Documento.Usuario, "'", "''") & "'")
            ' FechaSql goes into the UPDATE unquoted, matching how the INSERT branch uses it.
            sqlstr = Replace(sqlstr, "$fechacierre$", Vb2Sql(ParamGeneral.FechaSql, vbString))
        Else
            ' Blanking both markers leaves the closing columns out of the INSERT entirely.
            sqlstr = Replace(sqlstr, "$UsuariofechacierreI$", " ")
            ' Each marker becomes a single space. The INSERT column list then runs straight from
            ' FechaAprueba into the Caja group, and the value list from $FechaAprueba$ into
            ' ValuePos.
            sqlstr = Replace(sqlstr, "$UsuariofechacierreI2$", " ")


            ' When no close is being recorded, the UPDATE assigns each closing column to itself,
            ' so UsuarioCierre and fechaCierre keep their stored values.
            sqlstr = Replace(sqlstr, "$usuarioCierre$", "usuariocierre")
            ' The UPDATE template spells this placeholder $fechaCierre$ while the key here is
            ' $fechacierre$. Case is ignored, so both branches fill it.
            sqlstr = Replace(sqlstr, "$fechacierre$", "fechacierre")
        End If

        ' The builder was emptied at the start, so after this append it holds only the finished
        ' statement.
        sql.Append(sqlstr)
        ' tSql receives the whole statement as one text. Nothing else is set on cmd before it
        ' runs.
        cmd.tSql = sql.ToString
        ' MsgErr is passed to ExecuteSql, and a Nothing reader is treated as failure and returns
        ' ReturnErr. Success does not depend on a row count: an UPDATE whose key matches no row
        ' still closes the reader and returns ReturnOk.
        dr = cmd.ExecuteSql(MsgErr)
        ' With no reader there is nothing to close, so the method returns at once and the caller
        ' reads the reason from MsgErr.
        If IsNothing(dr) Then Return ReturnErr

        ' An open SqlDataReader keeps its connection busy for other commands unless multiple
        ' active result sets are enabled. It is closed before returning because the caller goes on
        ' using the same connection and transaction.
        dr.Close()
        ' ReturnOk means the statement ran and any inherited files in slots 1 to 30 were copied
        ' first.
        Return ReturnOk
' This label is reached only from a failed attachment copy in slots 1 to 30. By then nothing has
' been sent for the header, and ReturnErr is returned just as for a failed statement.
Salida:
        Return ReturnErr
    End Function
End Class
