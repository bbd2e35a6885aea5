Imports System.Data.SqlClient
Imports Xunit
Imports DraviFen.Comercial

''' <summary>
''' Each test uses company T15 and removes its rows from both the header and the line tables in
''' Finally.
''' </summary>
Public Class GenDocumentoTests

    ''' <summary>
    ''' Adds the line keyed "1", clears it and sets Secuencia to 1, so every test's line starts with
    ''' empty fields apart from that sequence.
    ''' </summary>
    Private Shared Function Linea(oDoc As GenDocumento) As TDocumentoDetalle
        Dim oLinea As TDocumentoDetalle = oDoc.DetailsAdd("1")
        oLinea.Clear()
        oLinea.Secuencia = 1
        Return oLinea
    End Function

    <Fact>
    Public Sub Create_graba_el_centro_de_costo_y_el_comentario_de_la_linea_tal_como_vienen()
        Dim oDoc As New GenDocumento("T15", TestDb.ConnectionString, "30", "ANA")
        oDoc.TipoDocto = "FACTURA"
        oDoc.Correlativo = 15
        ' The apostrophe here and the backslash with "@" in the comment must be stored exactly as
        ' given.
        oDoc.CentroCosto = "O'Higgins"
        Linea(oDoc).Comentario = "Caja\@2"
        Dim oSql As New DraviFen.AccesoDatos.SQL(30)
        Try
            oSql.ConnectionOpen(TestDb.ConnectionString)
            ' Create runs inside a transaction, and the commit comes before the reads. Ejecutar
            ' reads on a separate connection, which sees only committed rows.
            oSql.BeginTransaction()
            ' Create returns the string "1" on success.
            Assert.Equal("1", oDoc.Create(oSql))
            oSql.Commit()
            Assert.Equal("O'Higgins", Ejecutar("select centrocosto from gen_documento where empresa = @p0", "T15"))
            Assert.Equal("Caja\@2", Ejecutar("select comentario from gen_documentod where empresa = @p0", "T15"))
        Finally
            oSql.ConnectionClose()
            Ejecutar("delete from gen_documento where empresa = @p0", "T15")
            Ejecutar("delete from gen_documentod where empresa = @p0", "T15")
        End Try
    End Sub

    ''' <summary>
    ''' Clear must reset every header field that was set, here the number, date and total, so that
    ''' RecordNull reports the header as empty.
    ''' </summary>
    <Fact>
    Public Sub Clear_deja_la_cabecera_vacia_como_la_lee_RecordNull()
        Dim oDoc As New GenDocumento("T15", TestDb.ConnectionString, "30", "ANA")
        oDoc.Numero = "15"
        oDoc.Fecha = #3/14/2024#
        oDoc.Total = "1190"
        oDoc.Clear()
        Assert.True(oDoc.RecordNull)
    End Sub

    <Fact>
    Public Sub Load_deja_cada_valor_de_la_linea_en_su_campo_y_la_linea_sin_cambios()
        Dim oDoc As New GenDocumento("T15", TestDb.ConnectionString, "30", "ANA")
        oDoc.TipoDocto = "FACTURA"
        oDoc.Correlativo = 15
        Dim oLinea As TDocumentoDetalle = Linea(oDoc)
        oLinea.VALOR1 = "1" : oLinea.VALOR2 = "2" : oLinea.VALOR20 = "20"
        ' GetSqlInsert targets gen_documentod. Replacing the table name writes the line into
        ' documentod, the table the select built below reads from.
        Ejecutar(oLinea.GetSqlInsert().Replace("insert into gen_documentod", "insert into documentod"))
        Try
            Dim oLeida As New TDocumentoDetalle("T15", TestDb.ConnectionString, "FACTURA", 15, 30)
            Using cn As New SqlConnection(TestDb.ConnectionString)
                cn.Open()
                Using oReader As SqlDataReader = New SqlCommand(oLeida.GetSqlSelect(), cn).ExecuteReader()
                    Assert.True(oReader.Read())
                    ' Load takes its values from the row the reader is already positioned on.
                    oLeida.Load(oReader)
                End Using
            End Using
            Assert.Equal({"1", "2", "20"}, {oLeida.VALOR1, oLeida.VALOR2, oLeida.VALOR20})
            ' Right after Load both modified flags are false. Assigning one field sets both, and
            ' GetSqlUpdate clears RecordModified again.
            Assert.False(oLeida.RecordModified)
            Assert.False(oLeida.RecordModified2)
            oLeida.VALOR2 = "3"
            Assert.True(oLeida.RecordModified)
            Assert.True(oLeida.RecordModified2)
            oLeida.GetSqlUpdate()
            Assert.False(oLeida.RecordModified)
        Finally
            Ejecutar("delete from documentod where empresa = @p0", "T15")
        End Try
    End Sub

    <Fact>
    Public Sub Delete_borra_la_cabecera_y_sus_lineas_y_da_el_resultado()
        Dim oDoc As New GenDocumento("T15", TestDb.ConnectionString, "30", "ANA")
        oDoc.TipoDocto = "FACTURA"
        oDoc.Correlativo = 15
        ' The header is inserted directly and the line through its generated insert. Delete then
        ' runs without a transaction and must leave zero rows in both tables.
        Ejecutar("insert into documento (empresa, tipodocto, correlativo) values (@p0, 'FACTURA', 15)", "T15")
        Ejecutar(Linea(oDoc).GetSqlInsert().Replace("insert into gen_documentod", "insert into documentod"))
        Dim oSql As New DraviFen.AccesoDatos.SQL(30)
        Try
            oSql.ConnectionOpen(TestDb.ConnectionString)
            Assert.Equal("1", oDoc.Delete(oSql))
            Assert.Equal(0, CInt(Ejecutar("select count(*) from documento where empresa = @p0", "T15")) + CInt(Ejecutar("select count(*) from documentod where empresa = @p0", "T15")))
        Finally
            oSql.ConnectionClose()
            ' The deletes repeat here so the rows go even if Delete failed.
            Ejecutar("delete from documento where empresa = @p0", "T15")
            Ejecutar("delete from documentod where empresa = @p0", "T15")
        End Try
    End Sub

End Class
