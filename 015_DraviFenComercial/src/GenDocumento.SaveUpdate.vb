' Persists a document header and its detail lines, and detects unsaved changes. RecordModified
' compares each current header field with its gSave_ copy and then asks each detail line, so
' callers can tell whether a save is needed. Save and SaveRecepcion write the header SQL from
' GetSqlUpdate on a connection the caller supplies, then save or create each detail line. The
' Update overloads write only the header, while UpdateDocto writes the header plus found, modified
' lines inside a transaction it opens itself. FormatNumero and FindCorrelativo load the document
' type record to format the number or to fetch the correlativo.
Imports System.Data.SqlClient
Imports DraviFen.AccesoDatos
Imports DraviFen.Legal


Partial Public Class GenDocumento

    ''' <summary>
    ''' Numbers the sixty analysis columns from 1 upward: AnalisisE1 is 1 and each following member
    ''' adds one, so AnalisisE10 is 10 and AnalisisE60 is 60. Inserting or reordering members shifts
    ''' every later value.
    ''' </summary>
    Public Enum Cols
        AnalisisE1 = 1
        AnalisisE2
        AnalisisE3
        AnalisisE4
        AnalisisE5
        AnalisisE6
        AnalisisE7
        AnalisisE8
        AnalisisE9
        AnalisisE10
        AnalisisE11
        AnalisisE12
        AnalisisE13
        AnalisisE14
        AnalisisE15
        AnalisisE16
        AnalisisE17
        AnalisisE18
        AnalisisE19
        AnalisisE20
        AnalisisE21
        AnalisisE22
        AnalisisE23
        AnalisisE24
        AnalisisE25
        AnalisisE26
        AnalisisE27
        AnalisisE28
        AnalisisE29
        AnalisisE30
        AnalisisE31
        AnalisisE32
        AnalisisE33
        AnalisisE34
        AnalisisE35
        AnalisisE36
        AnalisisE37
        AnalisisE38
        AnalisisE39
        AnalisisE40
        AnalisisE41
        AnalisisE42
        AnalisisE43
        AnalisisE44
        AnalisisE45
        AnalisisE46
        AnalisisE47
        AnalisisE48
        AnalisisE49
        AnalisisE50
        AnalisisE51
        AnalisisE52
        AnalisisE53
        AnalisisE54
        AnalisisE55
        AnalisisE56
        AnalisisE57
        AnalisisE58
        AnalisisE59
        AnalisisE60
    End Enum

    ''' <summary>
    ''' Returns True when any header field differs from its gSave_ snapshot, or when any detail line
    ''' reports itself modified. VB's Or does not short-circuit, so every comparison in the chain is
    ''' evaluated even after a difference is found. A field added to the document must also be added
    ''' to this chain, or edits to that field alone will not mark the record as modified.
    ''' </summary>
    Public Function RecordModified() As Boolean
        If gSave_Fecha <> gFecha Or _
           gSave_Proveedor <> gProveedor Or _
           gSave_Cliente <> gCliente Or _
           gSave_Bodega <> gBodega Or _
           gSave_Bodega2 <> gBodega2 Or _
           gSave_Local <> gLocal Or _
           gSave_Comprador <> gComprador Or _
           gSave_Vendedor <> gVendedor Or _
           gSave_CentroCosto <> gCentroCosto Or _
           gSave_FechaVcto <> gFechaVcto Or _
           gSave_ListaPrecio <> gListaPrecio Or _
           gSave_Analisis <> gAnalisis Or _
           gSave_Zona <> gZona Or _
           gSave_TipoCta <> gTipoCta Or _
           gSave_Moneda <> gMoneda Or _
           gSave_Paridad <> gParidad Or _
           gSave_RefTipoDocto <> gRefTipoDocto Or _
           gSave_RefCorrelativo <> gRefCorrelativo Or _
           gSave_ReferenciaExterna <> gReferenciaExterna Or _
           gSave_Neto <> gNeto Or _
           gSave_SubTotal <> gSubTotal Or _
           gSave_Total <> gTotal Or _
           gSave_NetoIngreso <> gNetoIngreso Or _
           gSave_SubTotalIngreso <> gSubTotalIngreso Or _
           gSave_TotalIngreso <> gTotalIngreso Or _
           gSave_Centraliza <> gCentraliza Or _
           gSave_Valoriza <> gValoriza Or _
           gSave_Costeo <> gCosteo Or _
           gSave_Aprobacion <> gAprobacion Or _
           gSave_TipoComprobante <> gTipoComprobante Or _
           gSave_NroComprobante <> gNroComprobante Or _
           gSave_FechaComprobante <> gFechaComprobante Or _
           gSave_PeriodoLibro <> gPeriodoLibro Or _
           gSave_FactorMonto <> gFactorMonto Or _
           gSave_FactorMontoProyectado <> gFactorMontoProyectado Or _
           gSave_TipoCtaCte <> gTipoCtaCte Or _
           gSave_IdCtaCte <> gIdCtaCte Or _
           gSave_Glosa <> gGlosa Or _
           gSave_Comentario1 <> gComentario1 Or _
           gSave_Comentario2 <> gComentario2 Or _
           gSave_Comentario3 <> gComentario3 Or _
           gSave_Comentario4 <> gComentario4 Or _
           gSave_Estado <> gEstado Or _
           gSave_FechaEstado <> gFechaEstado Or _
           gSave_NroMensaje <> gNroMensaje Or _
           gSave_Vigencia <> gVigencia Or _
           gSave_Emitido <> gEmitido Or _
           gSave_PorcentajeAsignado <> gPorcentajeAsignado Or _
           gSave_Adjuntos <> gAdjuntos Or _
           gSave_Direccion <> gDireccion Or _
           gSave_Ciudad <> gCiudad Or _
           gSave_Comuna <> gComuna Or _
           gSave_EstadoDir <> gEstadoDir Or _
           gSave_Pais <> gPais Or _
           gSave_Contacto <> gContacto Or _
           gSave_FechaModif <> gFechaModif Or _
           gSave_FechaUModif <> gFechaUModif Or _
           gSave_UsuarioModif <> gUsuarioModif Or _
           gSave_ComisionCantidad <> gComisionCantidad Or _
           gSave_ComisionLPrecio <> gComisionLPrecio Or _
           gSave_ComisionMonto <> gComisionMonto Or _
           gSave_Hora <> gHora Or _
           gSave_Caja <> gCaja Or _
           gSave_Pago <> gPago Or _
           gSave_Donacion <> gDonacion Or _
           gSave_IdApertura <> gIdApertura Or _
           gSave_DrCondPago <> gDrCondPago Or _
           gSave_PorcDr1 <> gPorcDr1 Or _
           gSave_PorcDr2 <> gPorcDr2 Or _
           gSave_PorcDr3 <> gPorcDr3 Or _
           gSave_PorcDr4 <> gPorcDr4 Or _
           gSave_Multipagina <> gMultipagina Or _
           gSave_ParidadAdic <> gParidadAdic Or _
           gSave_NetoBimoneda <> gNetoBimoneda Or _
           gSave_SubtotalBimoneda <> gSubtotalBimoneda Or _
           gSave_TotalBimoneda <> gTotalBimoneda Or _
           gSave_ParidadBimoneda <> gParidadBimoneda Or _
           gSave_AnalisisE1 <> gAnalisisE1 Or _
           gSave_AnalisisE2 <> gAnalisisE2 Or _
           gSave_AnalisisE3 <> gAnalisisE3 Or _
           gSave_AnalisisE4 <> gAnalisisE4 Or _
           gSave_UsuarioAprueba <> gUsuarioAprueba Or _
           gSave_AnalisisE5 <> gAnalisisE5 Or _
           gSave_AnalisisE6 <> gAnalisisE6 Or _
           gSave_AnalisisE7 <> gAnalisisE7 Or _
           gSave_AnalisisE8 <> gAnalisisE8 Or _
           gSave_AnalisisE9 <> gAnalisisE9 Or _
           gSave_AnalisisE10 <> gAnalisisE10 Or _
           gSave_AnalisisE11 <> gAnalisisE11 Or _
           gSave_AnalisisE12 <> gAnalisisE12 Or _
           gSave_AnalisisE13 <> gAnalisisE13 Or _
           gSave_AnalisisE14 <> gAnalisisE14 Or _
           gSave_AnalisisE15 <> gAnalisisE15 Or _
           gSave_AnalisisE16 <> gAnalisisE16 Or _
           gSave_AnalisisE17 <> gAnalisisE17 Or _
           gSave_AnalisisE18 <> gAnalisisE18 Or _
           gSave_AnalisisE19 <> gAnalisisE19 Or _
           gSave_AnalisisE20 <> gAnalisisE20 Or _
           gSave_AnalisisE21 <> gAnalisisE21 Or _
           gSave_AnalisisE22 <> gAnalisisE22 Or _
           gSave_AnalisisE23 <> gAnalisisE23 Or _
           gSave_AnalisisE24 <> gAnalisisE24 Or _
           gSave_AnalisisE25 <> gAnalisisE25 Or _
           gSave_AnalisisE26 <> gAnalisisE26 Or _
           gSave_AnalisisE27 <> gAnalisisE27 Or _
           gSave_AnalisisE28 <> gAnalisisE28 Or _
           gSave_AnalisisE29 <> gAnalisisE29 Or _
           gSave_AnalisisE30 <> gAnalisisE30 Or _
           gSave_AnalisisE31 <> gAnalisisE31 Or _
           gSave_AnalisisE32 <> gAnalisisE32 Or _
           gSave_AnalisisE33 <> gAnalisisE33 Or _
            gSave_AnalisisE34 <> gAnalisisE34 Or _
            gSave_AnalisisE35 <> gAnalisisE35 Or _
            gSave_AnalisisE36 <> gAnalisisE36 Or _
            gSave_AnalisisE37 <> gAnalisisE37 Or _
            gSave_AnalisisE38 <> gAnalisisE38 Or _
            gSave_AnalisisE39 <> gAnalisisE39 Or _
            gSave_AnalisisE40 <> gAnalisisE40 Or _
            gSave_AnalisisE41 <> gAnalisisE41 Or _
            gSave_AnalisisE42 <> gAnalisisE42 Or _
            gSave_AnalisisE43 <> gAnalisisE43 Or _
            gSave_AnalisisE44 <> gAnalisisE44 Or _
            gSave_AnalisisE45 <> gAnalisisE45 Or _
            gSave_AnalisisE46 <> gAnalisisE46 Or _
            gSave_AnalisisE47 <> gAnalisisE47 Or _
            gSave_AnalisisE48 <> gAnalisisE48 Or _
            gSave_AnalisisE49 <> gAnalisisE49 Or _
            gSave_AnalisisE50 <> gAnalisisE50 Or _
            gSave_AnalisisE51 <> gAnalisisE51 Or _
            gSave_AnalisisE52 <> gAnalisisE52 Or _
            gSave_AnalisisE53 <> gAnalisisE53 Or _
            gSave_AnalisisE54 <> gAnalisisE54 Or _
            gSave_AnalisisE55 <> gAnalisisE55 Or _
            gSave_AnalisisE56 <> gAnalisisE56 Or _
            gSave_AnalisisE57 <> gAnalisisE57 Or _
            gSave_AnalisisE58 <> gAnalisisE58 Or _
            gSave_AnalisisE59 <> gAnalisisE59 Or _
            gSave_AnalisisE60 <> gAnalisisE60 Or _
            gSave_IdFolioSucursal <> gIdFolioSucursal Then
            Return True
        End If

        Dim o As TDocumentoDetalle
        ' The header is unchanged at this point. One modified detail line is enough to return
        ' True, and an empty oDetalle leaves the result False.
        For Each o In oDetalle
            If o.RecordModified Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes the header and then each detail line through the caller's SQL object. It neither
    ''' opens, begins, commits nor rolls back anything, so the caller owns the connection and
    ''' transaction and must handle rollback if this throws.
    ''' </summary>
    Public Function Save(ByVal oSql As AccesoDatos.SQL) As String
        Dim sRetorno As String
        Dim sSql As String
        Dim Resultado As AccesoDatos.SQL.Results
        Dim oDoctoDetalle As TDocumentoDetalle

        Try

            ' The header update is issued before the detail loop, so detail writes run after the
            ' header row has been updated in the same session.
            sSql = GetSqlUpdate()
            Resultado = oSql.Write(sSql, sRetorno)

