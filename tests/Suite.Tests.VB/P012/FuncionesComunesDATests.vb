Imports Xunit
Imports welreLix

Public Class FuncionesComunesDATests
    ''' <summary>
    ''' The type codes that the gen_tabcod loaders pass: 8 text, 5 decimal, 3 integer, 7 date,
    ''' 11 S/N flag; a NULL gives each type's empty value.
    ''' </summary>
    <Fact>
    Public Sub Vb2Sql_y_Sql2Vb_convierten_segun_el_codigo_de_tipo()
        Dim f As New FuncionesComunesDA()
        Assert.Equal("O''Higgins", f.Vb2Sql("O'Higgins", 8))
        Assert.Equal("12.5", f.Vb2Sql(12.5, 5))
        Assert.Equal("05/03/2024", f.Vb2Sql(New Date(2024, 3, 5), 7))
        Assert.Equal("S", f.Vb2Sql(True, 11))
        Assert.Equal("", f.Vb2Sql(DBNull.Value, 8))
        Assert.Equal("", f.Sql2Vb(DBNull.Value, 8))
        Assert.Equal(12.5, f.Sql2Vb("12.5", 5))
        Assert.Equal(0.0, f.Sql2Vb("", 5))
        Assert.Equal(7L, f.Sql2Vb(7.0D, 3))
        Assert.Equal(New Date(1900, 1, 1), f.Sql2Vb(DBNull.Value, 7))
        Assert.True(f.Sql2Vb("S", 11))
        Assert.False(f.Sql2Vb(DBNull.Value, 11))
    End Sub
End Class
