using System;
using System.Globalization;
using System.Threading;
using DraviFen.AccesoDatos;
using Xunit;

namespace Suite.Tests.CS.P017
{
    public class FuncionesSQLTests
    {
        [Fact]
        public void Vb2Sql_y_Sql2Vb_convierten_los_valores_como_los_leen_las_sentencias()
        {
            CultureInfo previa = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("es-CL");
            try
            {
                Assert.Equal("it''s", FuncionesSQL.Vb2Sql("it's", (int)FuncionesSQL.VB2SQLType.TipoString));
                Assert.Equal("87.02", FuncionesSQL.Vb2Sql(87.02));
                Assert.Equal("87.02", FuncionesSQL.Vb2Sql(87.02m));
                Assert.Equal("S", FuncionesSQL.Vb2Sql(true));
                Assert.Equal("N", FuncionesSQL.Vb2Sql(false));
                Assert.Equal("", FuncionesSQL.Vb2Sql(DBNull.Value, (int)FuncionesSQL.VB2SQLType.TipoString));
                Assert.Equal("01/01/1900", FuncionesSQL.Vb2Sql(new DateTime(1900, 1, 1), (int)FuncionesSQL.VB2SQLType.TipoFecha));

                Assert.Equal("", FuncionesSQL.Sql2Vb(DBNull.Value, (int)FuncionesSQL.TipoDato.deString));
                Assert.Equal(87.02, FuncionesSQL.Sql2Vb(87.02m, 5));
                Assert.Equal(0.0, FuncionesSQL.Sql2Vb(DBNull.Value, 5));
                Assert.Equal(3L, FuncionesSQL.Sql2Vb(2.6, (int)FuncionesSQL.Sql2VbTypes.Long));
                Assert.Equal(0L, FuncionesSQL.Sql2Vb(DBNull.Value, (int)FuncionesSQL.Sql2VbTypes.Long));
                Assert.Equal(default(DateTime), FuncionesSQL.Sql2Vb(new DateTime(1900, 1, 1), (int)FuncionesSQL.TipoDato.deFecha));
                Assert.Equal(default(DateTime), FuncionesSQL.Sql2Vb(DBNull.Value, (int)FuncionesSQL.TipoDato.deFecha));
                Assert.Equal(true, FuncionesSQL.Sql2Vb("S", 11));
                Assert.Equal(false, FuncionesSQL.Sql2Vb(DBNull.Value, 11));
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = previa;
            }
        }
    }
}