20:             ' Actualizo el detalle del documento
            For Each oDoctoDetalle In oDetalle
                With oDoctoDetalle
30:                     If .RecordFound And .RecordModified Then
                        ' Found lines are rewritten only when modified, and lines not yet stored
                        ' are created. A found but unchanged line is skipped with no write.
                        Resultado = .Save(oSql)
40:                     ElseIf Not .RecordFound Then
                        Resultado = .Create(oSql)
                    End If
                End With
            Next

            ' Returns the result of the last write performed. For example, with three lines where
            ' the first is found and modified, the second unchanged and the third new, the value
            ' comes from the third line's Create. If no line is written, it is the header's
            ' result.
            Return CStr(Resultado)

        Catch ex As Exception

            ' The exception is passed on with no cleanup here; any rollback is left to the caller.
            Throw ex

        End Try
    End Function


    ''' <summary>
    ''' Follows the same sequence as Save, but a found detail line is rewritten when RecordModified2
    ''' reports a change rather than RecordModified. A different set of line changes can therefore
    ''' trigger the save.
    ''' </summary>
    Public Function SaveRecepcion(ByVal oSql As AccesoDatos.SQL) As String
        Dim sRetorno As String
        Dim sSql As String
        Dim Resultado As AccesoDatos.SQL.Results
        Dim oDoctoDetalle As TDocumentoDetalle

        Try

            sSql = GetSqlUpdate()
            Resultado = oSql.Write(sSql, sRetorno)

            ' Actualizo el detalle del documento
            For Each oDoctoDetalle In oDetalle
                With oDoctoDetalle
                    If .RecordFound And .RecordModified2 Then
                        Resultado = .Save(oSql)
                    ElseIf Not .RecordFound Then
                        Resultado = .Create(oSql)
                    End If
                End With
            Next

            Return CStr(Resultado)

        Catch ex As Exception

            Throw ex
        End Try
    End Function

    ' Actualiza documento y su detalle.
    Public Function Update() As String
        Dim Resultado As AccesoDatos.SQL.Results
        Dim sRetorno As String
        Dim sSql As String
        Dim oSql As AccesoDatos.SQL = Nothing
        Dim oDocDetalle As TDocumentoDetalle

        Try

            ' This overload owns its connection. It opens it with gStrConexion and gTimeOut, wraps
            ' the single header write in a transaction, then commits and closes it. Detail lines
            ' in oDetalle are not written here.
            oSql = New AccesoDatos.SQL(gTimeOut)

            sSql = GetSqlUpdate()

            oSql.ConnectionOpen(gStrConexion)
            oSql.BeginTransaction()

            Resultado = oSql.Write(sSql, sRetorno)

            oSql.Commit()
            oSql.ConnectionClose()

            Return CStr(Resultado)

        Catch ex As Exception

            ' Any failure after the transaction began rolls it back and closes the connection
            ' before the exception propagates, so a partial header write is not kept.
            oSql.Rollback()
            oSql.ConnectionClose()
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Writes only the header on the caller's connection and does not commit, leaving the commit to
    ''' the caller. On failure it rolls back and closes that caller-supplied connection before
    ''' rethrowing. The caller's transaction is therefore gone afterward.
    ''' </summary>
    Public Function Update(ByVal osql As AccesoDatos.SQL) As String
        Dim Resultado As AccesoDatos.SQL.Results
        Dim sRetorno As String
        Dim sSql As String
        Dim oDocDetalle As TDocumentoDetalle

        Try
            sSql = GetSqlUpdate()
            Resultado = osql.Write(sSql, sRetorno)

            Return CStr(Resultado)

        Catch ex As Exception
            osql.Rollback()
            osql.ConnectionClose()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Opens its own connection and transaction, writes the header, then updates detail lines that
    ''' are both found and modified. Unlike Save, lines not found are not created here. All writes
    ''' commit together, or are rolled back together on any failure.
    ''' </summary>
    Public Function UpdateDocto() As String
        Dim sRetorno As String
        Dim Resultado As AccesoDatos.SQL.Results
        Dim sSql As String
        Dim oSql As AccesoDatos.SQL = Nothing
        Dim oDocDetalle As TDocumentoDetalle

        Try
            oSql = New AccesoDatos.SQL(gTimeOut)
            sSql = GetSqlUpdate()
            oSql.ConnectionOpen(gStrConexion)
            oSql.BeginTransaction()

            Resultado = oSql.Write(sSql, sRetorno)

            For Each oDocDetalle In oDetalle
                With oDocDetalle
                    If .RecordFound And .RecordModified Then
                        Resultado = .Update(oSql)
                    End If
                End With
            Next

            oSql.Commit()
            oSql.ConnectionClose()
            ' Returns the result of the last line update, or the header's result when no detail
            ' line qualifies.
            Return CStr(Resultado)

        Catch ex As Exception

            oSql.Rollback()
            oSql.ConnectionClose()
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Builds a document type object for gEmpresa and gTipoDocto using the shared connection string
    ''' and timeout. It calls Load before asking the object to format gNumero.
    ''' </summary>
    Public Sub FormatNumero()
        Dim oTipoDoc As New TTipoDocumento(gEmpresa, gStrConexion, gTipoDocto, gTimeOut)
        oTipoDoc.Load()
        oTipoDoc.FormatNumero(gNumero)
    End Sub

    ''' <summary>
    ''' Loads the same document type record, asks it to find the correlativo and copies the result
    ''' into gCorrelativo. Each call builds and loads a fresh TTipoDocumento, so nothing is kept
    ''' between calls.
    ''' </summary>
    Public Sub FindCorrelativo()
        Dim oTipoDoc As New TTipoDocumento(gEmpresa, gStrConexion, gTipoDocto, gTimeOut)
        oTipoDoc.Load()
        oTipoDoc.FindCorrelativo()
        gCorrelativo = oTipoDoc.Correlativo
    End Sub

End Class
