' Holds one document header in g-prefixed fields, with collections of detail lines, payments and
' values, and writes it to the database. Create either opens its own connection and transaction
' for the header and its details, or writes header, details, payments and then values through a
' SQL object the caller already opened, leaving commit or rollback to the caller. EXISTE runs the
' query built by GetExiste to test whether the document is already stored. Clear resets the header
' to the empty values that RecordNull tests. Lines added through DetailsAdd, PagoAdd and
' ValoresAdd are built with the company, connection string, document type, correlative and timeout
' held at that moment, so those fields are set before lines are added.
Imports DraviFen.Administracion
Imports DraviFen.AccesoDatos
Imports DraviFen.AccesoPrivilegiado

Partial Public Class GenDocumento
    ''' <summary>
    ''' True only when every field listed in the condition is empty: strings of length 0, numbers
    ''' equal to 0 and dates equal to the Date default. Fields cleared by Clear but not listed here,
    ''' such as gNroImprimir, gTelefono and gFax, do not affect the result.
    ''' </summary>
    Public ReadOnly Property RecordNull() As Boolean
        Get

            ' Len returns 0 for a Nothing string as well as for "", so unset strings count as
            ' empty. And does not short-circuit, so every term is evaluated. Example: a cleared
            ' record whose gGlosa is "x" gives False, and so does one where only gTipoDocto is
            ' set, because Clear does not reset gTipoDocto.
            If Len(gTipoDocto) = 0 And gCorrelativo = 0 And Len(gCtaCte) = 0 And _
                Len(gNumero) = 0 And gFecha = CDate(Nothing) And _
                Len(gProveedor) = 0 And Len(gCliente) = 0 And Len(gBodega) = 0 And _
                Len(gBodega2) = 0 And Len(gLocal) = 0 And Len(gComprador) = 0 And _
                Len(gVendedor) = 0 And Len(gCentroCosto) = 0 And gFechaVcto = CDate(Nothing) And _
                Len(gListaPrecio) = 0 And Len(gAnalisis) = 0 And Len(gZona) = 0 And _
                Len(gTipoCta) = 0 And Len(gMoneda) = 0 And gParidad = 0 And _
                Len(gRefTipoDocto) = 0 And gRefCorrelativo = 0 And _
                Len(gReferenciaExterna) = 0 And gNeto = 0 And gSubtotal = 0 And _
                gTotal = 0 And gNetoIngreso = 0 And gSubtotalIngreso = 0 And _
                gTotalIngreso = 0 And Len(gCentraliza) = 0 And Len(gValoriza) = 0 And _
                Len(gCosteo) = 0 And Len(gAprobacion) = 0 And Len(gTipoComprobante) = 0 And _
                gNroComprobante = 0 And gFechaComprobante = CDate(Nothing) And _
                gPeriodoLibro = 0 And gFactorMonto = 0 And gFactorMontoProyectado = 0 And _
                Len(gTipoCtaCte) = 0 And Len(gIdCtaCte) = 0 And Len(gGlosa) = 0 And _
                Len(gComentario1) = 0 And Len(gComentario2) = 0 And _
                Len(gComentario3) = 0 And Len(gComentario4) = 0 And Len(gEstado) = 0 And _
                gFechaEstado = CDate(Nothing) And gNroMensaje = 0 And Len(gVigencia) = 0 And _
                Len(gEmitido) = 0 And gPorcentajeAsignado = 0 And Len(gAdjuntos) = 0 And _
                Len(gDireccion) = 0 And Len(gCiudad) = 0 And Len(gComuna) = 0 And _
                Len(gEstadoDir) = 0 And Len(gPais) = 0 And Len(gContacto) = 0 And _
                gFechaModif = CDate(Nothing) And gFechaUModif = CDate(Nothing) And _
                Len(gUsuarioModif) = 0 And gComisionCantidad = 0 And _
                gComisionLPrecio = 0 And gComisionMonto = 0 And Len(gHora) = 0 And _
                Len(gCaja) = 0 And gPago = 0 And gDonacion = 0 And _
                gIdApertura = 0 And gDrCondPago = 0 And gPorcDr1 = 0 And _
                gPorcDr2 = 0 And gPorcDr3 = 0 And gPorcDr4 = 0 And _
                Len(gMultipagina) = 0 And gParidadAdic = 0 And _
                gNetoBimoneda = 0 And gSubtotalBimoneda = 0 And gTotalBimoneda = 0 And _
                gParidadBimoneda = 0 And Len(gAnalisisE1) = 0 And Len(gAnalisisE2) = 0 And _
                Len(gAnalisisE3) = 0 And Len(gAnalisisE4) = 0 And Len(gUsuarioAprueba) = 0 And _
                Len(gAnalisisE5) = 0 And Len(gAnalisisE6) = 0 And Len(gAnalisisE7) = 0 And _
                Len(gAnalisisE8) = 0 And Len(gAnalisisE9) = 0 And Len(gAnalisisE10) = 0 And _
                Len(gAnalisisE11) = 0 And Len(gAnalisisE12) = 0 And Len(gAnalisisE13) = 0 And _
                Len(gAnalisisE14) = 0 And Len(gAnalisisE15) = 0 And Len(gAnalisisE16) = 0 And _
                Len(gAnalisisE17) = 0 And Len(gAnalisisE18) = 0 And Len(gAnalisisE19) = 0 And _
                Len(gAnalisisE20) = 0 And Len(gAnalisisE21) = 0 And Len(gAnalisisE22) = 0 And _
                Len(gAnalisisE23) = 0 And Len(gAnalisisE24) = 0 And Len(gAnalisisE25) = 0 And _
                Len(gAnalisisE26) = 0 And Len(gAnalisisE27) = 0 And Len(gAnalisisE28) = 0 And _
                Len(gAnalisisE29) = 0 And Len(gAnalisisE30) = 0 And Len(gAnalisisE31) = 0 And _
                Len(gAnalisisE32) = 0 And Len(gAnalisisE33) = 0 And Len(gAnalisisE34) = 0 And _
                Len(gAnalisisE35) = 0 And Len(gAnalisisE36) = 0 And Len(gAnalisisE37) = 0 And _
                Len(gAnalisisE38) = 0 And Len(gAnalisisE39) = 0 And Len(gAnalisisE40) = 0 And _
                Len(gAnalisisE41) = 0 And Len(gAnalisisE42) = 0 And Len(gAnalisisE43) = 0 And _
                Len(gAnalisisE44) = 0 And Len(gAnalisisE45) = 0 And Len(gAnalisisE46) = 0 And _
                Len(gAnalisisE47) = 0 And Len(gAnalisisE48) = 0 And Len(gAnalisisE49) = 0 And _
                Len(gAnalisisE50) = 0 And Len(gAnalisisE51) = 0 And Len(gAnalisisE52) = 0 And _
                Len(gAnalisisE53) = 0 And Len(gAnalisisE54) = 0 And Len(gAnalisisE55) = 0 And _
                Len(gAnalisisE56) = 0 And Len(gAnalisisE57) = 0 And Len(gAnalisisE58) = 0 And _
                Len(gAnalisisE59) = 0 And Len(gAnalisisE60) = 0 And _
                Len(gIdFolioSucursal) = 0 And Len(gClasificacion) = 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only the payment and value collections are created here. oDetalle, oDataTable and
    ''' oDocumentos are not, and no company, connection string or user is set.
    ''' </summary>
    Sub New(ByVal QueryTimeOut As String)
        ' The default of 30 is overwritten on the last line, so the QueryTimeOut passed in is the
        ' value that later SQL objects and child lines receive.
        gTimeOut = 30
        opagos = New Collection
        oValores = New Collection
        gTimeOut = QueryTimeOut
    End Sub
    ''' <summary>
    ''' Full constructor. It sets company, connection string and user, and creates the detail,
    ''' payment, value and related-document collections plus an empty DataTable. The collections
    ''' read by DocumentosReferencian, Cotizaciones and OTs are not created by either constructor.
    ''' </summary>
    Sub New(ByVal Empresa As String, ByVal StrConexion As String,
            ByVal QueryTimeOut As String, ByVal usuario As String)
        gTimeOut = 30
        opagos = New Collection
        oValores = New Collection
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gUsuario = usuario
        oDetalle = New Collection
        oDataTable = New Data.DataTable
        oDocumentos = New Collection
        gTimeOut = QueryTimeOut
    End Sub

    ''' <summary>
    ''' Only the detail collection reference is dropped. No connection is kept between calls,
    ''' because each method either opens and closes its own or uses one the caller passes in.
    ''' </summary>
    Sub Dispose()
        oDetalle = Nothing
    End Sub
    '-----------------------------------------------------
    Function EXISTE() As Boolean
        ' Builds its own SQL object with the stored timeout and opens it with the stored
        ' connection string. The Finally block closes it even when Read throws.
        Dim oSql As DraviFen.AccesoDatos.SQL
        Dim MySQL As String
        Dim oTable As Data.DataTable = Nothing
        oSql = New DraviFen.AccesoDatos.SQL(gTimeOut)
        oSql.ConnectionOpen(gStrConexion)
        Try
            MySQL = GetExiste()
            ' oTable starts as Nothing and its Rows are read right after this call, so Read has to
            ' assign it. Any returned row for company, type and correlative means the document
            ' exists.
            oSql.Read(MySQL, oTable)
            If (oTable.Rows.Count > 0) Then
                EXISTE = True
            Else
                EXISTE = False
            End If
            oTable = Nothing
        Finally
            oSql.ConnectionClose()
        End Try
        Return EXISTE
    End Function

    ''' <summary>
    ''' Runs on the caller's open connection and does not open or close it. It looks up by document
    ''' number rather than correlative, and for supplier accounts it also matches the supplier (see
    ''' the GetExiste overload that takes a number).
    ''' </summary>
    Function EXISTE(ByVal osql As AccesoDatos.SQL, ByVal Numero As String) As Boolean
        Dim MySQL As String
        Dim oTable As Data.DataTable = Nothing
        MySQL = GetExiste(Numero)
        osql.Read(MySQL, oTable)
        If (oTable.Rows.Count > 0) Then
            EXISTE = True
        Else
            EXISTE = False
        End If
        oTable = Nothing
        Return EXISTE
    End Function


    ''' <summary>
    ''' Same lookup as the parameterless EXISTE, by company, type and correlative, but it reuses the
    ''' caller's connection, so it can run inside the caller's transaction.
    ''' </summary>
    Function EXISTE(ByVal osql As AccesoDatos.SQL) As Boolean
        Dim MySQL As String
        Dim oTable As Data.DataTable = Nothing
        MySQL = GetExiste()
        osql.Read(MySQL, oTable)
        If (oTable.Rows.Count > 0) Then
            EXISTE = True
        Else
            EXISTE = False
        End If
        oTable = Nothing
        Return EXISTE
    End Function

    ''' <summary>
    ''' Dates are reset to the Date default and amounts to 0, the empty values that RecordNull
    ''' looks for; Vb2Sql still writes such a date as 01/01/1900. Only the detail list is emptied
    ''' here; payments and values keep their entries.
    ''' </summary>
    Sub Clear()
        ' An uninitialised Date holds the type default, so MyFechaNula.Date assigns exactly the
        ' value RecordNull compares against with CDate(Nothing).
        Dim MyFechaNula As Date
        Try
            ' gTipoDocto and gEmpresa are not reset, so the document type and company survive a
            ' Clear. This lets the object be reused for another document of the same type.
            gCorrelativo = 0
            gNumero = ""
            gCtaCte = ""

            gFecha = MyFechaNula.Date
            gProveedor = ""
            gCliente = ""

            gBodega = ""
            gBodega2 = ""
            gLocal = ""

            gComprador = ""
            gVendedor = ""
            gCentroCosto = ""

            gFechaVcto = MyFechaNula.Date
            gListaPrecio = ""
            gAnalisis = ""
            gZona = ""

            gTipoCta = ""
            gMoneda = ""
            gParidad = 0
            gRefTipoDocto = ""

            gRefCorrelativo = 0
            gReferenciaExterna = ""
            gNeto = 0
            gSubTotal = 0

            gTotal = 0
            gNetoIngreso = 0
            gSubTotalIngreso = 0
            gTotalIngreso = 0

            gCentraliza = ""
            gValoriza = ""
            gCosteo = ""
            gAprobacion = ""

            gTipoComprobante = ""
            gNroComprobante = 0
            gFechaComprobante = MyFechaNula.Date
            gPeriodoLibro = 0

            gFactorMonto = 0
            gFactorMontoProyectado = 0
            gTipoCtaCte = ""
            gIdCtaCte = ""

            gGlosa = ""
            gComentario1 = ""
            gComentario2 = ""
            gComentario3 = ""

            gComentario4 = ""
            gEstado = ""
            gFechaEstado = MyFechaNula.Date
            gNroMensaje = 0

            gVigencia = ""
            gEmitido = ""
            gPorcentajeAsignado = 0
            gAdjuntos = ""

            gDireccion = ""
            gCiudad = ""
            gComuna = ""
            gEstadoDir = ""

            gPais = ""
            gContacto = ""
            gFechaModif = MyFechaNula.Date
            gFechaUModif = MyFechaNula.Date

            gUsuarioModif = ""
            gComisionCantidad = 0
            gComisionLPrecio = 0
            gComisionMonto = 0

            gHora = ""
            gCaja = ""
            gPago = 0
            gDonacion = 0

            gIdApertura = 0
            gDrCondPago = 0
            gPorcDr1 = 0
            gPorcDr2 = 0

            gPorcDr3 = 0
            gPorcDr4 = 0
            gMultipagina = ""
            gParidadAdic = 0
            gNetoBimoneda = 0
            gSubtotalBimoneda = 0
            gTotalBimoneda = 0
            gParidadBimoneda = 0
            gAnalisisE1 = ""
            gAnalisisE2 = ""
            gAnalisisE3 = ""
            gAnalisisE4 = ""
            gUsuarioAprueba = ""
            gAnalisisE5 = ""
            gAnalisisE6 = ""
            gAnalisisE7 = ""
            gAnalisisE8 = ""
            gAnalisisE9 = ""
            gAnalisisE10 = ""
            gAnalisisE11 = ""
            gAnalisisE12 = ""
            gAnalisisE13 = ""
            gAnalisisE14 = ""
            gAnalisisE15 = ""
            gAnalisisE16 = ""
            gAnalisisE17 = ""
            gAnalisisE18 = ""
            gAnalisisE19 = ""
            gAnalisisE20 = ""
            gAnalisisE21 = ""
            gAnalisisE22 = ""
            gAnalisisE23 = ""
            gAnalisisE24 = ""
            gAnalisisE25 = ""
            gAnalisisE26 = ""
            gAnalisisE27 = ""
            gAnalisisE28 = ""
            gAnalisisE29 = ""
            gAnalisisE30 = ""
            gAnalisisE31 = ""
            gAnalisisE32 = ""
            gAnalisisE33 = ""
            gAnalisisE34 = ""
            gAnalisisE35 = ""
            gAnalisisE36 = ""
            gAnalisisE37 = ""
            gAnalisisE38 = ""
            gAnalisisE39 = ""
            gAnalisisE40 = ""
            gAnalisisE41 = ""
            gAnalisisE42 = ""
            gAnalisisE43 = ""
            gAnalisisE44 = ""
            gAnalisisE45 = ""
            gAnalisisE46 = ""
            gAnalisisE47 = ""
            gAnalisisE48 = ""
            gAnalisisE49 = ""
            gAnalisisE50 = ""
            gAnalisisE51 = ""
            gAnalisisE52 = ""
            gAnalisisE53 = ""
            gAnalisisE54 = ""
            gAnalisisE55 = ""
            gAnalisisE56 = ""
            gAnalisisE57 = ""
            gAnalisisE58 = ""
            gAnalisisE59 = ""
            gAnalisisE60 = ""
            gNroImprimir = ""
            gTelefono = ""
            gFax = ""
            gClasificacion = ""
            gIdFolioSucursal = ""
            ' oDetalle must already exist; the constructor that takes only a timeout does not
            ' create it.
            oDetalle.Clear()
            ' Both record flags go back to False, so the object reads as not loaded after a Clear.
            gRecordEnabled = False
            gRecordFound = False
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Self-contained insert. It opens a connection, starts a transaction, writes the header, then
    ''' writes each detail line through the same SQL object. Payments and values are not written by
    ''' this overload. The SQL.Results value is converted to the String return type.
    ''' </summary>
    Function Create() As String
        Dim Resultado As SQL.Results
        Dim oDetails As TDocumentoDetalle
        Dim oSql As DraviFen.AccesoDatos.SQL = Nothing
        Dim Mysql As String
        Dim NumChr As String
        Try
            oSql = New DraviFen.AccesoDatos.SQL(gTimeOut)
            Mysql = GetSqlInsert()
            oSql.ConnectionOpen(gStrConexion)
            ' The transaction starts before the header write so that header and lines commit
            ' together or are rolled back together.
            oSql.BeginTransaction()
            Resultado = oSql.Write(Mysql, NumChr)
            If Resultado = SQL.Results.SQL_EXECUTED_OK Then
                ' Writing stops at the first line that does not succeed, and its result is
                ' returned. With no lines, it is the header's result.
                For Each oDetails In oDetalle
                    Resultado = oDetails.Create(oSql)
                    If Resultado <> SQL.Results.SQL_EXECUTED_OK Then Exit For
                Next
            End If
            ' Commits only when the header and every line succeeded. Any other result rolls back
            ' everything written so far, including the header.
            If Resultado = SQL.Results.SQL_EXECUTED_OK Then
                oSql.Commit()
            Else
                oSql.Rollback()
            End If
            oSql.ConnectionClose()
            Return Resultado
        Catch f As System.Exception
            ' On an exception the work is rolled back and the connection closed before the
            ' exception is passed on, so no connection is left open.
            oSql.Rollback()
            oSql.ConnectionClose()
            Throw f
        End Try
    End Function

    ''' <summary>
    ''' Writes the header, then details, then payments, then values, all through the caller's SQL
    ''' object. There is no commit, rollback or close here: the caller decides from the returned
    ''' result.
    ''' </summary>
    Function Create(ByVal oSql As DraviFen.AccesoDatos.SQL) As String
        Dim Resultado As SQL.Results
        Dim oDetails As TDocumentoDetalle
        Dim oPago As TDocumentoPago
        Dim oValor As TDocumentoValores
        Dim Mysql As String
        Dim NumChr As String

        Try
            Mysql = GetSqlInsert()
            Resultado = oSql.Write(Mysql, NumChr)
            If Resultado = SQL.Results.SQL_EXECUTED_OK Then
                For Each oDetails In oDetalle
                    Resultado = oDetails.Create(oSql)
                    If Resultado <> SQL.Results.SQL_EXECUTED_OK Then Exit For
                Next
                ' Each later stage runs only while Resultado is still OK. A failed detail line
                ' therefore skips all payments and values, and the result of the first failing
                ' write is returned.
                If Resultado = SQL.Results.SQL_EXECUTED_OK Then
                    For Each oPago In opagos
                        Resultado = oPago.Create(oSql)
                        If Resultado <> SQL.Results.SQL_EXECUTED_OK Then Exit For
                    Next
                End If
                If Resultado = SQL.Results.SQL_EXECUTED_OK Then
                    For Each oValor In oValores
                        Resultado = oValor.Create(oSql)
                        If Resultado <> SQL.Results.SQL_EXECUTED_OK Then Exit For
                    Next
                End If
            End If
            Return Resultado
        Catch f As System.Exception
            Throw f
        End Try
    End Function


