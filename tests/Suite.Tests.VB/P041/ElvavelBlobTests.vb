Imports System.Data.SqlClient
Imports System.IO
Imports Xunit
Imports welreLix

''' <summary>
''' elvavelBlob keeps a file in blob_documentos under the keys given and gives it back to the folder
''' that the RUTA file names, or as a stream. The file's name is what follows the last "\" of its path.
''' </summary>
Public Class ElvavelBlobTests

    <Fact>
    Public Sub Guarda_un_archivo_y_lo_devuelve_a_la_carpeta_y_como_stream()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "p041blob" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(sDir, "salida"))
        Dim sIni As String = Path.Combine(sDir, "ruta.xml")
        IO.File.WriteAllText(sIni, "<RUTA>" & Path.Combine(sDir, "salida") & "</RUTA>")
        Dim aDatos(2499) As Byte
        Call New Random(41).NextBytes(aDatos)
        IO.File.WriteAllBytes(Path.Combine(sDir, "doc41.bin"), aDatos)
        IO.File.WriteAllText(Path.Combine(sDir, "doc41.txt"), "segunda version")

        Using oCnn As New SqlConnection(TestDb.ConnectionString)
            oCnn.Open()
            Call New SqlCommand("DELETE FROM blob_documentos WHERE Empresa = 'T41'", oCnn).ExecuteNonQuery()
            Dim oBlob As New elvavelBlob With {.pConexionGL = oCnn}
            oBlob.AgregaClaves("Empresa", "T41", vbString)
            oBlob.AgregaClaves("TipoDocto", "FACTURA", vbString)
            oBlob.AgregaClaves("Correlativo", 7, vbLong)

            Assert.Equal("", oBlob.GuardarBlob("blob_documentos", sDir & "\doc41.bin", "fname", "blobimg", True))
            Dim sArchivo As String = oBlob.CargaBlob("blob_documentos", sIni, "fname", "blobimg")
            Assert.Equal(aDatos, IO.File.ReadAllBytes(sArchivo))
            Assert.Equal("doc41.bin", Path.GetFileName(sArchivo.Replace("\", "/")))

            ' A second file under the same keys replaces the first.
            Assert.Equal("", oBlob.GuardarBlob("blob_documentos", sDir & "\doc41.txt", "fname", "blobimg", True))
            Assert.Equal("doc41.txt", oBlob.RescataNombreBlob("blob_documentos", "fname"))
            Assert.Equal("STREAM", oBlob.CargaBlob("blob_documentos", sIni, "fname", "blobimg", True, False))
            Assert.Equal("segunda version", New StreamReader(oBlob.BlobStream).ReadToEnd())
            Assert.Equal(1, New SqlCommand("SELECT COUNT(*) FROM blob_documentos WHERE Empresa = 'T41'", oCnn).ExecuteScalar())

            ' Without the stream the file goes in by chunks (UPDATETEXT), and comes back as it went in.
            oBlob.NoElimina = False
            Assert.Equal("", oBlob.GuardarBlob("blob_documentos", sDir & "\doc41.bin", "fname", "blobimg"))
            Assert.Equal(aDatos, IO.File.ReadAllBytes(oBlob.CargaBlob("blob_documentos", sIni, "fname", "blobimg")))

            Call New SqlCommand("DELETE FROM blob_documentos WHERE Empresa = 'T41'", oCnn).ExecuteNonQuery()
        End Using
        Directory.Delete(sDir, True)
    End Sub

    <Fact>
    Public Sub Una_clave_de_fecha_pasa_a_literal_sql_y_la_fecha_nula_a_vacio()
        Dim oBlob As New elvavelBlob
        Assert.Equal("CONVERT(Datetime,'05/03/2024',103)", oBlob.Vb2Sql(New Date(2024, 3, 5), vbDate))
        Assert.Equal("", oBlob.Vb2Sql(oBlob.Sql2Vb(DBNull.Value, vbDate), vbDate))
    End Sub
End Class
