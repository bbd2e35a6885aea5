Imports Xunit
Imports DraviFen.Comunes

''' <summary>
''' Each test works only on gen_tabcod rows of company T011 and deletes them again, so other data in
''' the shared database is left alone.
''' </summary>
Public Class TGenTabCodTests

    ''' <summary>
    ''' Of the four rows inserted, only two count: RAZON has valor1 0, and the CHILE row belongs to
    ''' type CONFIG.OTRO.
    ''' </summary>
    <Fact>
    Public Sub Read_trae_los_codigos_del_tipo_con_valor1_distinto_de_cero_en_orden_de_valor1()
        ' The delete runs before the inserts, so rows left behind by a run that failed partway
        ' cannot change the counts asserted below.
        Ejecutar("delete from gen_tabcod where empresa = @p0", "T011")
        Dim sInsert As String = "insert into gen_tabcod (empresa, tipo, codigo, texto, valor1) values (@p0, @p1, @p2, @p3, @p4)"
        Ejecutar(sInsert, "T011", "CONFIG.EMPRESA", "PAIS", "PERU", 2)
        Ejecutar(sInsert, "T011", "CONFIG.EMPRESA", "MONEDA", "PEN", 1)
        Ejecutar(sInsert, "T011", "CONFIG.EMPRESA", "RAZON", "Sin orden", 0)
        Ejecutar(sInsert, "T011", "CONFIG.OTRO", "PAIS", "CHILE", 3)
        Try
            Dim oTab As New TGenTabCod("T011", "CONFIG.EMPRESA", "%", TestDb.ConnectionString, 30)
            ' Read returns 1 when the type has rows and 0 when it has none, as the empty
            ' CONFIG.NADA case shows further down.
            Assert.Equal(1L, oTab.Read())
            Assert.True(oTab.RecordFound)
            Assert.Equal(2L, oTab.DetailsCount())
            Assert.Equal("PERU", oTab.Details("PAIS").Texto)
            Assert.Equal(2.0, oTab.Details("PAIS").Valor1)

            Dim aLista As String() = Nothing
            oTab.GetList(aLista, TGenTabCodD.Cols.Codigo)
            ' GetList leaves index 0 as Nothing and fills the codes from index 1, in valor1 order:
            ' MONEDA (1) comes before PAIS (2).
            Assert.Equal({Nothing, "MONEDA", "PAIS"}, aLista)

            Dim oVacia As New TGenTabCod("T011", "CONFIG.NADA", "%", TestDb.ConnectionString, 30)
            Assert.Equal(0L, oVacia.Read())
            Assert.False(oVacia.RecordFound)
        Finally
            Ejecutar("delete from gen_tabcod where empresa = @p0", "T011")
        End Try
    End Sub

    ''' <summary>
    ''' The value holds a backslash and a decimal. Under es-CL the decimal separator is a comma, and
    ''' the value 1.5 must still read back as 1.5.
    ''' </summary>
    <Fact>
    Public Sub Create_graba_el_codigo_y_sus_detalles_y_devuelve_exito()
        Ejecutar("delete from gen_tabcod where empresa = @p0", "T011")
        Dim oTab As New TGenTabCod("T011", "CONFIG.EMPRESA", "PAIS", TestDb.ConnectionString, 30)
        Dim oDetalle As New TGenTabCodD("T011", TestDb.ConnectionString, "CONFIG.PAIS", "CL")
        oDetalle.Texto = "C:\CHILE"
        oDetalle.Valor1 = 1.5
        oTab.DetailsAdd(oDetalle)
        Dim oSql As New DraviFen.AccesoDatos.SQL(30)
        Dim oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-CL")
            oSql.ConnectionOpen(TestDb.ConnectionString)
            ' Create writes the code and its detail through the open connection and returns 1 on
            ' success.
            Assert.Equal(1L, oTab.Create(oSql))
            Assert.Equal("C:\CHILE", Ejecutar("select texto from gen_tabcod where empresa = @p0 and codigo = @p1", "T011", "CL"))
            Assert.Equal(1.5, CDbl(Ejecutar("select valor1 from gen_tabcod where empresa = @p0 and codigo = @p1", "T011", "CL")))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCultura
            oSql.ConnectionClose()
            Ejecutar("delete from gen_tabcod where empresa = @p0", "T011")
        End Try
    End Sub

End Class
