' Reads the first worksheet of the workbook at rutaArchivoExcel into a new string-typed DataTable
' in salidaDataset, named after that sheet. Row 1 supplies the column names and the rows below
' supply the data. Success returns True; any exception returns False with its message in msgErr,
' and Excel is quit in every case.
Imports Microsoft.Office.Interop
Imports System.Data

Public Class InterfazExcel
    Public salidaDataset As New DataSet
    Public rutaArchivoExcel As String

    Public Function LeerExcel(ByRef msgErr As String) As Boolean
        Dim retVal As Boolean
        Dim objExcel As Excel.Application = Nothing
        Try
            retVal = False
            msgErr = ""

            Dim strRutaArchivo As String = rutaArchivoExcel 'RutaPlano
            objExcel = CreateObject("Excel.Application")
            objExcel.Workbooks.Open(strRutaArchivo)
            objExcel.Visible = False

            ' DataSet table names must be unique, so a second call on a sheet with the same name
            ' throws here and the error ends up in msgErr.
            Dim dtFichero As DataTable = salidaDataset.Tables.Add(objExcel.Worksheets(1).Name)

            Dim posr_excel As Integer = 1
            Dim posc_excel As Integer = 1

            ' Headers are read left to right until the first empty cell; headers in A1..C1 with D1
            ' empty give 3 columns.
            While Not IsNothing(objExcel.Worksheets(1).Cells(posr_excel, posc_excel).Value) AndAlso objExcel.Worksheets(1).Cells(posr_excel, posc_excel).Value.ToString <> ""
                dtFichero.Columns.Add(objExcel.Worksheets(1).Cells(posr_excel, posc_excel).Value.ToString, Type.GetType("System.String"))
                posc_excel += 1
            End While

            Dim columnas As Integer = posc_excel - 1

            posr_excel = 2


            Dim drNuevoRegistro As DataRow


            ' Reading stops at the first row whose column A is empty, even if later rows have
            ' data.
            While Not IsNothing(objExcel.Worksheets(1).Cells(posr_excel, 1).Value)
                If objExcel.Worksheets(1).Cells(posr_excel, 1).Value.ToString = "" Then Exit While
                drNuevoRegistro = dtFichero.NewRow
                For posc_excel = 1 To columnas
                    If Not IsNothing((objExcel.Worksheets(1).Cells(posr_excel, posc_excel).Value)) Then
                        drNuevoRegistro(posc_excel - 1) = objExcel.Worksheets(1).Cells(posr_excel, posc_excel).Value.ToString
                    Else
                        drNuevoRegistro(posc_excel - 1) = ""
                    End If

                Next
                dtFichero.Rows.Add(drNuevoRegistro)
                posr_excel += 1
            End While


            ' Excel is set to Nothing after Quit so the Finally block does not quit it a second
            ' time.
            If Not (objExcel Is Nothing) Then
                objExcel.Quit()
                objExcel = Nothing
            End If

            retVal = True

        Catch ex As Exception
            msgErr = ex.Message
        Finally
            If Not (objExcel Is Nothing) Then
                objExcel.Quit()
                objExcel = Nothing
            End If
        End Try

        Return retVal
    End Function
    
End Class