#Region " COMANDOS SQL"

    Function GetExiste() As String
        Dim MySQL As String
        ' Placeholders are filled in by plain text replacement. Each value has its single quotes
        ' doubled so it stays inside its quoted literal; for example A'B becomes 'A''B'. The
        ' correlative is compared as a quoted string.
        MySQL = "Select * from gen_documento where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and correlativo='$CORRELATIVO$'"
        MySQL = MySQL.Replace("$EMPRESA$", Replace(Empresa, "'", "''"))
        MySQL = MySQL.Replace("$TIPODOCTO$", Replace(TipoDocto, "'", "''"))
        MySQL = MySQL.Replace("$CORRELATIVO$", Replace(CStr(Correlativo), "'", "''"))
        Return MySQL
    End Function


    Function GetExiste(ByVal numero As String) As String
        Dim MySQL As String
        MySQL = "Select * from gen_documento where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and numero='$numero$'"
        ' The supplier condition is added only when gTipoCtaCte, in upper case, is exactly
        ' PROVEEDOR. For example, "Proveedor" adds it, while "Cliente" or "" does not.
        If (UCase(gTipoCtaCte) = "PROVEEDOR") Then
            MySQL = MySQL & " and Proveedor='$PROVEEDOR$'"
        End If
        MySQL = MySQL.Replace("$EMPRESA$", Replace(Empresa, "'", "''"))
        MySQL = MySQL.Replace("$TIPODOCTO$", Replace(TipoDocto, "'", "''"))
        MySQL = MySQL.Replace("$numero$", Replace(numero, "'", "''"))
        ' This replacement always runs; when the supplier clause was not added, the placeholder is
        ' absent and the text is unchanged.
        MySQL = MySQL.Replace("$PROVEEDOR$", Replace(gProveedor, "'", "''"))
        Return MySQL
    End Function


    ''' <summary>
    ''' Deletes the header row from documento and then the lines from documentod, matching on
    ''' company, type and correlative, within whatever transaction the caller has open on oSql.
    ''' </summary>
    Function Delete(ByVal oSql As DraviFen.AccesoDatos.SQL) As String
        Dim Resultado As SQL.Results
        Dim NumChr As String
        Dim Mysql As String

        Try
            Mysql = "delete from documento where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and correlativo='$CORRELATIVO$'"
            Mysql = Mysql.Replace("$EMPRESA$", Replace(gEmpresa, "'", "''"))
            Mysql = Mysql.Replace("$TIPODOCTO$", Replace(gTipoDocto, "'", "''"))
            ' gCorrelativo is converted to text by Replace and written as a quoted literal, the
            ' same way GetExiste compares it.
            Mysql = Mysql.Replace("$CORRELATIVO$", Replace(gCorrelativo, "'", "''"))
            Resultado = oSql.Write(Mysql, NumChr)
            ' If the header delete does not succeed, the line delete is skipped and that result is
            ' returned, leaving the caller to roll back.
            If Resultado <> SQL.Results.SQL_EXECUTED_OK Then Return Resultado

            Mysql = "delete from documentod where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$' and correlativo='$CORRELATIVO$'"
            Mysql = Mysql.Replace("$EMPRESA$", Replace(gEmpresa, "'", "''"))
            Mysql = Mysql.Replace("$TIPODOCTO$", Replace(gTipoDocto, "'", "''"))
            Mysql = Mysql.Replace("$CORRELATIVO$", Replace(gCorrelativo, "'", "''"))
            Resultado = oSql.Write(Mysql, NumChr)
            Return Resultado

        Catch f As System.Exception
            Throw f
        End Try

    End Function


