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
                Assert.Equal("87.02", FuncionesSQL.Vb2Sql(87.02));
                Assert.Equal("87.02", FuncionesSQL.Vb2Sql(87.02m));

                Assert.Equal(3L, FuncionesSQL.Sql2Vb(2.6, (int)FuncionesSQL.Sql2VbTypes.Long));
                Assert.Equal(default(DateTime), FuncionesSQL.Sql2Vb(new DateTime(1900, 1, 1), (int)FuncionesSQL.TipoDato.deFecha));
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = previa;
            }
        }
    }
}
