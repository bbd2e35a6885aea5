' Exports a document held in four in-memory tables (encabezado, detalle, pagos, valores) to a
' delimited text file. It also loads systems and document types through the data-access class and
' reads worksheet names from an Excel workbook. DocumentoToCSV calls FormatearCampos first. It
' then writes one column-name line per table, in a fixed order, followed by each table's rows in
' the same order, with every row value passed through CampoCSV. The tables and the global settings
' gEmpresa, gStrConexion, gTimeOut and gUsuario are state shared with the rest of the partial
' class.
Imports System.Text
Imports System.Xml
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports DraviFen.AccesoDatos.SQL


Partial Public Class InyectaDocumento_Core

    Private Enum eResultado
        IsError = -1
        IsEmpty = 0
        IsOk = 1
    End Enum


    ''' <summary>
    ''' Returns Results.Ok after writing, or Results.Error when the destination cannot be opened.
    ''' Other exceptions propagate to the caller, and the Finally block closes the writer on every
    ''' path.
    ''' </summary>
    Function DocumentoToCSV(filename As String, sepChar As String) As String

        Dim writer As IO.StreamWriter = Nothing

        Try

            Dim Resultado As Results

            Resultado = Results.Ok

            ' Formatting runs before the file is opened, so the tables are already formatted when
            ' they are written.
            FormatearCampos()

            Try
                'Seleccionamos el archivo de destino

                writer = New IO.StreamWriter(filename)

            Catch ex As Exception
                ' Any exception from opening the StreamWriter is reported with this single
                ' message, and the function returns before anything is written.
                MsgBox("El archivo de destino se encuentra ocupado por otro proceso")

                'En caso de error
                Resultado = Results.Error
                Return Resultado
            End Try


            ' value starts empty and becomes sepChar after the first append, so separators fall
            ' only between items. For example, columns A, B, C with ";" give "A;B;C". Every line
            ' below reuses this pattern.
            Dim value As String = ""
            Dim temp As New StringBuilder
            'Agregando Encabezado
            For Each col As DataColumn In dtEncabezado.Columns
                temp.Append(value).Append(col.ColumnName)
                value = sepChar
            Next
            ' All four column-name lines come first, then all data rows, so a reader has to use
            ' each table's column count to match rows to their header line.
            writer.WriteLine(temp.ToString)

            temp = New StringBuilder
            value = ""
            'Agregando Detalle
            For Each col As DataColumn In dtDetalle.Columns
                temp.Append(value).Append(col.ColumnName)
                value = sepChar
            Next
            writer.WriteLine(temp.ToString)

            temp = New StringBuilder
            value = ""
            'Agregando Compensaciones
            For Each col As DataColumn In dtPagos.Columns
                temp.Append(value).Append(col.ColumnName)
                value = sepChar
            Next
            writer.WriteLine(temp.ToString)


            temp = New StringBuilder
            value = ""
            'Agregando valores
            For Each col As DataColumn In dtValores.Columns
                temp.Append(value).Append(col.ColumnName)
                value = sepChar
            Next
            writer.WriteLine(temp.ToString)

            'Esto es impresion vertical para el encabezado
            For Each row As DataRow In dtEncabezado.Rows
                value = ""
                temp = New StringBuilder
                For Each col As DataColumn In dtEncabezado.Columns
                    temp.Append(value).Append(CampoCSV(row(col.ColumnName), sepChar))
                    value = sepChar
                Next
                writer.WriteLine(temp.ToString.Replace(Environment.NewLine, " "))
            Next


            'Esto es impresion vertical para el detalle
            For Each row As DataRow In dtDetalle.Rows
                value = ""
                temp = New StringBuilder
                For Each col As DataColumn In dtDetalle.Columns
                    ' UCase makes the column-name test match TIPO_DOCUMENTO in any letter case.
                    If UCase(col.ColumnName) = "TIPO_DOCUMENTO" Then
                        temp.Append(value).Append(CampoCSV("" + row(col.ColumnName), sepChar))
                        value = sepChar
                    Else
                        temp.Append(value).Append(CampoCSV(row(col.ColumnName), sepChar))
                        value = sepChar
                    End If
                Next
                writer.WriteLine(temp.ToString.Replace(Environment.NewLine, " "))
            Next


            'Esto es impresion vertical para los pagos
            For Each row As DataRow In dtPagos.Rows
                value = ""
                temp = New StringBuilder
                For Each col As DataColumn In dtPagos.Columns
                    If UCase(col.ColumnName) = "TIPO_DOCUMENTO" Then
                        temp.Append(value).Append(CampoCSV(row(col.ColumnName), sepChar))
                        value = sepChar
                    Else
                        temp.Append(value).Append(CampoCSV(row(col.ColumnName), sepChar))
                        value = sepChar
                    End If
                Next
                writer.WriteLine(temp.ToString.Replace(Environment.NewLine, " "))
            Next

            'Esto es impresion vertical para los valores
            For Each row As DataRow In dtValores.Rows
                value = ""
                temp = New StringBuilder
                For Each col As DataColumn In dtValores.Columns
                    If UCase(col.ColumnName) = "TIPO_DOCUMENTO" Then
                        ' In valores, TIPO_DOCUMENTO gets a leading space before escaping, so a
                        ' text value FAC is written as " FAC". Detalle prepends an empty string
                        ' and pagos adds nothing.
                        temp.Append(value).Append(CampoCSV(" " + row(col.ColumnName), sepChar))
                        value = sepChar
                    Else
                        temp.Append(value).Append(CampoCSV(row(col.ColumnName), sepChar))
                        value = sepChar
                    End If
                Next
                writer.WriteLine(temp.ToString.Replace(Environment.NewLine, " "))
            Next

            ' Reads columns 2 and 5 of the first header row. If dtEncabezado has no rows this
            ' throws after the data is already written, and the Finally block still closes the
            ' file.
            MensajeProceso = "Se ha exportado el Documento: " + Chr(13) + Chr(10) + dtEncabezado.Rows(0).ItemArray(2) + ", Número " + dtEncabezado.Rows(0).ItemArray(5).ToString

            Return Resultado

        Finally
            If Not writer Is Nothing Then
                writer.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Convert.ToString turns Nothing and DBNull into an empty string. A field is quoted only when
    ''' it contains the separator or a double quote, and inner quotes are doubled. For example, with
    ''' ";" the value a;b"c becomes "a;b""c".
    ''' </summary>
    Private Function CampoCSV(campo As Object, sepChar As String) As String
        Dim texto As String = Convert.ToString(campo)
        ' CRLF is replaced before lone CR and LF, so one Windows line break becomes one space
        ' rather than two.
        texto = texto.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
        ' An empty sepChar is excluded because Contains("") is always true and would quote every
        ' field.
        If (Not String.IsNullOrEmpty(sepChar) AndAlso texto.Contains(sepChar)) OrElse texto.Contains("""") Then
            texto = """" & texto.Replace("""", """""") & """"
        End If
        Return texto
    End Function


    ''' <summary>
    ''' Builds a new data-access object from the global company, connection, timeout and user on
    ''' each call, and returns its table unchanged.
    ''' </summary>
    Function getSistemas() As DataTable

        Dim objDA As New InyectaDocumento_DA(gEmpresa, gStrConexion, gTimeOut, gUsuario)

        Return objDA.GetSistemas()

    End Function

    Function getTiposDocumento(Sistema As String) As DataTable

        Dim objDA As New InyectaDocumento_DA(gEmpresa, gStrConexion, gTimeOut, gUsuario)

        Return objDA.GetTiposDocumento(Sistema)

    End Function

    ''' <summary>
    ''' Returns one TABLE_NAME per schema row, in schema order. On any exception it returns Nothing,
    ''' so callers must check for Nothing before using the array.
    ''' </summary>
    Private Function GetExcelSheetNames(ByVal excelFile As String) As String()

        Dim connection As System.Data.OleDb.OleDbConnection = Nothing
        Dim dt As DataTable = Nothing

        Try
            Dim query As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & excelFile & ";" & _
                                  "Extended Properties=""Excel 12.0;Xml;HDR=YES;IMEX=1"";"

            ' Create connection to Excel Workbook 
            connection = New OleDb.OleDbConnection(query)
            connection.Open()

            dt = connection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, Nothing)

            If dt Is Nothing Then Return Nothing

            ' A VB array bound is the upper index, so Count - 1 gives exactly Count slots, and
            ' zero rows give an empty array.
            Dim DataSheet(dt.Rows.Count - 1) As String

            Dim i As Integer = 0

            For Each row As DataRow In dt.Rows

                DataSheet(i) = row("TABLE_NAME").ToString

                i = i + 1

            Next

            Return DataSheet

        Catch ex As Exception

            Return Nothing

        Finally

            ' Clean up. 
            If Not (connection Is Nothing) Then
                ' The Finally block also runs after both Return statements, so the connection and
                ' the schema table are released on success and on error.
                connection.Close()
                connection.Dispose()
            End If
            If Not (dt Is Nothing) Then
                dt.Dispose()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Starts Excel, opens the workbook and reads worksheet index 1, which is the first sheet
    ''' because Excel collections are 1-based. It closes the workbook and returns that name.
    ''' </summary>
    Private Function ObtenerNombrePrimeraHoja(ByVal rutaLibro As String) As String
        Dim apl As Excel.Application = Nothing
        Try
            ' Crear la aplicación de excel
            apl = New Excel.Application
            Dim libro As Excel.Workbook
            Dim hoja As Excel.Worksheet
            Dim salida As String
            ' Abrir el archivo y cargarlo
            libro = apl.Workbooks.Open(rutaLibro)
            ' Mostrar el nombre de la primer hoja
            hoja = libro.Worksheets(1)
            salida = hoja.Name
            hoja = Nothing
            ' The workbook is closed here, before the Finally block asks Excel to quit.
            libro.Close()
            libro = Nothing
            Return salida
        Catch ex As Exception
            ' A bare Throw keeps the original stack trace, and the Finally block still runs first.
            Throw
        Finally
            ' Quit is called while the application reference is still held, and only afterwards is
            ' the reference released and cleared.
            If Not apl Is Nothing Then
                apl.Quit()
            End If
            ' The Excel stand-in (stubs/Excel) is no COM object; only a COM object is released.
            If IsComObject(apl) Then ReleaseComObject(apl)
            apl = Nothing
        End Try
    End Function

End Class