#End Region

#Region "METODOS PARA TRABAJAR LA COLECCION DE DETALLES"

    Function Details(ByVal Index As Integer) As TDocumentoDetalle
        ' Collection positions start at 1, so the first detail line is Details(1).
        Return oDetalle.Item(Index)
    End Function


    Function DetailsAdd(ByVal Secuencia As String) As TDocumentoDetalle
        ' The new line takes the header's company, connection, type, correlative and timeout as
        ' they are now. If these header fields are set after the line is added, this code does not
        ' pass the new values on to the line.
        Dim Mydetail As TDocumentoDetalle = New TDocumentoDetalle(gEmpresa, gStrConexion, gTipoDocto, gCorrelativo, gTimeOut)
        Mydetail.Secuencia = Secuencia
        ' Added without a key, so the line can only be reached by position, in the order lines
        ' were added. Create writes them in this same order.
        oDetalle.Add(Mydetail)
        Return Mydetail
    End Function

    Function PagoAdd(ByVal Secuencia As String) As TDocumentoPago
        ' Same pattern as DetailsAdd: the payment is built from the current header keys and
        ' appended to opagos. Create(oSql) writes the payments after the details.
        Dim Mydetail As TDocumentoPago = New TDocumentoPago(gEmpresa, gStrConexion,
                                                            gTipoDocto, gCorrelativo, gTimeOut)
        opagos.Add(Mydetail)
        Return Mydetail
    End Function

    Function ValoresAdd(ByVal Secuencia As String) As TDocumentoValores
        ' The value line is built from the current header keys and appended to oValores.
        ' Create(oSql) writes it last, after the details and payments.
        Dim Mydetail As TDocumentoValores = New TDocumentoValores(gEmpresa, gStrConexion,
                                                            gTipoDocto, gCorrelativo, gTimeOut)
        oValores.Add(Mydetail)
        Return Mydetail
    End Function

    Function PagosAdd(ByRef oLineapago As TDocumentoPago) As String
        ' Appends an object the caller already built; its header keys are not re-set here, so they
        ' must already match this document.
        opagos.Add(oLineapago)
    End Function

    Function ValoresAdd(ByRef oLineavalor As TDocumentoValores) As String
        oValores.Add(oLineavalor)
    End Function

    Function DetailsAdd(ByRef oLineaDetalle As TDocumentoDetalle) As String
        oDetalle.Add(oLineaDetalle)
    End Function

    Function DetailsCount() As String
        ' The count is converted to the String return type. For example, three lines give "3".
        Return oDetalle.Count
    End Function

    Function PagosCount() As String
        Return opagos.Count
    End Function

    Function ValoresCount() As String
        Return oValores.Count
    End Function

    Sub DetailsRemove(ByVal Index As String)
        oDetalle.Remove(Index)
    End Sub

    Sub PagosRemove(ByVal Index As String)
        opagos.Remove(Index)
    End Sub

    Sub RemoveAll()
        ' Only detail lines are removed. Payments are cleared through RemovePagosAll, and values
        ' have no clearing method here.
        oDetalle.Clear()
    End Sub

    Sub RemovePagosAll()
        opagos.Clear()
    End Sub


