Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports welreLix

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Rebuilds the product detail of one document: every DoctoProdDetalle row of the document is
    ''' deleted, then copied again from the detail of the documents its lines came from. Both
    ''' statements go through one VSQL opened on Documento.ConexionGL with the class's Trans.
    ''' ReturnErr comes back as soon as either statement yields no reader, with the text ExecuteSql
    ''' placed in MsgErr. ReturnOk means both statements ran. A document whose lines have no origin
    ''' detail ends with no rows at all.
    ''' </summary>
    Public Function ActualizaDoctoDetalleProd(ByVal sEmpresa As String, ByVal sTipodocto As String, ByVal lCorrelativo As Long, ByRef MsgErr As String) As Char
        Dim VSQL As New welreLix.VSQL
        Dim DataReader As SqlDataReader
        Dim sSQL As String
        Dim mistring As New System.Text.StringBuilder
        Dim dt As DataTable
        Dim da As SqlDataAdapter
        Dim dr As DataRow

        VSQL.Open(Documento.ConexionGL, Trans)
        VSQL.ClearParameter()
        mistring.Remove(0, mistring.Length)
        ' The delete runs first so the later insert never meets rows left from an earlier pass and
        ' duplicates a line. Text keys have single quotes doubled to stay inside their literals.
        ' The correlativo is a Long written bare, so 1520 gives "correlativo = 1520".
        sSQL = "DELETE FROM DoctoProdDetalle  WHERE empresa = '$Empresa$' AND tipodocto = '$TipoDocto$' AND correlativo = $Corr$ "
        sSQL = Replace(sSQL, "$Empresa$", Replace(sEmpresa, "'", "''"))
        sSQL = Replace(sSQL, "$TipoDocto$", Replace(sTipodocto, "'", "''"))
        sSQL = Replace(sSQL, "$Corr$", lCorrelativo.ToString)
        mistring.Append(sSQL)
        VSQL.tSql = mistring.ToString
        DataReader = VSQL.ExecuteSql(MsgErr)

        ' When the delete fails, the insert is not attempted and the function stops at once.
        If IsNothing(DataReader) Then
            Return (ReturnErr)
        Else
            DataReader.Close()
            ' Each DocumentoD line of this document is joined to the DoctoProdDetalle row of its
            ' origin. The match uses company, TipoDoctoOrigen, CorrelativoOrigen and the same
            ' linea number. Empresa, TipoDocto, Correlativo, Linea and Cantidad come from the
            ' current line, so the copy is keyed to this document and carries its quantity.
            ' Comentario and the grouping columns come from the origin detail. A line without a
            ' matching origin row adds nothing.
            sSQL = "INSERT INTO DoctoProdDetalle " & _
                 "     (Empresa, TipoDocto, Correlativo, Linea, ProductoFinal, Descripcion, Cantidad, " & _
                 "     SecuenciaProd1, SecuenciaProd1Desc, Grupo1Titulo, Grupo1Producto, Grupo1CantidadAlto, Grupo1CantidadAncho, Grupo1Unidad, Grupo1Precio, " & _
                 "     SecuenciaProd2, SecuenciaProd2Desc, Grupo2Titulo, Grupo2Producto, Grupo2CantidadAlto, Grupo2CantidadAncho, Grupo2Unidad, Grupo2Precio, " & _
                 "     SecuenciaProd3, SecuenciaProd3Desc, Grupo3Titulo, Grupo3Producto, Grupo3CantidadAlto, Grupo3CantidadAncho, Grupo3Unidad, Grupo3Precio, " & _
                 "     Grupo4Producto, Grupo4Titulo, Grupo5Producto, Grupo5Titulo, Grupo6Producto, Grupo6Titulo, Grupo7Producto, Grupo7Titulo, Grupo8Producto, Grupo8Titulo, " & _
                 "     PrecioFinal, Comentario, Grupo1ValorNum, Grupo2ValorNum, Grupo3ValorNum, Grupo1AltoXAnchoMT2, Grupo2AltoXAnchoMT2, Grupo3AltoXAnchoMT2, " & _
                 "     CantidadMT2Total, CantidadMTLinealTotal) " & _
                 " SELECT dd.Empresa, dd.TipoDocto, dd.Correlativo, dd.Linea, ProductoFinal, Descripcion, dd.Cantidad, " & _
                 "     SecuenciaProd1, SecuenciaProd1Desc, Grupo1Titulo, Grupo1Producto, Grupo1CantidadAlto, Grupo1CantidadAncho, Grupo1Unidad, Grupo1Precio, " & _
                 "     SecuenciaProd2, SecuenciaProd2Desc, Grupo2Titulo, Grupo2Producto, Grupo2CantidadAlto, Grupo2CantidadAncho, Grupo2Unidad, Grupo2Precio, " & _
                 "     SecuenciaProd3, SecuenciaProd3Desc, Grupo3Titulo, Grupo3Producto, Grupo3CantidadAlto, Grupo3CantidadAncho, Grupo3Unidad, Grupo3Precio, " & _
                 "     Grupo4Producto, Grupo4Titulo, Grupo5Producto, Grupo5Titulo, Grupo6Producto, Grupo6Titulo, Grupo7Producto, Grupo7Titulo, Grupo8Producto, Grupo8Titulo, " & _
                 "     PrecioFinal, p.Comentario, Grupo1ValorNum, Grupo2ValorNum, Grupo3ValorNum, Grupo1AltoXAnchoMT2, Grupo2AltoXAnchoMT2, Grupo3AltoXAnchoMT2, " & _
                 "     CantidadMT2Total, CantidadMTLinealTotal " & _
                 " FROM DocumentoD dd " & _
                 " INNER JOIN DoctoProdDetalle p ON p.empresa=dd.Empresa AND p.tipodocto=dd.TipoDoctoOrigen AND p.correlativo=dd.CorrelativoOrigen " & _
                 "     AND p.linea=dd.linea " & _
                 " WHERE dd.empresa = '$Empresa$' AND dd.tipodocto = '$TipoDocto$' AND dd.correlativo = $Corr$ "
            sSQL = Replace(sSQL, "$Empresa$", Replace(sEmpresa, "'", "''"))
            sSQL = Replace(sSQL, "$TipoDocto$", Replace(sTipodocto, "'", "''"))
            sSQL = Replace(sSQL, "$Corr$", lCorrelativo.ToString)
            ' The builder is emptied so only the insert text is sent, not the delete appended to
            ' it.
            mistring.Remove(0, mistring.Length)
            mistring.Append(sSQL)
            VSQL.tSql = mistring.ToString
            DataReader = VSQL.ExecuteSql(MsgErr)

            If IsNothing(DataReader) Then
                Return (ReturnErr)
            Else
                DataReader.Close()
                Return (ReturnOk)
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads one value from a "key=value;key=value" string; the key match ignores case and a
    ''' missing key gives "". Example with StrKeys "A=1;BB=22" and Key "BB": the search text is
    ''' ";A=1;BB=22" and ";BB=" starts at 5, so sPos is 4, the place of the separator in StrKeys.
    ''' Adding Len(Key)+2 gives 8, the first "2". No later ";" exists, so ePos is 10 and Mid returns
    ''' "22".
    ''' </summary>
    Public Function GetTextElement(ByVal StrKeys As String, ByVal Key As String) As String
        Dim Ret As String
        Dim sPos As Integer
        Dim ePos As Integer
        ' The leading ";" lets the first pair match and stops a key from matching the tail of a
        ' longer one, such as "B" inside "BB=". For the first key sPos becomes 0, which still
        ' counts as a hit. Only a failed search (0 - 1 = -1) goes to the empty result.
        sPos = InStr(1, ";" & StrKeys, ";" & Key & "=", vbTextCompare) - 1
        If sPos < 0 Then
            Ret = ""
        Else
            sPos = sPos + Len(Key) + 2
            ePos = InStr(sPos, StrKeys, ";", vbTextCompare)
            ' The last pair has no closing ";", so its value runs to the end of the string. An
            ' empty value, such as A in "A=;B=2", gives ePos = sPos and returns "".
            If ePos = 0 Then ePos = Len(StrKeys) + 1
            Ret = Mid(StrKeys, sPos, ePos - sPos)
        End If
        Return (Ret)
    End Function

    ''' <summary>
    ''' Runs a procedure whose name is stored in Gen_Tabcod, found by company and by tipo equal to
    ''' SP. When the lookup reads no row, nothing is executed and ReturnOk is returned. The call
    ''' passes the current Documento's keys; for procedures other than Proyectos_SP it also passes
    ''' the number, date and salesperson. Errors raised while running it are sorted in the Catch
    ''' block. For most procedures, messages tagged as information or warning still count as
    ''' success, with their text left in MsgErr.
    ''' </summary>
    Public Function Exec_SP_Comision(ByRef MsgErr As String, ByVal SP As String) As Char
        Dim VSQL As New welreLix.VSQL
        Dim DataReader As SqlDataReader
        Dim sSQL As String
        Dim mistring As New System.Text.StringBuilder
        Dim dt As DataTable
        Dim da As SqlDataAdapter
        Dim dr As DataRow
        Dim NombreSP As String
        Dim MsgError As String
        'Obtengo el SP a ejecutar
        NombreSP = ""

        VSQL.Open(Documento.ConexionGL, Trans)
        VSQL.ClearParameter()
        mistring.Remove(0, mistring.Length)
        sSQL = "SELECT TOP 1 Codigo FROM Gen_Tabcod WHERE Empresa = '$Empresa$' AND tipo = '$SP$' "
        sSQL = Replace(sSQL, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
        sSQL = Replace(sSQL, "$SP$", Replace(SP, "'", "''"))
        mistring.Append(sSQL)
        VSQL.tSql = mistring.ToString
        DataReader = VSQL.ExecuteSql(MsgErr)

        If IsNothing(DataReader) = False Then
            If DataReader.Read = True Then
                ' The first column of the first row is the procedure name. It is later written
                ' into the EXECUTE text as is, without quotes.
                NombreSP = DataReader.Item(0)
                DataReader.Close()
            Else
                DataReader.Close()
                Exec_SP_Comision = ReturnOk
                Exit Function
            End If
        End If

        Try
            ' Option Compare Text makes this test ignore case, so any spelling of Proyectos_SP
            ' takes the three-argument form.
            If SP = "Proyectos_SP" Then
                sSQL = "EXECUTE $Nombre_SP$ '$Empresa$', '$TipoDocto$', '$Correlativo$' "
            Else
                sSQL = "EXECUTE $Nombre_SP$ '$Empresa$', '$TipoDocto$', '$Correlativo$', '$Numero$', '$Fecha$', '$Vendedor$' "
            End If
            sSQL = Replace(sSQL, "$Nombre_SP$", NombreSP)
            sSQL = Replace(sSQL, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
            sSQL = Replace(sSQL, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))
            sSQL = Replace(sSQL, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, 5))
            sSQL = Replace(sSQL, "$Numero$", FuncGeneral.Vb2Sql(Documento.Numero, 8))
            sSQL = Replace(sSQL, "$Fecha$", FuncGeneral.Vb2Sql(Documento.Fecha, 7))
            sSQL = Replace(sSQL, "$IdCtaCte$", FuncGeneral.Vb2Sql(Documento.IdCtacte, 8))
            sSQL = Replace(sSQL, "$Bodega$", FuncGeneral.Vb2Sql(Documento.Bodega, 8))
            sSQL = Replace(sSQL, "$Local$", FuncGeneral.Vb2Sql(Documento.CodLocal, 8))
            sSQL = Replace(sSQL, "$CentroCosto$", FuncGeneral.Vb2Sql(Documento.CentroCosto, 8))
            sSQL = Replace(sSQL, "$ListaPrecio$", FuncGeneral.Vb2Sql(Documento.ListaPrecio, 8))
            sSQL = Replace(sSQL, "$Moneda$", FuncGeneral.Vb2Sql(Documento.Moneda, 8))
            sSQL = Replace(sSQL, "$Paridad$", FuncGeneral.Vb2Sql(Documento.Paridad, 5))
            sSQL = Replace(sSQL, "$Neto$", FuncGeneral.Vb2Sql(Documento.Neto, 5))
            sSQL = Replace(sSQL, "$SubTotal$", FuncGeneral.Vb2Sql(Documento.Subtotal, 5))
            sSQL = Replace(sSQL, "$Vendedor$", FuncGeneral.Vb2Sql(Documento.Vendedor, 8))
            VSQL.ClearParameter()
            mistring.Remove(0, mistring.Length)
            mistring.Append(sSQL)
            VSQL.tSql = mistring.ToString
            DataReader = VSQL.ExecuteSql(MsgErr)

            ' A stored VSQL.oError is rethrown so the Catch block can classify it. With no reader
            ' and no stored error, the result is ReturnOk.
            If IsNothing(DataReader) = True Then
                If IsNothing(VSQL.oError) = False Then
                    Throw VSQL.oError
                End If
                Exec_SP_Comision = ReturnOk
                Exit Function
            ElseIf SP = "Proyectos_SP" Then
                ' Proyectos_SP reports through its first result value. A non-empty message without
                ' "monto proyectado" is handed back in MsgErr as a non-blocking ReturnOk. A
                ' message containing that phrase is thrown and ends as ReturnErr in the Catch
                ' block.
                If DataReader.Read Then MsgError = Trim(DataReader(0)) Else MsgError = ""
                DataReader.Close()
                If (MsgError = "") = False Then
                    If InStr(1, MsgError, "monto proyectado", vbTextCompare) = 0 Then
                        MsgErr = MsgError
                        Exec_SP_Comision = ReturnOk
                        Exit Function
                    End If
                    Throw New System.Exception(MsgError)
                Else
                    Exec_SP_Comision = ReturnOk
                    Exit Function
                End If
            Else
                ' Result rows of the other procedures are ignored; closing the reader is all that
                ' happens before ReturnOk.
                DataReader.Close()
            End If
            Exec_SP_Comision = ReturnOk
        Catch tException As Exception
            ' MsgErr now carries the exception text, replacing anything ExecuteSql put there.
            MsgErr = tException.Message
            'Ya me chupé la excepcion, 
            If SP = "PROYECTOS_SP" Then
                ' Option Compare Text makes "PROYECTOS_SP" equal "Proyectos_SP". Every error of
                ' that procedure, including the thrown "monto proyectado" message, therefore fails
                ' with the raw message and skips the tag check below.
                Exec_SP_Comision = ReturnErr
                Exit Function
            End If
            ' The driver prefixes are stripped before the tag check. Example: "37000:
            ' [Microsoft][ODBC SQL Server Driver][SQL Server][ADVERTENCIA] text" becomes
            ' "[ADVERTENCIA] text" and returns ReturnOk. A message with neither tag returns
            ' ReturnErr.
            MsgErr = Replace(MsgErr, "37000: [Microsoft][ODBC SQL Server Driver][SQL Server]", "")
            MsgErr = Replace(MsgErr, "01000: [Microsoft][ODBC SQL Server Driver][SQL Server]", "")
            If InStr(MsgErr, "[INFORMACION]", vbTextCompare) > 0 Then
                Exec_SP_Comision = ReturnOk
            ElseIf InStr(MsgErr, "[ADVERTENCIA]", vbTextCompare) > 0 Then
                Exec_SP_Comision = ReturnOk
            Else
                Exec_SP_Comision = ReturnErr
            End If
        End Try
    End Function

    ''' <summary>
    ''' Runs the copiaIdDoctoComercial procedure for the current Documento's company, type and
    ''' correlativo. Result rows are not read. When no reader comes back, the function returns
    ''' ReturnErr with the ExecuteSql text in MsgErr; otherwise it returns ReturnOk.
    ''' </summary>
    Public Function Exec_SP_copiaIdDoctoComercial(ByRef MsgErr As String, ByVal DoctoRequiereAprobacion As Boolean) As Char
        Dim VSQL As New welreLix.VSQL
        Dim DataReader As SqlDataReader
        Dim SP As String = "Execute copiaIdDoctoComercial '$Empresa$', '$TipoDocto$', '$Correlativo$' "
        Dim sSQL As String
        Dim mistring As New System.Text.StringBuilder
        Dim dt As DataTable
        Dim da As SqlDataAdapter
        Dim dr As DataRow

        VSQL.Open(Documento.ConexionGL, Trans)
        VSQL.ClearParameter()
        mistring.Remove(0, mistring.Length)

        'Se hace primero a nivel de BD porque si no daba error, el cual no capte
        sSQL = Replace(SP, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
        sSQL = Replace(sSQL, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))
        sSQL = Replace(sSQL, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, 5))
        mistring.Append(sSQL)
        VSQL.tSql = mistring.ToString
        DataReader = VSQL.ExecuteSql(MsgErr)

        If IsNothing(DataReader) = True Then
            'Error de BD, el error esta en msgerr
            Exec_SP_copiaIdDoctoComercial = ReturnErr
        Else
            DataReader.Close()
            Exec_SP_copiaIdDoctoComercial = ReturnOk
        End If
    End Function

    ''' <summary>
    ''' Asks FLXSP_ConceptoAprobacion for the approval outcome of the current Documento and writes
    ''' it to the documento row. The procedure gets the company, user, document keys, date, account,
    ''' total, current approval state and three flags. Its first row supplies Resultado,
    ''' EstadoAprobacion and Mensaje. The update then stores the modification user and time and the
    ''' new approval state, and it sets or clears the approver fields. ReturnErr is returned if
    ''' either statement yields no reader.
    ''' </summary>
    Public Function Exec_SP_Aprobacion(ByRef MsgErr As String, ByVal DoctoRequiereAprobacion As Boolean, ByVal Usuario As String, ByVal PermisosParam As String, ByVal SysAllowCentraliza As Boolean) As Char
        Dim VSQL As New welreLix.VSQL
        Dim DataReader As SqlDataReader
        Dim SP As String = "Execute FLXSP_ConceptoAprobacion '$Empresa$', '$Usr$', '$TipoDocto$', '$Correlativo$', '$Numero$', '$Fecha$', '$CtaCte$', '$DocTotal$', '$OutEstado$', '$IngresoDocto$', '$PermisoPC$', '$SysAllowCentraliza$' "
        Dim sSQL As String
        Dim mistring As New System.Text.StringBuilder
        Dim dt As DataTable
        Dim da As SqlDataAdapter
        Dim dr As DataRow
        Dim OutMsg As String
        Dim Est As String
        Dim Ok As Boolean
        Dim OutEstado As Boolean
        Dim Aprueba As Boolean

        VSQL.Open(Documento.ConexionGL, Trans)
        VSQL.ClearParameter()
        mistring.Remove(0, mistring.Length)

        Est = Documento.Aprobacion

        'Se hace primero a nivel de BD porque si no daba error, el cual no capte
        sSQL = Replace(SP, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
        sSQL = Replace(sSQL, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))
        sSQL = Replace(sSQL, "$Usr$", Replace(Usuario, "'", "''"))
        sSQL = Replace(sSQL, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, 5))
        sSQL = Replace(sSQL, "$Numero$", FuncGeneral.Vb2Sql(Documento.Numero, 8))
        sSQL = Replace(sSQL, "$Fecha$", FuncGeneral.Vb2Sql(Documento.Fecha, 8))
        sSQL = Replace(sSQL, "$CtaCte$", FuncGeneral.Vb2Sql(Documento.IdCtacte, 8))
        sSQL = Replace(sSQL, "$DocTotal$", FuncGeneral.Vb2Sql(Documento.total, 5))
        sSQL = Replace(sSQL, "$OutEstado$", FuncGeneral.Vb2Sql(Documento.Aprobacion, 8))
        ' IngresoDocto is always sent as 0 from this path.
        sSQL = Replace(sSQL, "$IngresoDocto$", "0")
        ' PermisoPC is 1 when "PC" appears anywhere in PermisosParam, ignoring case, so "AB;pc"
        ' gives 1 and "" gives 0. Replace turns IIf's result into text.
        sSQL = Replace(sSQL, "$PermisoPC$", IIf(InStr(1, PermisosParam, "PC", vbTextCompare) > 0, 1, 0))
        sSQL = Replace(sSQL, "$SysAllowCentraliza$", IIf(SysAllowCentraliza = True, 1, 0))

        mistring.Append(sSQL)
        VSQL.tSql = mistring.ToString
        DataReader = VSQL.ExecuteSql(MsgErr)

        If IsNothing(DataReader) = True Then
            'Error de BD, el error esta en msgerr
            Exec_SP_Aprobacion = ReturnErr
        Else
            If DataReader.Read Then
                ' Only Resultado "S" lets the procedure's EstadoAprobacion be stored; otherwise
                ' the update writes "P". Mensaje replaces MsgErr and drives the approver check
                ' below.
                Ok = (DataReader("Resultado") = "S")
                Est = DataReader("EstadoAprobacion")
                MsgErr = DataReader("Mensaje")
                DataReader.Close()
            End If

            ' 22 is the length of "Documento Aprobado por", so only a message beginning with that
            ' phrase records who approved and when. If the procedure returned no row, MsgErr keeps
            ' its earlier text and Ok stays False.
            Aprueba = (Left(MsgErr, 22) = "Documento Aprobado por")
            'Esta Ok, veo si es necesario actualizar el estado
            'La condicion es la misma de antes, para no borrar la aprobacion
            sSQL = "UPDATE documento " &
                   "SET fechamodif = '$FechaModif$', fechaumodif = '$FechaModif$', " &
                   "usuariomodif = '$UsuarioModif$', " &
                   "Aprobacion = '$APROBACION$', " &
                   "FechaAprueba = '$FechaAprueba$', UsuarioAprueba = '$UsuarioAprueba$' " &
                   " where empresa = '$Empresa$' and tipodocto = '$TipoDocto$' and correlativo = $Correlativo$"
            sSQL = Replace(sSQL, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
            sSQL = Replace(sSQL, "$TipoDocto$", FuncGeneral.Vb2Sql(Documento.TipoDocto, 8))
            sSQL = Replace(sSQL, "$Correlativo$", FuncGeneral.Vb2Sql(Documento.Correlativo, 5))
            ' Both modification columns receive the same timestamp text.
            sSQL = Replace(sSQL, "$FechaModif$", Now.ToString("dd/MM/yyyy HH:mm:ss"))
            sSQL = Replace(sSQL, "$APROBACION$", IIf(Ok, Est, "P"))
            sSQL = Replace(sSQL, "$UsuarioModif$", Replace(Usuario, "'", "''"))
            If Aprueba Then
                sSQL = Replace(sSQL, "$UsuarioAprueba$", Replace(Usuario, "'", "''"))
                sSQL = Replace(sSQL, "$FechaAprueba$", Now.ToString("dd/MM/yyyy HH:mm:ss"))
            Else
                ' When the message is not an approval, the approver and approval date are written
                ' as empty strings, so earlier values are cleared.
                sSQL = Replace(sSQL, "$UsuarioAprueba$", "")
                sSQL = Replace(sSQL, "$FechaAprueba$", "")
            End If
            'Hay que hacer este update
            mistring.Remove(0, mistring.Length)
            mistring.Append(sSQL)
            VSQL.tSql = mistring.ToString
            ' The update runs even when the procedure gave no row. Only the update's own failure
            ' decides ReturnErr at this point.
            DataReader = VSQL.ExecuteSql(MsgErr)

            If IsNothing(DataReader) = True Then
                'Error de BD, el error esta en msgerr
                Exec_SP_Aprobacion = ReturnErr
            Else
                DataReader.Close()
                Exec_SP_Aprobacion = ReturnOk
            End If

        End If
    End Function

    ''' <summary>
    ''' Copies the stored files of one analysis from an origin document into blob_Documentos rows of
    ''' a target document, giving each copy the supplied file name. The company of both the inserted
    ''' and the selected rows comes from Documento.Empresa. True means a reader came back. False
    ''' means the insert failed, with the reason in MsgErr.
    ''' </summary>
    Private Function CopiaBlobPrecedenteDocumento(ByRef MsgErr As String, ByVal Empresa As String, ByVal Tipodocto As String, ByVal TipodoctoO As String,
                                      ByVal correlativo As Double, ByVal CorrelativoO As Double, ByVal Analisis As String, ByVal fileName As String) As Boolean
        Dim VSQL As New welreLix.VSQL
        Dim DataReader As SqlDataReader
        Dim sSQL As String, sSQL2 As String
        Dim mistring As New System.Text.StringBuilder
        Dim da As SqlDataAdapter
        Dim dr As DataRow

        VSQL.Open(Documento.ConexionGL, Trans)
        VSQL.ClearParameter()
        mistring.Remove(0, mistring.Length)

        sSQL = " INSERT blob_Documentos (empresa,tipodocto, correlativo, analisis,fname, blobimg) " &
              "select '$Empresa$','$Tipodocto$', $correlativo$, '$analisis$', '$filename$', BLOBimg  " &
              "from blob_documentoS " &
              "where empresa = '$Empresa$' and Tipodocto = '$TipodoctoO$' and correlativo = $CorrelativoO$ " &
              "  and analisis = '$Analisis$'"
        ' The template spells some placeholders in other cases ($Tipodocto$, $analisis$,
        ' $correlativo$). Under Option Compare Text, Replace ignores case and still fills them.
        ' "$TipoDocto$" cannot hit "$TipodoctoO$" because an "O" stands where its closing "$"
        ' would be, so the origin key survives for its own replacement.
        sSQL = Replace(sSQL, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
        sSQL = Replace(sSQL, "$TipoDocto$", FuncGeneral.Vb2Sql(Tipodocto, 8))
        sSQL = Replace(sSQL, "$TipoDoctoO$", FuncGeneral.Vb2Sql(TipodoctoO, 8))
        sSQL = Replace(sSQL, "$Analisis$", FuncGeneral.Vb2Sql(Analisis, 8))
        sSQL = Replace(sSQL, "$Correlativo$", FuncGeneral.Vb2Sql(correlativo, 5))
        sSQL = Replace(sSQL, "$CorrelativoO$", FuncGeneral.Vb2Sql(CorrelativoO, 5))
        sSQL = Replace(sSQL, "$filename$", FuncGeneral.Vb2Sql(fileName, 8))
        mistring.Append(sSQL)
        VSQL.tSql = mistring.ToString
        DataReader = VSQL.ExecuteSql(MsgErr)
        If IsNothing(DataReader) Then
            CopiaBlobPrecedenteDocumento = False
        Else
            DataReader.Close()
            CopiaBlobPrecedenteDocumento = True
        End If
    End Function

    ''' <summary>
    ''' Does the same copy for line attachments in blob_DocumentosD: rows of origin line lineaO with
    ''' the given product and analysis become rows of line Linea in the target document. The product
    ''' is both the filter and the copied value, so each attachment stays tied to the same product.
    ''' </summary>
    Private Function CopiaBlobPrecedenteDocumentoD(ByRef MsgErr As String, ByVal Empresa As String, ByVal Tipodocto As String, ByVal TipodoctoO As String,
                                          ByVal correlativo As Double, ByVal CorrelativoO As Double, ByVal Linea As Double, ByVal lineaO As Double, ByVal producto As String,
                                          ByVal Analisis As String, ByVal fileName As String) As Boolean
        Dim VSQL As New welreLix.VSQL
        Dim DataReader As SqlDataReader
        Dim sSQL As String, sSQL2 As String
        Dim mistring As New System.Text.StringBuilder
        Dim da As SqlDataAdapter
        Dim dr As DataRow

        VSQL.Open(Documento.ConexionGL, Trans)
        VSQL.ClearParameter()
        mistring.Remove(0, mistring.Length)

        sSQL = " INSERT blob_DocumentosD (empresa,tipodocto, correlativo,producto,linea, analisis,fname, blobimg) " &
              "select '$Empresa$','$Tipodocto$', $correlativo$,'$producto$', $linea$, '$analisis$', '$filename$', BLOBimg  " &
              "from blob_documentoSD " &
              "where empresa = '$Empresa$' and Tipodocto = '$TipodoctoO$' and correlativo = $CorrelativoO$ " &
              "and producto = '$producto$' and linea = $LineaO$ and analisis = '$Analisis$'"
        ' As in the header copy, case-insensitive Replace fills $producto$, $linea$ and the other
        ' lower-case keys. "$Linea$" leaves "$LineaO$" alone, since "O" follows where "$" would.
        sSQL = Replace(sSQL, "$Empresa$", FuncGeneral.Vb2Sql(Documento.Empresa, 8))
        sSQL = Replace(sSQL, "$TipoDocto$", FuncGeneral.Vb2Sql(Tipodocto, 8))
        sSQL = Replace(sSQL, "$TipoDoctoO$", FuncGeneral.Vb2Sql(TipodoctoO, 8))
        sSQL = Replace(sSQL, "$Analisis$", FuncGeneral.Vb2Sql(Analisis, 8))
        sSQL = Replace(sSQL, "$Correlativo$", FuncGeneral.Vb2Sql(correlativo, 5))
        sSQL = Replace(sSQL, "$CorrelativoO$", FuncGeneral.Vb2Sql(CorrelativoO, 5))
        sSQL = Replace(sSQL, "$filename$", FuncGeneral.Vb2Sql(fileName, 8))
        sSQL = Replace(sSQL, "$Producto$", FuncGeneral.Vb2Sql(producto, 8))
        sSQL = Replace(sSQL, "$Linea$", FuncGeneral.Vb2Sql(Linea, 5))
        sSQL = Replace(sSQL, "$LineaO$", FuncGeneral.Vb2Sql(lineaO, 5))
        mistring.Append(sSQL)
        VSQL.tSql = mistring.ToString
        DataReader = VSQL.ExecuteSql(MsgErr)
        If IsNothing(DataReader) Then
            CopiaBlobPrecedenteDocumentoD = False
        Else
            DataReader.Close()
            CopiaBlobPrecedenteDocumentoD = True
        End If
    End Function

End Class
