Imports Xunit
Imports welreLix

Public Class BeldaRioTests
    <Fact>
    Public Sub Vb2Sql_y_Sql2Vb_convierten_los_valores_como_los_leen_las_sentencias()
        Dim f As New BeldaRio()
        Assert.Equal("it''s", f.Vb2Sql("it's"))
        Assert.Equal("S", f.Vb2Sql(True))
        Assert.Equal("5/3/2024", f.Vb2Sql(New Date(2024, 3, 5)))
        Assert.Equal("", f.Vb2Sql(DBNull.Value, vbString))
        Assert.Equal(0.0#, f.Sql2Vb(DBNull.Value, vbDouble))
        Assert.Equal(New Date(1900, 1, 1), f.Sql2Vb(DBNull.Value, vbDate))
        Assert.True(f.Sql2Vb("S", vbBoolean))
        Assert.False(f.Sql2Vb(DBNull.Value, vbBoolean))
    End Sub
End Class
