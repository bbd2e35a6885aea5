''' <summary>
''' Stores and reads back binary file contents in one SQL Server table row, picked out by key
''' field/value pairs gathered on the instance. Callers first set pConexionGL and call AgregaClaves.
''' RescataNombreBlob, CargaBlob, GuardarBlob and VerificaRegistro then each build a WHERE clause by
''' joining "field = literal" terms, with the literals made by Vb2Sql. CargaBlob writes the stored
''' bytes to a file, or to BlobStream, in a folder named by the RUTA node of an XML settings file
''' that BuscarRutaIni reads. GuardarBlob updates or inserts the row, then fills the image column.
''' The keys stay on the instance until Clear is called, or until CargaBlob fails.
''' </summary>
Public Class elvavelBlob
    ''' <summary>
    ''' Commands are created on this connection without opening it, so it must already be open
    ''' before any database method runs.
    ''' </summary>
    Public pConexionGL As SqlClient.SqlConnection
    ''' <summary>
    ''' When True, CargaBlob returns the path of a file that already exists without rewriting it.
    ''' When False, it deletes that file and extracts it again.
    ''' </summary>
    Public NoElimina As Boolean = True
    ''' <summary>
    ''' Replaced by CargaBlob with the whole image column when UsaMemoryStream is True.
    ''' </summary>
    Public BlobStream As System.IO.MemoryStream
    ''' <summary>
    ''' Keys are stored column-wise. Row 0 holds the field name, row 1 the value and row 2 the
    ''' Vb2Sql type code, and there is one column per AgregaClaves call.
    ''' </summary>
    Private PCamposClave(,) As Object
    ''' <summary>
    ''' File paths appended by AgregarBLOB and reset by Clear.
    ''' </summary>
    Private PFiles() As String

    Private tblTypes As DataTable = Nothing 'Tabla de Tipos de Datos


    ''' <summary>
    ''' Adds one key used by every later query. For example, AgregaClaves("ID", 5, vbLong) ends up
    ''' as "ID = 5" in the WHERE clause. A Nothing argument only shows a message and adds nothing.
    ''' </summary>
    Sub AgregaClaves(ByVal NombreCampo As String, ByVal ValorCampo As Object, ByVal TipoDato As Object)
        If IsNothing(ValorCampo) Or IsNothing(TipoDato) Or IsNothing(NombreCampo) Then
            MsgBox("Debe ingresar un datos para todos los parámetros (NombreCampo,ValorCampo,TipoDato)")
            Exit Sub
        End If
        ' ReDim Preserve can only resize the last dimension, which is why each new key becomes a
        ' new column rather than a new row.
        If IsNothing(PCamposClave) = True Then
            ReDim PCamposClave(3, 0)
        Else
            ReDim Preserve PCamposClave(3, UBound(PCamposClave, 2) + 1)
        End If
        PCamposClave(0, UBound(PCamposClave, 2)) = NombreCampo
        PCamposClave(1, UBound(PCamposClave, 2)) = ValorCampo
        PCamposClave(2, UBound(PCamposClave, 2)) = TipoDato
    End Sub

    ''' <summary>
    ''' A missing file is reported and not added. An empty Ruta skips the existence check and is
    ''' still appended.
    ''' </summary>
    Sub AgregarBLOB(ByVal Ruta As String)
        Dim strArchivo As String
        Try
            If Not Ruta = "" Then
                ' Takes the text after the last backslash, which is used only in the not-found
                ' message.
                strArchivo = Mid(Ruta, InStrRev(Ruta, "\") + 1)
                If Not System.IO.File.Exists(Ruta) Then
                    MsgBox("No se ha encontrado el archivo : " & Chr(13) & strArchivo, MsgBoxStyle.Information)
                    Return
                End If
            End If
            If IsNothing(PFiles) Then
                ReDim PFiles(0)
            Else
                ReDim Preserve PFiles(UBound(PFiles) + 1)
            End If
            PFiles(UBound(PFiles)) = Ruta
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the text of the root element RUTA in the XML file. A document without that root
    ''' makes SelectSingleNode return Nothing, and the resulting exception is shown in a message
    ''' box.
    ''' </summary>
    Sub ModificaRutaIni(ByVal pRutaArchivoIni As String, ByVal NuevaRutaDestino As String)
        Dim DocumentoXML As New System.Xml.XmlDocument 'Manipula archivos XML
        Try
            If Not System.IO.File.Exists(pRutaArchivoIni) Then
                MsgBox("No se ha encontrado el archivo :" & Chr(13) & pRutaArchivoIni & Chr(13) & _
                       "verifique que la ruta y el nombre del archivo esten correctos", MsgBoxStyle.Information)
                Exit Sub
            End If
            If pRutaArchivoIni = "" Or NuevaRutaDestino = "" Then Exit Sub
            ' This may create the folder, after the user confirms, before the new value is saved.
            If Not ValidaDirectorio(NuevaRutaDestino) Then Exit Sub
            DocumentoXML.Load(pRutaArchivoIni)
            DocumentoXML.SelectSingleNode("RUTA").InnerText = NuevaRutaDestino
            DocumentoXML.Save(pRutaArchivoIni)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the trimmed RUTA text. It returns "" when the file is missing, when loading or the
    ''' node lookup fails, or when the folder is neither present nor created.
    ''' </summary>
    Function BuscarRutaIni(ByVal pRutaArchivoIni As String) As String
        Dim DocumentoXML As New System.Xml.XmlDocument 'Manipula archivos XML
        BuscarRutaIni = ""
        Try
            If Not System.IO.File.Exists(pRutaArchivoIni) Then
                MsgBox("No se ha encontrado el archivo :" & Chr(13) & pRutaArchivoIni & Chr(13) & _
                       "verifique que la ruta y el nombre del archivo esten correctos", MsgBoxStyle.Information)
                Exit Function
            End If
            DocumentoXML.Load(pRutaArchivoIni)
            Dim RutaRescatada As String = Trim(DocumentoXML.SelectSingleNode("RUTA").InnerText)
            ' An empty RUTA is returned as "" without checking the directory, so CargaBlob stops
            ' at its empty-directory test.
            If Not RutaRescatada = "" Then
                If Not ValidaDirectorio(RutaRescatada) Then
                    BuscarRutaIni = ""
                    Exit Function
                End If
            End If
            BuscarRutaIni = RutaRescatada
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Strips one trailing backslash and uses Dir$ with vbDirectory to test whether the folder
    ''' exists. A missing path that ends in ":" (a bare drive) is refused. For anything else, the
    ''' user is asked whether to create every missing level.
    ''' </summary>
    Private Function ValidaDirectorio(ByVal Directorio As String) As Boolean
        If Right(Directorio, 1) = "\" Then Directorio = Left(Directorio, Len(Directorio) - 1)
        Dim UnidadDir As String = Trim(Directorio)
        Dim Pos As Integer = InStrRev(UnidadDir, "\")
        If Len(Dir$(UnidadDir, vbDirectory)) = 0 Then
            If Mid(UnidadDir, Len(UnidadDir), 1) = ":" Then
                MsgBox("Directorio """ & Trim(Directorio) & """ en el archivo RutaRecuperacion.ini no existe. ", vbInformation)
                Return False
            Else
                If MsgBox("Directorio """ & Trim(Directorio) & """ en el archivo RutaRecuperacion.ini no existe.. ¿Desea crearlo?", _
                           vbYesNo + vbInformation, "Confirmación") = vbYes Then
                    Pos = InStr(1, UnidadDir, ":\")
                    Pos = InStr(Pos + 2, UnidadDir, "\")
                    Do While Pos > 0
                        Dim Direc As String = Mid(UnidadDir, Pos)
                        UnidadDir = Left(UnidadDir, Pos - 1)
                        If Len(Dir$(UnidadDir, vbDirectory)) = 0 Then
                            MkDir(UnidadDir)
                        End If
                        UnidadDir = UnidadDir & Direc
                        Pos = InStr(Pos + 1, UnidadDir, "\")
                    Loop
                    If Len(Dir$(UnidadDir, vbDirectory)) = 0 Then
                        MkDir(UnidadDir)
                    End If
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the name column from the first matching row, or "" when there is no row or on error.
    ''' COALESCE turns a NULL name into '' so GetString does not throw on it.
    ''' </summary>
    Function RescataNombreBlob(ByVal NombreTablaBlob As String, ByVal CampoNombre As String) As String
        Dim Msg As String = ""
        Dim strNombreR As String = ""
        If Not ValidaParamGlobales(Msg) Then
            MsgBox(Msg)
            Return strNombreR
        End If
        Dim rsImagen As SqlClient.SqlDataReader = Nothing
        Try
            Dim StrBuscar As String = "SELECT COALESCE(" & CampoNombre & ",'') FROM " & NombreTablaBlob
            If Not IsNothing(PCamposClave) Then
                StrBuscar = StrBuscar & " WHERE "
                For i = 0 To UBound(PCamposClave, 2)
                    StrBuscar = StrBuscar & PCamposClave(0, i) & " = " & Vb2Sql(PCamposClave(1, i), PCamposClave(2, i)) & " and "
                Next
                ' Each term ends with " and ". For example, "ID = 5 and " becomes "ID = 5 and"
                ' after Trim, and Left with Len − 4 then leaves "ID = 5".
                StrBuscar = Trim(StrBuscar)
                StrBuscar = Left(StrBuscar, Len(StrBuscar) - 4)
            End If
            Dim Comando As New SqlClient.SqlCommand(StrBuscar, Me.pConexionGL)
            rsImagen = Comando.ExecuteReader
            If rsImagen.Read Then
                strNombreR = rsImagen.GetString(0)
            End If
            rsImagen.Close()
        Catch ex As Exception
            MsgBox("Se ha producido un error al intentar rescatar el nombre del archivo Blob" & Chr(13) & ex.Message, MsgBoxStyle.Information)
            Try 'Cerramos posible datareader
                If Not IsNothing(rsImagen) Then rsImagen.Close()
            Catch ex2 As Exception
                MsgBox(ex2.Message)
            End Try
        End Try
        Return strNombreR
    End Function

    ''' <summary>
    ''' Returns "" on any stop or error, the file path when a file was written or reused, or
    ''' "STREAM" when UsaMemoryStream is True. A valid RUTA folder is required even when no file
    ''' will be written.
    ''' </summary>
    Function CargaBlob(ByVal NombreTablaBlob As String, ByVal RutaArchivoIni As String, ByVal CampoNombre As String, ByVal CampoImagen As String, Optional ByVal UsaMemoryStream As Boolean = False, Optional ByVal GeneraArchivoTemp As Boolean = True) As String
        'Genera un archivo temporal a partir de el campo Imagen de la tabla especificada por en NombreTablaBlob.
        'Si UsaMemoryStream es TRUE se modificara Blobstream con la imagen rescatada en VB.NET 
        'Si GeneraArchivoTemp es FALSE, no generar el archivo temporal y la función devuelve STREAM (usar junto a UsaMemoryStream)
        Dim Msg As String = ""
        Dim strDirectorio As String = ""
        Dim strNombre As String = ""
        Dim strArchivo As String = ""
        CargaBlob = ""
        If Not ValidaParamGlobales(Msg) Then
            MsgBox(Msg)
            Exit Function
        End If
        strDirectorio = BuscarRutaIni(RutaArchivoIni)
        If strDirectorio = "" Then
            Exit Function
        End If
        Dim rsImagen As SqlClient.SqlDataReader = Nothing
        Dim fsFileArchivo As System.IO.FileStream = Nothing
        Try
            Dim StrBuscar As String = "SELECT COALESCE(" & CampoNombre & ",'') nombre, " & CampoImagen & " blob FROM " & NombreTablaBlob
            If Not IsNothing(PCamposClave) Then
                StrBuscar = StrBuscar & " WHERE "
                For i = 0 To UBound(PCamposClave, 2)
                    StrBuscar = StrBuscar & PCamposClave(0, i) & " = " & Vb2Sql(PCamposClave(1, i), PCamposClave(2, i)) & " AND "
                Next
                StrBuscar = Trim(StrBuscar)
                StrBuscar = Left(StrBuscar, Len(StrBuscar) - 4)
            End If
            Dim Comando As New SqlClient.SqlCommand(StrBuscar, Me.pConexionGL)
            rsImagen = Comando.ExecuteReader

            If Not rsImagen.Read Then
                rsImagen.Close()
                Exit Function
            End If
            ' The name is only read and checked when a file is to be written, so with
            ' GeneraArchivoTemp False an empty name does not stop extraction.
            If GeneraArchivoTemp Then
                strNombre = rsImagen.GetString(0)
                If strNombre = "" Then
                    rsImagen.Close()
                    Exit Function
                End If
                strArchivo = strDirectorio & "\" & strNombre
                ' Refuses names that resolve outside the folder, such as ones containing "..\".
                If Not RutaDentroDe(strDirectorio, strArchivo) Then
                    rsImagen.Close()
                    Exit Function
                End If
                ' Reuses the previously extracted file without reading the blob, so a changed row
                ' is not re-extracted while NoElimina is True.
                If Len(Dir$(strArchivo, vbNormal)) > 0 And NoElimina = True Then
                    CargaBlob = strArchivo
                    rsImagen.Close()
                    Exit Function
                End If
                If Len(Dir$(strArchivo, vbNormal)) > 0 And NoElimina = False Then

                    Kill(strArchivo)
                End If
                ' After Kill, or when no file existed, OpenOrCreate makes a new empty file.
                fsFileArchivo = New System.IO.FileStream(strArchivo, IO.FileMode.OpenOrCreate, IO.FileAccess.Write) 'El archivo fue extraido, no existe o se eliminó
            End If
            If rsImagen.Item("blob").Equals(DBNull.Value) Then
                rsImagen.Close()
                Exit Function
            End If

            ' The whole column is loaded into one byte array. WriteTo copies the full buffer to
            ' the file whatever Position is.
            If UsaMemoryStream Then
                Dim archivo() As Byte = rsImagen.Item("blob")
                Me.BlobStream = New System.IO.MemoryStream(archivo)
                Me.BlobStream.Position = 0
                If GeneraArchivoTemp Then
                    Me.BlobStream.WriteTo(fsFileArchivo)
                    fsFileArchivo.Close()
                End If
                CargaBlob = "STREAM"
            Else
                ' The chunked path writes into fsFileArchivo, so it needs GeneraArchivoTemp True.
                ' GetBytes returns how many bytes it copied, and the loop runs while a full 1000
                ' came back. For a 2500-byte blob, the reads return 1000, 1000 and 500, and the
                ' final 500 are written after the loop.
                Dim chunkSize As Integer = 1000
                Dim Archv(chunkSize - 1) As Byte
                Dim longitudBLOB As Long = 0
                Dim vcDatos As Long = 0
                Dim bwArchivo As System.IO.BinaryWriter = New System.IO.BinaryWriter(fsFileArchivo)
                vcDatos = 0
                longitudBLOB = rsImagen.GetBytes(1, vcDatos, Archv, 0, chunkSize)
                Do While longitudBLOB = chunkSize
                    ' Writing the whole buffer is correct here only because the loop condition
                    ' guarantees it was filled completely.
                    bwArchivo.Write(Archv)
                    bwArchivo.Flush()
                    vcDatos = vcDatos + chunkSize
                    longitudBLOB = rsImagen.GetBytes(1, vcDatos, Archv, 0, chunkSize)
                Loop

                ' Writes only the bytes from the last, short read. When the blob size is an exact
                ' multiple of 1000, this is zero bytes.
                bwArchivo.Write(Archv, 0, CInt(longitudBLOB))
                bwArchivo.Flush()
                bwArchivo.Close()
                fsFileArchivo.Close()
                CargaBlob = strArchivo
            End If
            rsImagen.Close()
        Catch ex As Exception
            MsgBox("Ha ocurrido un error al tratar de abrir el archivo : " & Chr(13) & ex.Message, MsgBoxStyle.Information)
            Try 'Cerramos posible datareader
                If Not IsNothing(rsImagen) Then rsImagen.Close()
                ' On failure the keys are cleared, so the next call needs AgregaClaves again.
                Me.PCamposClave = Nothing
            Catch ex2 As Exception
                MsgBox(ex2.Message)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Appending a separator to the normalized base stops "C:\data" from matching "C:\data2\x". The
    ''' comparison ignores case.
    ''' </summary>
    Private Function RutaDentroDe(ByVal Base As String, ByVal Ruta As String) As Boolean
        Dim BaseCompleta As String = System.IO.Path.GetFullPath(Base).TrimEnd("\"c, "/"c) & System.IO.Path.DirectorySeparatorChar
        Dim RutaCompleta As String = System.IO.Path.GetFullPath(Ruta)
        Return RutaCompleta.StartsWith(BaseCompleta, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Checks the connection before the keys. Msg gets the text for the first one missing.
    ''' </summary>
    Private Function ValidaParamGlobales(ByRef Msg As String) As Boolean
        Dim RetVal As Boolean = False
        If IsNothing(pConexionGL) Then
            Msg = "Debe asignar una conexión válida (flxblob.pConexionGL)"
        ElseIf IsNothing(PCamposClave) Then
            Msg = "No ha ingresado las claves de la tabla (flxblob.AgregaClaves)"
        Else
            RetVal = True
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Returns "" on success or an error message; it never shows a message box. The first batch
    ''' updates or inserts the row with the file name and a 0x0 image, then reads the column's text
    ''' pointer. The image is then filled either by one UPDATE with all the bytes (UsaMemoryStream)
    ''' or by repeated UPDATETEXT calls.
    ''' </summary>
    Function GuardarBlob(ByVal NombreTablaBlob As String, ByVal Archivo As String, _
                          ByVal NombreCampoRuta As String, _
                          ByVal NombreCampoImagen As String, _
                          Optional ByVal UsaMemoryStream As Boolean = False) As String
        'Guarda el archivo binario blob, la ruta del archivo y el nombre del archivo en una tabla blob
        'SI UsaMemoryStream es TRUE, deberá antes de invocar al metodo, pasar la imagen a la propiedad Blobstream (Blob)
        Dim Msg As String = ""
        Dim StrSQL As String = ""
        Dim StrWhere As String = ""
        Dim StrCampos As String = ""
        Dim ChunkSize As Integer = 128
        Dim StrArch As String

        If Not ValidaParamGlobales(Msg) Then
            Return Msg
        End If

        Dim Nuevo As Boolean = False
        ' A value of 1 means a row with a non-empty first column already exists, so it is updated.
        ' A value of 2 stops before anything is written. Any other value leads to an INSERT.
        Select Case VerificaRegistro(NombreTablaBlob)
            Case 1 'Actualizamos
                Nuevo = True
            Case 2 'Error al verificar el registro
                Return Msg
            Case Else

        End Select
        Try
            'Construimos las asignaciones de campos
            If Nuevo Then
                'Se sobrescribe el archivo del documento, sin agregar un numerador al nombre del archivo
                StrSQL = "UPDATE " & NombreTablaBlob & " SET " & NombreCampoRuta & "= @NFile," & NombreCampoImagen & "= 0x0 "
                If Not IsNothing(PCamposClave) Then
                    StrWhere = " where "
                    For i = 0 To UBound(PCamposClave, 2)
                        StrWhere = StrWhere & PCamposClave(0, i) & " = " & Vb2Sql(PCamposClave(1, i), PCamposClave(2, i)) & " and "
                    Next
                    StrWhere = Trim(StrWhere)
                    StrWhere = Left(StrWhere, Len(StrWhere) - 4)
                End If
                StrSQL = StrSQL & StrWhere
                StrArch = Mid(Archivo, InStrRev(Archivo, "\") + 1)
            Else
                StrSQL = "INSERT INTO " & NombreTablaBlob & " ("

                If Not IsNothing(PCamposClave) Then
                    For i = 0 To UBound(PCamposClave, 2)
                        StrSQL = StrSQL & PCamposClave(0, i) & ","
                    Next
                End If
                'Insertamos los campos del archivo y el Blob:

                StrSQL = StrSQL & NombreCampoRuta & "," & NombreCampoImagen & ") values ("

                If Not IsNothing(PCamposClave) Then
                    For i = 0 To UBound(PCamposClave, 2)
                        StrSQL = StrSQL & Vb2Sql(PCamposClave(1, i), PCamposClave(2, i)) & ","
                    Next
                End If

                StrArch = Mid(Archivo, InStrRev(Archivo, "\") + 1)
                StrSQL = StrSQL & "@NFile,0x0)"
            End If
            ' This runs in the same batch as the write, so @Pointer reflects the column just set
            ' to 0x0. StrWhere is filled only in the update branch.
            StrSQL = StrSQL & "; SELECT @Pointer = TEXTPTR(" & NombreCampoImagen & ") FROM " & NombreTablaBlob & " " & StrWhere
            Dim Ins As New SqlClient.SqlCommand(StrSQL, pConexionGL)
            'Agregamos el parámetro NFile con el nombre del archivo
            Ins.Parameters.Add("@NFile", SqlDbType.VarChar).Value = IIf(IsNothing(StrArch), "", StrArch) 'Actualizacion 08- 07 - 2003 - upd 24 - 07 - 2003
            Dim PBlob As SqlClient.SqlParameter = Ins.Parameters.Add("@Pointer", SqlDbType.Binary, 16) 'Parametro puntero al campo imagen (imagen no se puede pasar por parametro)
            PBlob.Direction = ParameterDirection.Output
            Dim Done As Integer
            Done = Ins.ExecuteNonQuery
            ' An empty Archivo sets the image to NULL. Otherwise the whole file is read into
            ' memory and sent as one VarBinary parameter of exactly its length.
            If UsaMemoryStream Then
                If Trim(Archivo) = "" Then
                    StrSQL = "UPDATE " & NombreTablaBlob & " SET " & NombreCampoImagen & " = NULL "
                Else
                    StrSQL = "UPDATE " & NombreTablaBlob & " SET " & NombreCampoImagen & " = @BLOBData "
                End If
                If Not IsNothing(PCamposClave) Then
                    StrWhere = " WHERE "
                    For i = 0 To UBound(PCamposClave, 2)
                        StrWhere = StrWhere & PCamposClave(0, i) & " = " & Vb2Sql(PCamposClave(1, i), PCamposClave(2, i)) & " and "
                    Next
                    StrWhere = Trim(StrWhere)
                    StrWhere = Left(StrWhere, Len(StrWhere) - 4)
                End If
                StrSQL = StrSQL & StrWhere
                Dim StrSQLI As New SqlClient.SqlCommand(StrSQL, pConexionGL)
                Dim FileStream As System.IO.FileStream
                Dim ByteData() As Byte
                If Not Trim(Archivo) = "" Then
                    StrArch = Mid(Archivo, InStrRev(Archivo, "\") + 1)
                    Dim RutaNombreArchivo As String = Archivo
                    FileStream = New System.IO.FileStream(RutaNombreArchivo, IO.FileMode.Open, IO.FileAccess.Read)
                    ' The array is sized to the file length. CInt limits this to files that fit in
                    ' an Integer.
                    ReDim ByteData(CInt(FileStream.Length - 1))
                    FileStream.Read(ByteData, 0, ByteData.Length)
                    FileStream.Close()
                    Dim BLOBparam As New SqlClient.SqlParameter("@BLOBData", SqlDbType.VarBinary, ByteData.Length, ParameterDirection.Input, False, CType(0, Byte), CType(0, Byte), Nothing, DataRowVersion.Current, ByteData)
                    StrSQLI.Parameters.Add(BLOBparam)
                End If
                StrSQLI.ExecuteNonQuery()
            Else
                ' UPDATETEXT with a NULL delete length replaces everything from @Offset to the
                ' end. The first chunk at offset 0 therefore overwrites the 0x0 placeholder, and
                ' later chunks append.
                StrSQL = "UPDATETEXT " & NombreTablaBlob & "." & NombreCampoImagen & " @Pointer @Offset NULL @Bytes"
                Dim Unir As New SqlClient.SqlCommand(StrSQL, pConexionGL)
                Dim ParamBlob As SqlClient.SqlParameter = Unir.Parameters.Add("@Pointer", SqlDbType.Binary, 16)
                Dim ParamBytes As SqlClient.SqlParameter = Unir.Parameters.Add("@Bytes", SqlDbType.Image, ChunkSize)
                Dim ParamOFFSET As SqlClient.SqlParameter = Unir.Parameters.Add("@Offset", SqlDbType.Int)
                ParamBlob.Value = PBlob.Value
                ParamOFFSET.Value = 0
                ' When the name is empty (Archivo is empty or ends in "\"), the column keeps its
                ' 0x0 value.
                If Not Trim(StrArch) = "" Then
                    Dim targetFileStream As New System.IO.FileStream(Archivo, IO.FileMode.Open, IO.FileAccess.Read)
                    Dim sourceReader As New System.IO.BinaryReader(targetFileStream)
                    Dim DataBuffer() As Byte = sourceReader.ReadBytes(ChunkSize)
                    Dim StartOffset As Integer = 0
                    Do While DataBuffer.Length > 0
                        ParamBytes.Value = DataBuffer
                        Done = Unir.ExecuteNonQuery()
                        ' Only the last chunk can be shorter than 128 bytes, so offsets line up
                        ' with what was written. A 300-byte file goes in as 128, 128 and 44 bytes
                        ' at offsets 0, 128 and 256.
                        StartOffset = StartOffset + ChunkSize
                        ParamOFFSET.Value = StartOffset
                        DataBuffer = sourceReader.ReadBytes(ChunkSize)
                    Loop
                    sourceReader.Close()
                    targetFileStream.Close()
                End If
            End If
        Catch ex As Exception
            Msg = "Ha ocurrido un problema al intentar guardar el archivo " & Archivo & " : " & Chr(13) & ex.Message
            Try
            Catch ex2 As Exception
                Msg = "Ha ocurrido un problema al intentar guardar el archivo " & Archivo & " : " & Chr(13) & ex2.Message
            End Try
        End Try
        Return Msg
    End Function


    ''' <summary>
    ''' Returns 1 when a matching row exists and its first column is a non-empty string. It returns
    ''' 0 when there is no row or that column is "". It returns 2 when the query or GetString
    ''' throws, for example when the first column is NULL or not a string.
    ''' </summary>
    Private Function VerificaRegistro(ByVal NombreTablaBlob As String) As Integer
        Dim rs As SqlClient.SqlDataReader = Nothing
        Dim Valor As Integer
        Dim StrSQL As String
        Try
            Valor = 0
            StrSQL = "SELECT * FROM " & NombreTablaBlob
            If Not IsNothing(PCamposClave) Then
                StrSQL = StrSQL & " WHERE "
                For i = 0 To UBound(PCamposClave, 2)
                    StrSQL = StrSQL & PCamposClave(0, i) & " = " & Vb2Sql(PCamposClave(1, i), PCamposClave(2, i)) & " and "
                Next
                StrSQL = Trim(StrSQL)
                StrSQL = Left(StrSQL, Len(StrSQL) - 4)
            End If
            Dim Comando As New SqlClient.SqlCommand(StrSQL, Me.pConexionGL)
            rs = Comando.ExecuteReader
            If rs.Read Then
                If Not rs.GetString(0) = "" Then Valor = 1
            End If
            rs.Close()
        Catch ex As Exception
            Valor = 2
            MsgBox(ex.Message)
            Try 'Cerramos posible datareader
                ' rs is still Nothing if ExecuteReader failed. The resulting exception is caught
                ' and shown.
                rs.Close()
            Catch ex2 As Exception
                MsgBox(ex2.Message)
            End Try
        End Try
        VerificaRegistro = Valor
    End Function

    ''' <summary>
    ''' Resets only the keys and the file list. The connection, NoElimina and BlobStream are kept.
    ''' </summary>
    Sub Clear()
        Me.PCamposClave = Nothing
        PFiles = Nothing
    End Sub

#Region "Funciones Públicas"
    ''' <summary>
    ''' Turns a value into SQL literal text. When VbType is 0, the type is inferred: Empty becomes
    ''' string, Byte (17) becomes long, and Single, Currency and Decimal (4, 6, 14) become double.
    ''' </summary>
    Function Vb2Sql(ByVal VbValue As Object, Optional ByVal VbType As Integer = 0) As String
        'Por Omisión el tipo lo toma de la variable en VB (VARIANT)
        If VbType = 0 Then
            Select Case VarType(VbValue)
                Case 0 : VbType = vbString
                Case 17 : VbType = vbLong
                Case 4, 6, 14 : VbType = vbDouble
                Case Else : VbType = VarType(VbValue)
            End Select
        End If
        ' A DBNull value always gives "" whatever the type code.
        If VarType(VbValue) = vbNull Then
            Return ""
        End If

        Select Case VbType
            Case vbString
                ' Single quotes are doubled, so O'Neil becomes 'O''Neil'.
                VbValue = Replace(VbValue, "'", "''")
                Vb2Sql = "'" & VbValue & "'"
            Case vbDouble
                ' Commas are replaced with dots so a value formatted as 3,5 under a comma-decimal
                ' culture is sent as 3.5.
                Return Replace(Format(VbValue, ""), ",", ".")
            Case vbLong, VariantType.Long
                Return Format(VbValue, "")
            Case vbDate
                ' A non-date value equal to 0 with vbDate gives "", the same way Sql2Vb turns
                ' empty dates into 0.
                If VarType(VbValue) <> vbDate AndAlso VbValue = 0 Then
                    Return ""
                Else
                    ' The escaped slash keeps a literal "/" whatever the culture's date separator
                    ' is. Style 103 then makes SQL Server read the text as dd/mm/yyyy.
                    VbValue = Format(VbValue, "dd\/MM\/yyyy")
                    Return "CONVERT(Datetime,'" & VbValue & "',103)"
                End If

            Case vbBoolean
                ' Booleans are written as the letters S and N, which Sql2Vb reads back by
                ' comparing with "S".
                Return IIf(VbValue, "S", "N")
            Case Else : Return VbValue
        End Select
    End Function

    ''' <summary>
    ''' Turns a database value back into a VB value of the given type, with defaults for DBNull: ""
    ''' for strings and booleans, and 0 for numbers and dates.
    ''' </summary>
    Function Sql2Vb(ByVal SqlValue As Object, ByVal VbType As Integer) As Object
        Select Case VbType
            Case vbString
                If VarType(SqlValue) = vbNull Then SqlValue = ""
                Return SqlValue
            Case vbDouble
                If VarType(SqlValue) = vbNull Then SqlValue = 0.0
                ' Val only accepts a dot as the decimal separator, so the comma of a Decimal shown
                ' in a comma-decimal culture is swapped first.
                If VarType(SqlValue) = vbDecimal Then SqlValue = Replace(SqlValue, ",", ".")
                Return Val(SqlValue)
            Case vbLong, VariantType.Long
                If VarType(SqlValue) = vbNull Then SqlValue = 0.0
                If VarType(SqlValue) = vbDecimal Then SqlValue = Replace(SqlValue, ",", ".")
                Return CLng(Val(SqlValue))
            Case vbDate
                If VarType(SqlValue) = vbNull Then SqlValue = 0
                ' The type test skips the comparison once the value has been set to the Integer 0.
                ' A 1900-01-01 date, the SQL Server zero date, also becomes 0.
                If VarType(SqlValue) <> vbInteger AndAlso SqlValue = DateSerial(1900, 1, 1) Then SqlValue = 0 'nuevo
                Return SqlValue
            Case vbBoolean
                If VarType(SqlValue) = vbNull Then SqlValue = ""
                Return (SqlValue = "S")
            Case Else
                If VarType(SqlValue) = vbNull Then SqlValue = ""
                Return SqlValue
        End Select
    End Function

#End Region

End Class
