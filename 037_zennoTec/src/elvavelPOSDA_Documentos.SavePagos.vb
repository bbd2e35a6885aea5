' Saves a document's header and payment lines to SQL Server. Each step fills $Name$ placeholders
' in a SQL text template with values from Documento, then runs the statement through a VSQL object
' opened on Documento.ConexionGL with the shared Trans. Program_Write_Locked updates the header
' only if FechaModif still matches the stamp read earlier, then aligns the Vigente flag of the
' DocumentoD lines, then optionally stamps a new modification date. SavePagos rewrites every
' DocumentoP row once any payment is new or changed, while SavePagos2 deletes, updates and inserts
' row by row. Under Option Compare Text, the = tests and the Replace calls here ignore case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ElvavelGeneral
Imports welreLix
Imports System.Data.SqlClient
Imports brimeMex.brimeMex
Imports System.Text

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Runs up to three statements in order: header update, DocumentoD Vigente update, modification
    ''' stamp. It returns ReturnErr as soon as ExecuteSql gives back no reader or the header update
    ''' touches no row. DoctoModif only controls the third statement.
    ''' </summary>
    Public Function Program_Write_Locked(ByRef MsgErr As String, ByVal DoctoModif As Boolean) As Char
        Dim OBD As New VSQL
        Dim SysStampExp, SysStamp As String
        Dim sqltext As String
        Dim MiReader As SqlClient.SqlDataReader
        Dim sb As New StringBuilder
        Dim fechaActual As String

        ' FechaModif is rendered in style 121 so it can be compared as text with
        ' Documento.SysStamp. The header update then succeeds only if nobody changed the row since
        ' that stamp was read.
        SysStampExp = "convert(varchar(30), FechaModif, 121)"
        fechaActual = "GetDate()"

        ' Every statement in this method shares this connection and the Trans object, so they run
        ' in the same context as the other saves in the class.
        OBD.Open(Documento.ConexionGL, Trans)
        OBD.ClearParameter()

        sqltext = "UPDATE Documento SET " & _
                "Comentario1='$Comentario1$', " & _
        "Comentario2='$Comentario2$', " & _
        "Comentario3='$Comentario3$', " & _
        "Comentario4='$Comentario4$', " & _
        "Vigencia='$Vigencia$' " & _
        ", UsuarioCierre= $usuarioCierre$, fechaCierre= $fechaCierre$ $Centraliza$ " & _
        "WHERE " & _
              "Empresa = '$Empresa$' " & _
        "and TipoDocto = '$TipoDocto$' " & _
        "and Correlativo = $Correlativo$ " & _
        "and $SysStampExp$ = '$SysStamp$' "
        ' The expression goes in before the stamp value, so a stamp holding placeholder-like text
        ' can't be expanded again by the later Replace calls.
        sqltext = Replace(sqltext, "$SysStampExp$", SysStampExp)
        sqltext = Replace(sqltext, "$SysStamp$", FuncGeneral.Vb2Sql(Documento.SysStamp, TIPO_STRING))
        sqltext = Replace(sqltext, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TIPO_STRING))
        sqltext = Replace(sqltext, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, TIPO_STRING))
        sqltext = Replace(sqltext, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, TIPO_NUMBER))
        ' Comentario is split into four 255-character slices starting at 1, 256, 511 and 766. A
        ' 600-character comment fills Comentario1 and Comentario2 in full and puts 90 characters
        ' in Comentario3. Comentario4 is empty, and anything past character 1020 is not written.
        sqltext = Replace(sqltext, "$Comentario1$", FuncGeneral.Vb2Sql(Mid(Documento.Comentario, 1, 255), TIPO_STRING))
        sqltext = Replace(sqltext, "$Comentario2$", FuncGeneral.Vb2Sql(Mid(Documento.Comentario, 256, 255), TIPO_STRING))
        sqltext = Replace(sqltext, "$Comentario3$", FuncGeneral.Vb2Sql(Mid(Documento.Comentario, 511, 255), TIPO_STRING))
        sqltext = Replace(sqltext, "$Comentario4$", FuncGeneral.Vb2Sql(Mid(Documento.Comentario, 766, 255), TIPO_STRING))
        sqltext = Replace(sqltext, "$Vigencia$", FuncGeneral.Vb2Sql(Documento.Vigencia, TIPO_STRING))
        ' Closing data is written only when Vigencia is "N" and Save_Vigencia is "S". Because
        ' Replace ignores case here, $fechacierre$ fills the $fechaCierre$ slot in the template.
        If (Documento.Vigencia = "N") And (Documento.Save_Vigencia = "S") Then
            sqltext = Replace(sqltext, "$UsuariofechacierreI$" _
                                , ",UsuarioCierre, fechaCierre ")
            sqltext = Replace(sqltext, "$UsuariofechacierreI2$" _
                                , " , '" & FuncGeneral.Vb2Sql(Documento.Usuario, TIPO_STRING) & "' , " & fechaActual)
            sqltext = Replace(sqltext, "$usuarioCierre$", "'" & FuncGeneral.Vb2Sql(Documento.Usuario, TIPO_STRING) & "'")
            sqltext = Replace(sqltext, "$fechacierre$", FuncGeneral.Vb2Sql(fechaActual, TIPO_STRING))
        Else
            ' In every other case the SET assigns UsuarioCierre and fechaCierre to themselves, so
            ' the template stays valid and the stored closing data is kept.
            sqltext = Replace(sqltext, "$UsuariofechacierreI$", " ")
            sqltext = Replace(sqltext, "$UsuariofechacierreI2$", " ")
            sqltext = Replace(sqltext, "$usuarioCierre$", "usuariocierre")
            sqltext = Replace(sqltext, "$fechacierre$", "fechacierre")
        End If

        ' Centraliza is reset to 'N' only when Save_Centraliza is "S" and Vigencia is "A".
        ' Otherwise the placeholder is removed and the column is left alone.
        If (Documento.Save_Centraliza = "S") And (Documento.Vigencia = "A") Then
            sqltext = Replace(sqltext, "$Centraliza$", ", Centraliza = 'N' ")
        Else
            sqltext = Replace(sqltext, "$Centraliza$", "")
        End If


        sb.Remove(0, sb.Length)
        sb.Append(sqltext)
        OBD.tSql = sb.ToString
        ' The reader is closed before RecordsAffected is read. An update statement returns no
        ' rows, so the count is the only result used.
        MiReader = OBD.ExecuteSql(MsgErr)

        If IsNothing(MiReader) Then Return ReturnErr

        MiReader.Close()

        ' Zero rows means no row matched both the key and the stamp, which the code reports as a
        ' change by another user. For example, if SysStamp was read at 10:00:00.000 and another
        ' save moved FechaModif to 10:05:00.000, the WHERE fails and this message is returned.
        If MiReader.RecordsAffected = 0 Then
            MsgErr = "El documento fue modificado por otro usuario"
            Return ReturnErr
        End If

        'Actualizo la vigencia en DocumentoD
        If Documento.Vigencia = "A" Then
            ' Vigente on the lines follows the header: 'A' when Vigencia is "A", 'P' when
            ' Aprobacion is not "S", and 'S' otherwise. The Vigente<> filter skips lines that
            ' already hold the target value.
            sqltext = "UPDATE DocumentoD " & _
                "SET Vigente='A' "
            sqltext += "WHERE Empresa = '$Empresa$' " & _
                   "and TipoDocto = '$TipoDocto$' " & _
                   "and Correlativo = $Correlativo$ " & _
            "and Vigente<>'A' "
        ElseIf Documento.Aprobacion <> "S" Then
            sqltext = "UPDATE DocumentoD " & _
                "SET Vigente='P' " & _
                "WHERE Empresa = '$Empresa$' " & _
                   "and TipoDocto = '$TipoDocto$' " & _
                   "and Correlativo = $Correlativo$ " & _
                   "and Vigente<>'P' "
        Else
            sqltext = "UPDATE DocumentoD SET Vigente='S' " & _
              "WHERE Empresa = '$Empresa$' " & _
                 "and TipoDocto = '$TipoDocto$' " & _
                 "and Correlativo = $Correlativo$ " & _
                 "and Vigente<>'S' "
        End If

        ' The three line-update templates share the same key placeholders, so one set of Replace
        ' calls serves whichever branch was chosen.
        sqltext = Replace(sqltext, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TIPO_STRING))
        sqltext = Replace(sqltext, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, TIPO_STRING))
        sqltext = Replace(sqltext, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, TIPO_NUMBER))

        sb.Remove(0, sb.Length)
        sb.Append(sqltext)
        OBD.tSql = sb.ToString
        MiReader = OBD.ExecuteSql(MsgErr)

        If IsNothing(MiReader) Then Return ReturnErr

        MiReader.Close()
        'Actualizo la Fecha de Modificación

        If Not Documento.BNuevo And DoctoModif Then

            ' Runs only for a document that already existed, and only when the caller reports a
            ' change. Moving FechaModif here means any other session still holding the old stamp
            ' will fail the check above on its next save.
            sqltext = "update documento " & _
                " set fechamodif = '$FechaModif$', fechaumodif = '$FechaModif$', usuariomodif = '$UsuarioModif$' " & _
                "where empresa = '$Empresa$' " & _
                  "and tipodocto = '$TipoDocto$' " & _
                  "and correlativo = $Correlativo$"

            sqltext = Replace(sqltext, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TIPO_STRING))
            sqltext = Replace(sqltext, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, TIPO_STRING))
            sqltext = Replace(sqltext, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, TIPO_NUMBER))
            ' The quotes are replaced together with the placeholder, so GetDate() reaches SQL as a
            ' function call and not as a text literal.
            sqltext = Replace(sqltext, "'$FechaModif$'", fechaActual)
            sqltext = Replace(sqltext, "$UsuarioModif$", FuncGeneral.Vb2Sql(Documento.Usuario, TIPO_STRING))

            sb.Remove(0, sb.Length)
            sb.Append(sqltext)
            OBD.tSql = sb.ToString
            MiReader = OBD.ExecuteSql(MsgErr)

            If IsNothing(MiReader) Then Return ReturnErr
            MiReader.Close()
        End If

        ' Reached only after every executed statement returned a reader and the header update
        ' touched at least one row.
        Program_Write_Locked = ReturnOk

    End Function

    ''' <summary>
    ''' For an existing document, runs three passes over Pagos, PagosT and PagosE: deletes, then
    ''' updates, then inserts. Lines whose LineaTipo changed are first moved into the Deleted
    ''' collections, so their old rows are removed and they are written again as new. A new document
    ''' goes straight to the insert pass. It stops at the first ReturnErr.
    ''' </summary>
    Public Function SavePagos2(ByRef msgErr As String) As Char

        Dim OBD As New VSQL
        Dim sqltext As String
        Dim MiReader As System.Data.SqlClient.SqlDataReader
        Dim sb As New StringBuilder

        Dim line As Long

        OBD.Open(Documento.ConexionGL, Trans)
        OBD.ClearParameter()

        ' LlenarColeccionEliminados must run before the delete pass so the Deleted collections
        ' hold the lines whose LineaTipo changed.
        If Not Documento.BNuevo Then
            If Documento.Pagos.Count > 0 Then LlenarColeccionEliminados(Documento.Pagos, Documento.DeletedPagos)

            If Documento.PagosT.Count > 0 Then LlenarColeccionEliminados(Documento.PagosT, Documento.DeletedPagosT)

            If Documento.PagosE.Count > 0 Then LlenarColeccionEliminados(Documento.PagosE, Documento.DeletedPagosE)

            ' The key is filled once for the whole document, and $Linea$ is left open for each
            ' row. The same template serves all three Deleted collections.
            sqltext = "DELETE FROM $DOCUMENTOP$ " & _
                      "WHERE Empresa = '$Empresa$' " & _
                         "and TipoDocto = '$TipoDocto$' " & _
                         "and Correlativo = $Correlativo$ " & _
                         "and Linea = $Linea$ "

            sqltext = Replace(sqltext, "$DOCUMENTOP$", "Documentop")
            sqltext = Replace(sqltext, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TIPO_STRING))
            sqltext = Replace(sqltext, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, TIPO_STRING))
            sqltext = Replace(sqltext, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, TIPO_NUMBER))

            If (Documento.DeletedPagos.Count > 0) Then
                ' line has not been assigned yet here and is still 0. Numbering only starts at the
                ' insert pass below.
                If GrabarDatosPago("D", Documento.DeletedPagos, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
            End If

            If (Documento.DeletedPagosT.Count > 0) Then
                If GrabarDatosPago("D", Documento.DeletedPagosT, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
            End If

            If (Documento.DeletedPagosE.Count > 0) Then
                If GrabarDatosPago("D", Documento.DeletedPagosE, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
            End If

            ' Only the document key is filled here. $Linea$ and every payment field stay as
            ' placeholders to be filled per row from each payment.
            sqltext = "UPDATE $DOCUMENTOP$ " & _
                      "SET CodigoPago='$CodigoPago$', " & _
                           "TipoPago='$TipoPago$', " & _
                           "FechaVcto='$FechaVcto$', " & _
                           "Monto=$Monto$, " & _
                           "MontoIngreso=$MontoIngreso$, " & _
                           "TipoDoctoPago='$TipoDoctoPago$', " & _
                           "NroDoctoPago='$NroDoctoPago$', " & _
                           "Cuenta='$Cuenta$', " & _
                           "MontoBimoneda = $MontoBimoneda$," & _
                           "Entidad='$Entidad$' , " & _
                           "CuentaPago = '$CuentaPago$' ," & _
                           "FechaVctoTarjeta= '$FechaVctoTarjeta$', " & _
                           "PropietarioTarjeta = '$PropietarioTarjeta$' ," & _
                           "NumAutoriza = '$NumAutoriza$', " & _
                           "FechaVctoDocto = '$FechaVctoDocto$', " & _
                           "RutComprador = '$RutComprador$', " & _
                           "RutGirador = '$RutGirador$' , " & _
                           "Monedapago = '$MonedaPago$', " & _
                           "ParidadPago = $ParidadPago$, " & _
                           "MontoPago = $MontoPago$ , " & _
                           "ValorGenerico = '$ValorGenerico$' " & _
                      "WHERE Empresa = '$Empresa$' " & _
                         "and TipoDocto = '$TipoDocto$' " & _
                         "and Correlativo = $Correlativo$ " & _
                         "and Linea = $Linea$ "

            sqltext = Replace(sqltext, "$DOCUMENTOP$", "Documentop")
            sqltext = Replace(sqltext, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TIPO_STRING))
            sqltext = Replace(sqltext, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, TIPO_STRING))
            sqltext = Replace(sqltext, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, TIPO_NUMBER))

            ' Runs after the deletes, so a line moved into a Deleted collection, now flagged
            ' BNuevo, is not treated as an existing row here.
            If (Documento.Pagos.Count > 0) Then
                If GrabarDatosPago("U", Documento.Pagos, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
            End If

            If (Documento.PagosT.Count > 0) Then
                If GrabarDatosPago("U", Documento.PagosT, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
            End If

            If (Documento.PagosE.Count > 0) Then
                If GrabarDatosPago("U", Documento.PagosE, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
            End If

        End If

        ' This insert template lists the same columns as the UPDATE above, plus Linea and
        ' LineaTipo.
        sqltext = "INSERT INTO $DOCUMENTOP$ ( Empresa, TipoDocto, " & _
                          "Correlativo, Linea, LineaTipo, CodigoPago, TipoPago, " & _
                          "FechaVcto, Monto, MontoIngreso, " & _
                          "TipoDoctoPago, NroDoctoPago, " & _
                          "Cuenta, MontoBimoneda,Entidad, " & _
                            "NumAutoriza, CuentaPago, FechaVctoTarjeta, PropietarioTarjeta, " & _
                            "FechaVctoDocto, RutComprador, RutGirador," & _
                                    "MonedaPago, MontoPago, ParidadPago, ValorGenerico " & _
                                     ") " & _
                  "VALUES ( " & _
                                "'$Empresa$', " & _
                                "'$TipoDocto$', " & _
                                "$Correlativo$, " & _
                                "$Linea$," & _
                                "$LineaTipo$, " & _
                                "'$CodigoPago$', " & _
                                "'$TipoPago$', " & _
                                "'$FechaVcto$', " & _
                                "$Monto$, " & _
                                "$MontoIngreso$, " & _
                                "'$TipoDoctoPago$', " & _
                                "'$NroDoctoPago$', " & _
                                "'$Cuenta$', " & _
                                "$MontoBimoneda$," & _
                                "'$Entidad$', " & _
                                "'$NumAutoriza$', " & _
                                "'$CuentaPago$'," & _
                                "'$FechaVctoTarjeta$', " & _
                                "'$PropietarioTarjeta$', " & _
                                "'$FechaVctoDocto$', " & _
                                "'$RutComprador$', " & _
                                "'$RutGirador$'," & _
                                            "'$MonedaPago$', " & _
                                            "$MontoPago$, " & _
                                            "$ParidadPago$, " & _
                                            "'$ValorGenerico$') "

        sqltext = Replace(sqltext, "$DOCUMENTOP$", "Documentop")
        sqltext = Replace(sqltext, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TIPO_STRING))
        sqltext = Replace(sqltext, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, TIPO_STRING))
        sqltext = Replace(sqltext, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, TIPO_NUMBER))

        ' Numbering restarts at 1 and is passed ByRef through all three collections, so PagosT and
        ' PagosE continue after the Pagos numbers.
        line = 1
        If (Documento.Pagos.Count > 0) Then
            If GrabarDatosPago("I", Documento.Pagos, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
        End If

        If (Documento.PagosT.Count > 0) Then
            If GrabarDatosPago("I", Documento.PagosT, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
        End If
        If (Documento.PagosE.Count > 0) Then
            If GrabarDatosPago("I", Documento.PagosE, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
        End If

        Return ReturnOk

    End Function

    ''' <summary>
    ''' For an existing document, does nothing unless ModificacionPago finds a new or changed
    ''' payment. In that case it deletes all DocumentoP rows of the document and rewrites them
    ''' through the insert pass. A new document skips the check and is inserted directly.
    ''' </summary>
    Public Function SavePagos(ByRef msgErr As String) As Char

        Dim OBD As New VSQL
        Dim sqltext As String
        Dim MiReader As System.Data.SqlClient.SqlDataReader
        Dim sb As New StringBuilder

        Dim line As Long

        OBD.Open(Documento.ConexionGL, Trans)
        OBD.ClearParameter()

        If Not Documento.BNuevo Then

            ' One new or changed payment in any of the three collections is enough to trigger the
            ' full delete and rewrite.
            If ModificacionPago(Documento.Pagos, Documento.PagosT, Documento.PagosE) Then
                'Paso 2 y 3 grabar eliminados
                sqltext = "DELETE FROM $DOCUMENTOP$ " & _
                          "WHERE Empresa = '$Empresa$' " & _
                             "and TipoDocto = '$TipoDocto$' " & _
                             "and Correlativo = $Correlativo$  "

                ' Unlike SavePagos2, this delete has no Linea condition, so it removes every
                ' payment row of the document in one statement.
                sqltext = Replace(sqltext, "$DOCUMENTOP$", "DocumentoP")
                sqltext = Replace(sqltext, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TIPO_STRING))
                sqltext = Replace(sqltext, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, TIPO_STRING))
                sqltext = Replace(sqltext, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, TIPO_NUMBER))
                If Ejecutar(sqltext, OBD, msgErr) = ReturnErr Then Return ReturnErr

            Else
                'No ha existido modificacion
                Return ReturnOk
            End If

        End If

        ' Same insert template as in SavePagos2, filled with the document key here and per row
        ' later.
        sqltext = "INSERT INTO $DOCUMENTOP$ ( Empresa, TipoDocto, " & _
                          "Correlativo, Linea, LineaTipo, CodigoPago, TipoPago, " & _
                          "FechaVcto, Monto, MontoIngreso, " & _
                          "TipoDoctoPago, NroDoctoPago, " & _
                          "Cuenta, MontoBimoneda,Entidad, " & _
                            "NumAutoriza, CuentaPago, FechaVctoTarjeta, PropietarioTarjeta, " & _
                            "FechaVctoDocto, RutComprador, RutGirador," & _
                                    "MonedaPago, MontoPago, ParidadPago, ValorGenerico " & _
                                     ") " & _
                  "VALUES ( " & _
                                "'$Empresa$', " & _
                                "'$TipoDocto$', " & _
                                "$Correlativo$, " & _
                                "$Linea$," & _
                                "$LineaTipo$, " & _
                                "'$CodigoPago$', " & _
                                "'$TipoPago$', " & _
                                "'$FechaVcto$', " & _
                                "$Monto$, " & _
                                "$MontoIngreso$, " & _
                                "'$TipoDoctoPago$', " & _
                                "'$NroDoctoPago$', " & _
                                "'$Cuenta$', " & _
                                "$MontoBimoneda$," & _
                                "'$Entidad$', " & _
                                "'$NumAutoriza$', " & _
                                "'$CuentaPago$'," & _
                                "'$FechaVctoTarjeta$', " & _
                                "'$PropietarioTarjeta$', " & _
                                "'$FechaVctoDocto$', " & _
                                "'$RutComprador$', " & _
                                "'$RutGirador$'," & _
                                            "'$MonedaPago$', " & _
                                            "$MontoPago$, " & _
                                            "$ParidadPago$, " & _
                                            "'$ValorGenerico$') "

        sqltext = Replace(sqltext, "$DOCUMENTOP$", "DocumentoP")
        sqltext = Replace(sqltext, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, TIPO_STRING))
        sqltext = Replace(sqltext, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, TIPO_STRING))
        sqltext = Replace(sqltext, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, TIPO_NUMBER))

        ' Pagos, PagosT and PagosE are passed to the insert step here, each row under its own Linea.
        line = 1
        If (Documento.Pagos.Count > 0) Then
            If GrabarDatosPago("I", Documento.Pagos, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
        End If

        If (Documento.PagosT.Count > 0) Then
            If GrabarDatosPago("I", Documento.PagosT, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
        End If
        If (Documento.PagosE.Count > 0) Then
            If GrabarDatosPago("I", Documento.PagosE, sqltext, OBD, msgErr, line) = ReturnErr Then Return ReturnErr
        End If

        Return ReturnOk

    End Function

    ''' <summary>
    ''' Moves each existing line whose LineaTipo differs from Save_LineaTipo into ColPagoDel and
    ''' flags it BNuevo. The same object then sits in both collections. Branches that act only on
    ''' new lines, such as the "I" branch of GrabarDatosPago2, will pick it up, and the "U" branch
    ''' there will skip it.
    ''' </summary>
    Private Sub LlenarColeccionEliminados(ByVal colPago As Collection, ByRef ColPagoDel As Collection)

        For Each Pago In colPago
            With Pago
                ' Example: an existing line with LineaTipo 2 and Save_LineaTipo 1 is moved. One
                ' with both values at 1, or one already new, is left as is.
                If Not .BNuevo And Not (.LineaTipo = .Save_LineaTipo) Then
                    .BNuevo = True
                    ColPagoDel.Add(Pago)
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Returns True at the first payment in Pagos, PagosT or PagosE that is new or for which
    ''' SysPagosModif is true. It returns False when all three collections are empty or unchanged.
    ''' </summary>
    Private Function ModificacionPago(ByVal colPago As Collection, ByVal colPagoT As Collection, ByVal colPagoE As Collection) As Boolean

        For Each Pago In colPago
            With Pago
                ' And and Or do not short-circuit, so SysPagosModif is called for new payments
                ' too, even though .BNuevo alone would decide the result.
                If (Not .BNuevo And (SysPagosModif(Pago))) Or .BNuevo Then
                    Return True
                End If
            End With

        Next

        For Each Pago In colPagoT
            With Pago
                If (Not .BNuevo And (SysPagosModif(Pago))) Or .BNuevo Then
                    Return True
                End If
            End With

        Next

        For Each Pago In colPagoE
            With Pago
                If (Not .BNuevo And (SysPagosModif(Pago))) Or .BNuevo Then
                    Return True
                End If
            End With

        Next

        ' Reached only after every payment in all three collections was checked and none was new
        ' or modified.
        Return False

    End Function

    ''' <summary>
    ''' Runs the template once per payment, by mode: "D" deletes by Save_Linea, "U" updates existing
    ''' modified lines, and "I" inserts new lines with fresh numbers. line is ByRef, so numbering
    ''' carries over between calls. On the first failed Ejecutar it returns ReturnErr and leaves the
    ''' rest unprocessed.
    ''' </summary>
    Private Function GrabarDatosPago2(ByVal Tipo As String, ByVal Colpago As Collection, ByVal sqltext As String, ByVal OBD As VSQL, ByRef MsgErr As String, ByRef line As Long) As String
        Dim sqlLocal As String
        Dim Resultado As Integer

        If Tipo = "D" Then
            For Each Pago In Colpago
                With Pago
                    ' Each row works on a fresh copy, so the placeholders in sqltext stay intact
                    ' for the next payment.
                    sqlLocal = sqltext

                    ' The delete is keyed on Save_Linea, not Linea, because the "I" branch
                    ' reassigns Linea. The row to remove is the one under the number it was stored
                    ' with.
                    sqlLocal = Replace(sqlLocal, "$Linea$", FuncGeneral.Vb2Sql(.Save_Linea, 20))

                    If Ejecutar(sqlLocal, OBD, MsgErr) = ReturnErr Then
                        GrabarDatosPago2 = ReturnErr
                        Exit Function
                    End If
                End With
            Next
        End If

        If Tipo = "U" Then
            For Each Pago In Colpago
                With Pago
                    ' Only payments that existed before and are flagged Modificado are updated.
                    ' New ones, including those moved by LlenarColeccionEliminados, are left for
                    ' the insert pass.
                    If Not .BNuevo And (.Modificado) Then
                        sqlLocal = sqltext

                        DATOSPAGO(sqlLocal, Pago)

                        If Ejecutar(sqlLocal, OBD, MsgErr) = ReturnErr Then
                            GrabarDatosPago2 = ReturnErr
                            Exit Function
                        End If
                    End If
                End With
            Next
        End If

        If Tipo = "I" Then
            For Each Pago In Colpago
                With Pago
                    If .BNuevo Then

                        sqlLocal = sqltext

                        ' Linea is written back to the payment object, so after the save it holds
                        ' the number the row was inserted under.
                        .Linea = line

                        DATOSPAGO(sqlLocal, Pago)
                        If Ejecutar(sqlLocal, OBD, MsgErr) = ReturnErr Then
                            GrabarDatosPago2 = ReturnErr
                            Exit Function
                        End If
                    End If
                    ' line advances for every payment, new or not, so existing lines keep their
                    ' slot. In [existing, new, new] starting at 1, the new lines get 2 and 3, and
                    ' line ends at 4 for the next collection.
                    line += 1

                End With
            Next
        End If


    End Function
End Class
