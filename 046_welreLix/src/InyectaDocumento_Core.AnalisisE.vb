' Imports a workbook's first sheet through the ACE OLE DB provider into a DataTable, then either
' updates or validates database records from it. UpdateAnalisisE takes each row, requires exactly
' one matching documento record, and writes each AnalisisE1 to AnalisisE60 column the sheet
' supplies. Before writing, it checks that the document type enables that field, that a
' centralized document does not use the field in its accounting entry, and that the value exists
' in any configured code table. ValidaArchivoInventario checks header ("E") and detail ("D") rows
' of an inventory file through InyectaDocumento_DA lookups and writes its messages to Log.txt.
' Both methods report data problems through the shared MensajeProceso string instead of throwing.
Imports DraviFen.Documento
Imports DraviFen.AccesoDatos
Imports DraviFen.AccesoDatos.SQL
Imports System.Data.OleDb

Partial Public Class InyectaDocumento_Core

    ''' <summary>
    ''' Returns True only when every row has been processed; the two early exits (no sheet, no
    ''' TipoDocto column) leave the default False. Per-row problems never stop the loop: they are
    ''' only appended to MensajeProceso.
    ''' </summary>
    Public Function UpdateAnalisisE(ByVal pArchivo As String) As Boolean

        Dim fila As DataRow
        Dim Correlativo As String
        Dim Num As String
        Dim paso As Integer
        Dim CtaCte As String
        Dim Query As String

        ' Only the first sheet name is used, and it goes into the bracketed SELECT exactly as
        ' returned.
        Dim SheetName() As String = GetExcelSheetNames(pArchivo)

        If SheetName Is Nothing Or SheetName.Length = 0 Then
            MsgBox("No se encontro hoja Excel")
            Exit Function
        End If

        Dim sn As String = SheetName(0).ToString
        ' HDR=YES takes the first sheet row as column names, so rows are read by column name;
        ' IMEX=1 reads mixed-type columns as text.
        Dim myConnectString As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pArchivo & ";Extended Properties=""Excel 12.0;Xml;HDR=YES;IMEX=1"";"
        Dim Conex As New OleDbConnection(myConnectString)
        Dim Command As New OleDbCommand("Select * From [" & sn & "]")
        Dim MyData As New DataSet
        Dim DAdp As New OleDbDataAdapter
        Dim TAble As New DataTable
        Dim Linea As Integer = 0
        Dim TipoD As String

        Conex.Open()

        ' If the fill fails, the connection is closed and the exception goes on to the caller.
        Try
            Command.Connection = Conex
            DAdp.SelectCommand = Command
            DAdp.Fill(MyData)
        Catch
            Conex.Close()
            Throw
        End Try

        TAble = MyData.Tables(0)
        Conex.Close()

        DAdp.Dispose()
        Conex.Dispose()

        ' TipoDocto is required because every query below filters on it; without it nothing is
        ' processed.
        If Not (TAble.Columns.Contains("TipoDocto")) Then
            MensajeProceso &= "No se encontro columna TipoDocto en el archivo seleccionado" & vbCrLf
            Exit Function
        End If

        ' Linea is 1 for the first data row under the header and is the line number shown in every
        ' message.
        For Each fila In TAble.Rows

            Linea = Linea + 1
            If TAble.Columns.Contains("TipoDocto") Then
                TipoD = fila("TipoDocto").ToString()
            Else
                TipoD = ""
            End If
            ' Correlativo, Numero and CtaCte are optional filters: a missing column or empty cell
            ' gives "", and "" drops that condition from every query for the row.
            If TAble.Columns.Contains("Correlativo") Then
                Correlativo = fila("Correlativo").ToString()
            Else
                Correlativo = ""
            End If
            If TAble.Columns.Contains("Numero") Then
                Num = fila("Numero").ToString()
            Else
                Num = ""
            End If
            If TAble.Columns.Contains("CtaCte") Then
                CtaCte = fila("CtaCte").ToString()
            Else
                CtaCte = ""
            End If

            '1.- Ingresar el dato en el documento
            For paso = 1 To 60

                ' A sheet may supply any subset of AnalisisE1..AnalisisE60; absent columns are
                ' skipped without any database access.
                Dim valor As String = ""
                Dim ValorT As String = ""

                If TAble.Columns.Contains("AnalisisE" & paso.ToString) Then
                    valor = fila("AnalisisE" & paso.ToString).ToString()
                End If

                If TAble.Columns.Contains("AnalisisE" & paso.ToString) Then

                    ' The same optional filters are appended here, in the centralization check and
                    ' in the UPDATE, so all three target the same set of rows.
                    Query = "select count(*) from documento where empresa=@Empresa and tipodocto=@TipoDocto "

                    If Correlativo <> "" Then Query &= " and correlativo=@Corr "
                    If Num <> "" Then Query &= " and Numero=@Numero "
                    If CtaCte <> "" Then Query &= " and CtaCte=@CtaCte "

                    ' A fresh connection is opened for each row and column; every path out of this
                    ' block closes it before the label or loop end.
                    Dim cn As New SqlClient.SqlConnection(gStrConexion)
                    cn.Open()

                    Dim CMD As New SqlClient.SqlCommand(Query, cn)
                    CMD.CommandText = Query
                    CMD.Parameters.AddWithValue("@Empresa", If(Empresa, ""))
                    CMD.Parameters.AddWithValue("@TipoDocto", TipoD)
                    CMD.Parameters.AddWithValue("@Corr", Correlativo)
                    CMD.Parameters.AddWithValue("@Numero", Num)
                    CMD.Parameters.AddWithValue("@CtaCte", CtaCte)
                    Dim cnt As Integer = CMD.ExecuteScalar
                    If cnt = 0 Then
                        If Not MensajeProceso.Contains("Problema línea: " & Linea.ToString & " ") Then
                            MensajeProceso &= "- Problema línea: " & Linea.ToString & " Documento no encontrado" & vbCrLf
                        End If
                    ElseIf cnt > 1 Then
                        If Not MensajeProceso.Contains("Problema línea: " & Linea.ToString & " ") Then
                            MensajeProceso &= "- Problema línea: " & Linea.ToString & " Registro ambiguo, verifique columnas de filtro " & vbCrLf
                        End If
                    ElseIf cnt = 1 Then

                        ' Reuses CMD and its parameters, so @Empresa and @TipoDocto still hold
                        ' this row's values; the column number is concatenated into the SQL
                        ' because a column name cannot be a parameter.
                        Query = "select count(*) from TipoDocumento where empresa=@Empresa and tipodocto=@TipoDocto and AnalisisE" & paso.ToString & "='S' "

                        CMD.CommandText = Query
                        cnt = CMD.ExecuteScalar
                        If cnt = 0 Then
                            ' When the message is added, the column is skipped and the document
                            ' keeps its current value.
                            If (Not MensajeProceso.Contains("Problema línea: " & Linea.ToString & " ")) Or (Not MensajeProceso.Contains("AnalisisE" & paso.ToString & " ")) Then
                                MensajeProceso &= "- Problema línea: " & Linea.ToString & " Tipo docto. " & TipoD & " no posee AnalisisE" & paso.ToString & vbCrLf
                                cn.Close()
                                GoTo SiguienteColumna
                            End If
                        End If

                        '92.- Si el doc. esta contabilizado y usa analisiE K, no es modificable
                        Query = "select Count(*) from documento d where empresa=@Empresa and TipoDocto=@TipoDocto and Centraliza='S'  "

                        If Correlativo <> "" Then Query &= " and correlativo=@Corr "
                        If Num <> "" Then Query &= " and Numero=@Numero "
                        If CtaCte <> "" Then Query &= " and CtaCte=@CtaCte "

                        Query &= " and exists(select * from TipoDocumentoCent c  "
                        Query &= " where c.empresa = d.Empresa And c.TipoDocto = d.TipoDocto "
                        Query &= " and "

                        ' All TipoDocumentoCent setup columns are joined with '*' and searched for
                        ' the token "Doc.AnalisisE" plus the number plus '*'. For paso 5 the
                        ' pattern is '%Doc.AnalisisE5*%', which a setup holding Doc.AnalisisE50
                        ' does not match because '0' follows the 5 instead of '*'.
                        Query &= " (c.Cuenta + '*' +  c. TipoDoctoContab + '*' +  c.Referencia + '*' +  c.FechaVcto + '*' "
                        Query &= "+ Aux_Valor1 + '*' +  c.Aux_Valor2 + '*' +  c.Aux_Valor3 + '*' +  c.Aux_Valor4 + '*' +  c.Aux_Valor5 + '*' +  c.Aux_Valor6 + '*' "
                        Query &= "+ Aux_Valor7 + '*' +  c.Aux_Valor8 + '*' +  c.Aux_Valor9 + '*' +  c.Aux_Valor10 + '*' +  c.Aux_Valor11 + '*' +  c.Aux_Valor12 + '*' "
                        Query &= "+ Aux_Valor13 + '*' +  c.Aux_Valor14 + '*' +  c.Aux_Valor15 + '*' +  c.Aux_Valor16 + '*' +  c.Aux_Valor17 + '*' +  c.Aux_Valor18 + '*' "
                        Query &= "+ Aux_Valor19 + '*' +  c.Aux_Valor20 + '*' +  c.Valor1 + '*' +  c.Valor2 + '*' +  c.Valor3 + '*' +  c.Valor4 + '*' +  c.Valor5 + '*' +  c.Valor6 + '*' "
                        Query &= "+ Valor7 + '*' +  c.Valor8 + '*' +  c.Valor9 + '*' +  c.Valor10 + '*' +  c.Valor11 + '*' +  c.Valor12 + '*' +  c.Valor13 + '*' +  c.Valor14 + '*' "
                        Query &= "+ Valor15 + '*' +  c.Valor16 + '*' +  c.Valor17 + '*' +  c.Valor18 + '*' +  c.Valor19 + '*' +  c.Valor20 + '*' +  c.Comentario + '*')     like '%Doc.AnalisisE" & paso.ToString & "'+'*%'"

                        Query &= ")"

                        CMD.CommandText = Query
                        cnt = CMD.ExecuteScalar
                        ' The earlier check proved the filters match exactly one document, so a
                        ' count of 1 means that document is centralized and uses the field.
                        If cnt = 1 Then
                            If Not MensajeProceso.Contains("Problema línea: " & Linea.ToString) Then
                                MensajeProceso &= "- Problema línea: " & Linea.ToString & " documento centralizado con análisis " & " Doc.AnalisisE" & paso.ToString & " usado en asiento contable " & vbCrLf
                            End If
                            cn.Close()
                            GoTo SiguienteColumna
                        End If

                        ' Table validation only applies to non-empty values; an empty cell skips
                        ' it and the UPDATE below writes the empty string.
                        If valor <> "" Then

                            ' A gen_tabcod row of type config.tabdoc with texto1='S' and codigo
                            ' equal to the column name gives, in Texto, the code table the value
                            ' must belong to.
                            Query = "select texto from gen_tabcod where empresa=@Empresa and tipo='config.tabdoc'  and texto1='S' and  codigo = 'AnalisisE" & paso.ToString & "' "
                            CMD.CommandText = Query
                            Dim TabArea As SqlClient.SqlDataReader
                            TabArea = CMD.ExecuteReader
                            Dim RowArea As Integer = 0
                            With TabArea
                                ' RowArea becomes 1 only when a row was actually read, so Texto
                                ' below is read only from a positioned reader.
                                If .HasRows = False Then GoTo cerrar
                                If Not .Read Then GoTo cerrar
                                RowArea = 1
cerrar:
                            End With
                            If RowArea Then ValorT = TabArea("Texto").ToString
                            ' The reader is closed before CMD runs again, because the connection
                            ' cannot run another command while a reader is open.
                            If Not TabArea.IsClosed Then TabArea.Close()

                            If ValorT <> "" Then

                                '95.- Tablas asociadas al AnalisisE ingresado deben contener ese dato

                                Query = "select Count(*) from gen_tabcod where empresa=@Empresa and tipo=@Tabla and  codigo=@Codigo   "

                                CMD.CommandText = Query
                                ' @Tabla and @Codigo are added to the same command, which already
                                ' holds the row's other parameters.
                                CMD.Parameters.AddWithValue("@Tabla", ValorT)
                                CMD.Parameters.AddWithValue("@Codigo", valor)
                                ' The value must appear exactly once in the code table named by
                                ' Texto; otherwise the column is skipped with a message.
                                If Not CMD.ExecuteScalar() = 1 Then
                                    MensajeProceso &= "- Problema línea: " & Linea.ToString & " Valor (" & valor & ") no existe en tabla (" & ValorT & ") " & vbCrLf
                                    cn.Close()
                                    GoTo SiguienteColumna
                                End If
                            End If

                        End If
                        ' When the text parses as a date, a midnight time part such as "0:00:00"
                        ' is removed so only the date portion is stored.
                        If IsDate(valor) Then
                            valor = valor.Replace("0:00:00", "")
                        End If
                        Query = "Update documento  set AnalisisE" & paso.ToString & " = @Valor where empresa=@Empresa and tipodocto=@TipoDocto "
                        If Correlativo <> "" Then Query &= " and correlativo=@Corr "
                        If Num <> "" Then Query &= " and Numero=@Numero "
                        If CtaCte <> "" Then Query &= " and CtaCte=@CtaCte "

                        CMD.CommandText = Query
                        ' The stored value is cut to its first 20 characters.
                        CMD.Parameters.AddWithValue("@Valor", Left(valor.ToString, 20))
                        cnt = CMD.ExecuteNonQuery
                        ' A success message is added for each column the UPDATE changed, so one
                        ' row can produce several.
                        If cnt > 0 Then
                            MensajeProceso &= "- Doc. AnalisisE" & paso.ToString & " actualizado correctamente, línea " & Linea.ToString & vbCrLf
                        End If

                    End If

                    ' Normal close for this column; the skip paths above close the connection
                    ' before jumping.
                    cn.Close()

                End If
' Target of every skip, continuing with the next AnalisisE column of the same row.
SiguienteColumna:
            Next
        Next

        UpdateAnalisisE = True
    End Function


    '###################################### Verifica Data Excel #######################################

    Function ValidaArchivoInventario(ByVal pArchivo As String) As Integer

        ' Returns Success when every check passes, Warning when any check fails, and Error when an
        ' exception stops the row loop. Messages gathered up to that point are still written to
        ' the log and to MensajeProceso.
        Dim sy As System.IO.StreamWriter
        Dim mensajeError As String = ""
        Dim mensajealerta As String = ""

        Dim myConnectString As String
        Dim Estado As Results
        Dim Respuesta As String

        Estado = Results.Success
        Dim SheetName As String = ""
        ' The returned name has "$" appended in the SELECT to address the worksheet.
        SheetName = ObtenerNombrePrimeraHoja(pArchivo)

        myConnectString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pArchivo & ";Extended Properties=""Excel 12.0;Xml;HDR=YES;IMEX=1"";"


        Dim Conex As New OleDbConnection(myConnectString)
        Dim Command As New OleDbCommand("Select * From [" & SheetName & "$]")
        Dim MyData As New DataSet
        Dim DAdp As New OleDbDataAdapter
        Dim TAble As New DataTable

        ' If the fill fails, the connection is closed and the exception goes on to the caller
        ' without a log being written.
        Conex.Open()

        Try
            Command.Connection = Conex
            DAdp.SelectCommand = Command
            DAdp.Fill(MyData)
        Catch
            Conex.Close()
            Throw
        End Try

        TAble = MyData.Tables(0)

        Dim CtaCte As Boolean = False
        Dim PSerie As Boolean = False
        Dim PLote As Boolean = False
        Dim DSerie As Boolean = False
        Dim DLote As Boolean = False

        Estado = Results.Success

        ' Log.txt in the application's directory is deleted and recreated on each call, so it only
        ' holds this run's messages.
        Respuesta = My.Application.Info.DirectoryPath & "\Log.txt"

        If System.IO.File.Exists(Respuesta) = True Then
            System.IO.File.Delete(Respuesta)
        End If
        sy = System.IO.File.CreateText(Respuesta)


        Try

            ' The data-access object is built from the global company, connection string, timeout
            ' and user, and is stored in the shared field used for every lookup below.
            Inyectadocumentos_DA = New InyectaDocumento_DA(gEmpresa, gStrConexion, gTimeOut, gUsuario)

            ' Columns are read by position; column 0 marks a header ("E") or detail ("D") row, and
            ' other markers are ignored. The line shown is i + 2 because sheet row 1 holds the
            ' header, so i = 0 is sheet row 2.
            For i As Integer = 0 To TAble.Rows.Count - 1
                If TAble.Rows(i)(0).ToString = "E" Then

                    ' Header layout: 1 document type, 2 number, 3 date, 4 currency, 5 warehouse, 6
                    ' parity, 8 CtaCte.
                    If TAble.Rows(i)(1).ToString = "" Then
                        mensajeError &= "-  Debe ingresar tipo de documento , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    ElseIf Inyectadocumentos_DA.ExisteTipoDocto(TAble.Rows(i)(1)) = False Then
                        mensajeError &= "-  Tipo de documento: " & TAble.Rows(i)(1).ToString & ", no existe, linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    If TAble.Rows(i)(2).ToString = "" Then
                        mensajeError &= "-  Debe ingresar Número de documento: , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    If TAble.Rows(i)(3).ToString = "" Then
                        mensajeError &= "-  Debe ingresar Fecha de documento: , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    ' A parity of "0" counts as missing, the same as an empty cell.
                    If TAble.Rows(i)(6).ToString = "" Or TAble.Rows(i)(6).ToString = "0" Then
                        mensajeError &= "-  Debe ingresar Paridad de documento: , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    If TAble.Rows(i)(4).ToString = "" Then
                        mensajeError &= "-  Debe ingresar Moneda de documento: , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    If TAble.Rows(i)(5).ToString = "" Then
                        mensajeError &= "-  Debe ingresar Bodega de documento: , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    ' CtaCte is demanded only when the header's document type requires it.
                    CtaCte = Inyectadocumentos_DA.DoctoRequiereCtaCte(TAble.Rows(i)(1))
                    If CtaCte Then
                        If TAble.Rows(i)(8).ToString = "" Then
                            mensajeError &= "-  Debe ingresar CtaCte del documento: , linea " & (i + 2).ToString & vbCrLf
                            Estado = Results.Warning
                        End If
                    End If

                    ' DSerie and DLote keep their values until the next "E" row, so each detail
                    ' row is checked against the most recent header above it.
                    DSerie = Inyectadocumentos_DA.DoctoProdSerie(TAble.Rows(i)(1))
                    DLote = Inyectadocumentos_DA.DoctoProdLote(TAble.Rows(i)(1))

                ElseIf TAble.Rows(i)(0).ToString = "D" Then

                    ' Detail layout: 1 product, 2 unit of measure, 6 quantity, 7 cost price, 9
                    ' lot, 10 series; detail messages go to the separate alert string.
                    If TAble.Rows(i)(1).ToString = "" Then
                        mensajealerta &= "-  Debe ingresar Código de Producto: , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    ElseIf Inyectadocumentos_DA.ExisteProducto(TAble.Rows(i)(1).ToString) = False Then
                        mensajealerta &= "-  Código de Producto: " & TAble.Rows(i)(1) & ", no existe" & ", linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    Else
                        PSerie = Inyectadocumentos_DA.ProdSerie(TAble.Rows(i)(1))
                        PLote = Inyectadocumentos_DA.ProdLote(TAble.Rows(i)(1))
                    End If

                    ' Quantity and cost are checked only to be numeric, so zero or negative
                    ' numbers pass.
                    If Not IsNumeric(TAble.Rows(i)(6).ToString()) Then
                        mensajealerta &= "-  Debe ingresar Cantidad: , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    If Not IsNumeric(TAble.Rows(i)(7).ToString()) Then
                        mensajealerta &= "-  Debe ingresar Precio Costo: , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    If TAble.Rows(i)(2).ToString = "" Then
                        mensajealerta &= "-  Debe ingresar Unidad de Medida: , linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    ElseIf Inyectadocumentos_DA.UnidadProducto(TAble.Rows(i)(1), TAble.Rows(i)(2)) = False Then
                        mensajealerta &= "-  Unidad de Medida: " & TAble.Rows(i)(2).ToString & ", no corresponde al producto: " & TAble.Rows(i)(1) & ", linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    ' A series is required only when both the product and the current header's
                    ' document type track series; "" and "0" both count as missing.
                    If PSerie = True And DSerie = True And (TAble.Rows(i)(10).ToString() = "" Or TAble.Rows(i)(10).ToString() = "0") Then
                        mensajealerta &= "-  Debe ingresar serie del producto: " & TAble.Rows(i)(1) & ", linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                    ' Lot follows the same rule as series, using the lot flags and column 9.
                    If PLote = True And DLote = True And (TAble.Rows(i)(9).ToString() = "" Or TAble.Rows(i)(9).ToString() = "0") Then
                        mensajealerta &= "-  Debe ingresar Lote del Producto: " & TAble.Rows(i)(1) & ", linea " & (i + 2).ToString & vbCrLf
                        Estado = Results.Warning
                    End If

                End If
            Next

        Catch ex As Exception
            ' Any exception in the loop, including lookup failures, ends validation with Error
            ' instead of being rethrown.
            Conex.Close()
            Estado = Results.Error
        End Try

        Dim Mensaje As String

        ' Header errors come first, then detail alerts, each in row order.
        Mensaje = mensajeError & mensajealerta

        Conex.Close()
        ' MensajeProceso is replaced here, unlike UpdateAnalisisE, which appends to it.
        MensajeProceso = Mensaje
        sy.WriteLine(Mensaje)
        sy.Close()

        Return Estado


    End Function

End Class