#End Region

#Region "Acceso a otros documentos"

    Function Documentos(ByVal Index As String) As GenDocumento
        ' Reads from oDocumentos, which only the full constructor creates.
        Return oDocumentos.Item(Index)
    End Function
    Function DocumentosCount() As String
        Return oDocumentos.Count
    End Function

    Function DocumentosReferencian(ByVal Index As String) As GenDocumento
        ' Reads from oDocumentosReferencian, which neither constructor creates; it has to be
        ' assigned before this call.
        Return oDocumentosReferencian.Item(Index)
    End Function

    Function DocumentosReferencianCount() As String
        Return oDocumentosReferencian.Count
    End Function
#End Region

#Region "Acceso a cotizaciones"
    Function Cotizaciones(ByVal Index As String) As GenDocumento
        ' Reads from ocotizaciones, which neither constructor creates; it has to be assigned
        ' before this call.
        Return ocotizaciones.Item(Index)
    End Function
    Function CotizacionesCount() As String
        Return ocotizaciones.Count
    End Function
#End Region

#Region "Acceso a órdenes de trabajo"
    Function OTs(ByVal Index As String) As GenDocumento
        ' Reads from oOTs, which neither constructor creates; it has to be assigned before this
        ' call.
        Return oOTs.Item(Index)
    End Function
    Function OTsCount() As String
        Return oOTs.Count
    End Function
#End Region

    Function AsignaNumero() As String
        ' Loads the document type for the current company and gTipoDocto and returns the number it
        ' assigns. The result is not stored in gNumero; the caller has to do that.
        Dim oTipoDoc As TTipoDocumento = New TTipoDocumento(gEmpresa, gStrConexion, gTipoDocto, gTimeOut)
        oTipoDoc.Load()
        Return oTipoDoc.AsignaNumero
    End Function


End Class
