Imports Xunit
Imports DraviFen.Comunes

Public Class TGenTabCodTests

    <Fact>
    Public Sub Read_trae_los_codigos_del_tipo_con_valor1_distinto_de_cero_en_orden_de_valor1()
        Ejecutar("delete from gen_tabcod where empresa = @p0", "T011")
        Dim sInsert As String = "insert into gen_tabcod (empresa, tipo, codigo, texto, valor1) values (@p0, @p1, @p2, @p3, @p4)"
        Ejecutar(sInsert, "T011", "CONFIG.EMPRESA", "PAIS", "PERU", 2)
        Ejecutar(sInsert, "T011", "CONFIG.EMPRESA", "MONEDA", "PEN", 1)
        Ejecutar(sInsert, "T011", "CONFIG.EMPRESA", "RAZON", "Sin orden", 0)
        Ejecutar(sInsert, "T011", "CONFIG.OTRO", "PAIS", "CHILE", 3)
        Try
            Dim oTab As New TGenTabCod("T011", "CONFIG.EMPRESA", "%", TestDb.ConnectionString, 30)
            Assert.Equal(1L, oTab.Read())
            Assert.True(oTab.RecordFound)
            Assert.Equal(2L, oTab.DetailsCount())
            Assert.Equal("PERU", oTab.Details("PAIS").Texto)
            Assert.Equal(2.0, oTab.Details("PAIS").Valor1)

            Dim aLista As String() = Nothing
            oTab.GetList(aLista, TGenTabCodD.Cols.Codigo)
            Assert.Equal({Nothing, "MONEDA", "PAIS"}, aLista)

            Dim oVacia As New TGenTabCod("T011", "CONFIG.NADA", "%", TestDb.ConnectionString, 30)
            Assert.Equal(0L, oVacia.Read())
            Assert.False(oVacia.RecordFound)
        Finally
            Ejecutar("delete from gen_tabcod where empresa = @p0", "T011")
        End Try
    End Sub

End Class
