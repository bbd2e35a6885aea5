Imports System.IO
Imports System.IO.Compression
Imports Xunit
Imports welreLix

''' <summary>
''' InterfazExcel.LeerExcel reads the first sheet of a workbook made here (through the Excel stand-in):
''' row 1 names the columns, data stops at the first row whose column A is empty.
''' </summary>
Public Class InterfazExcelTests

    ''' <summary>
    ''' Builds an inline-string cell; the text goes in as is, so it must already be valid XML.
    ''' </summary>
    Private Shared Function Celda(ByVal sRef As String, ByVal sTexto As String) As String
        Return "<c r=""" & sRef & """ t=""inlineStr""><is><t>" & sTexto & "</t></is></c>"
    End Function

    ''' <summary>
    ''' Writes the minimal package parts to a 'partes' folder and zips them into stock.xlsx beside
    ''' it; the single sheet, named Stock, has a full row 2, a row 3 without column C, no row 4 and
    ''' a row 5.
    ''' </summary>
    Private Shared Function CrearLibro(ByVal sDir As String) As String
        Dim sPartes As String = Path.Combine(sDir, "partes")
        Dim oArchivos As New Dictionary(Of String, String) From {
            {"[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>"},
            {"_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>"},
            {"xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""Stock"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>"},
            {"xl/worksheets/sheet1.xml", "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>" &
                "<row r=""1"">" & Celda("A1", "Producto") & Celda("B1", "Cantidad") & Celda("C1", "Glosa") & "</row>" &
                "<row r=""2"">" & Celda("A2", "P001") & "<c r=""B2""><v>12.5</v></c>" & Celda("C2", "Tornillo") & "</row>" &
                "<row r=""3"">" & Celda("A3", "P002") & "<c r=""B3""><v>3</v></c></row>" &
                "<row r=""5"">" & Celda("A5", "P009") & "</row></sheetData></worksheet>"}}
        For Each oParte In oArchivos
            ' Keys carry subfolders such as xl/worksheets, so each part's folder is made first;
            ' the first call also creates sDir.
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(sPartes, oParte.Key)))
            IO.File.WriteAllText(Path.Combine(sPartes, oParte.Key), oParte.Value)
        Next
        Dim sLibro As String = Path.Combine(sDir, "stock.xlsx")
        ' Entries are stored relative to 'partes', putting [Content_Types].xml at the archive
        ' root; the workbook sits outside that folder so it is not zipped into itself.
        ZipFile.CreateFromDirectory(sPartes, sLibro)
        Return sLibro
    End Function

    <Fact>
    Public Sub LeerExcel_carga_la_primera_hoja_hasta_la_primera_fila_vacia()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "p041xls" & Guid.NewGuid().ToString("N"))
        Dim oExcel As New InterfazExcel With {.rutaArchivoExcel = CrearLibro(sDir)}
        Dim sMsg As String = Nothing

        ' sMsg becomes the failure message if LeerExcel returns False.
        Assert.True(oExcel.LeerExcel(sMsg), sMsg)

        ' The table takes the sheet's name.
        Dim oTabla As DataTable = oExcel.salidaDataset.Tables("Stock")
        Assert.Equal({"Producto", "Cantidad", "Glosa"}, oTabla.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        ' Row 4 is missing, so column A is empty there and P009 in row 5 is never read.
        Assert.Equal(2, oTabla.Rows.Count)
        ' The numeric cell B2 comes back as the text 12.5.
        Assert.Equal({"P001", "12.5", "Tornillo"}, oTabla.Rows(0).ItemArray.Select(Function(v) CStr(v)).ToArray())
        ' The missing C3 reads as an empty string.
        Assert.Equal({"P002", "3", ""}, oTabla.Rows(1).ItemArray.Select(Function(v) CStr(v)).ToArray())
        ' Reached only when every assertion passes.
        Directory.Delete(sDir, True)
    End Sub
End Class
