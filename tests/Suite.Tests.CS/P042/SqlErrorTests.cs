using System.Data.SqlClient;
using syneNia;
using Xunit;

namespace Suite.Tests.CS.P042
{
    public class SqlErrorTests
    {
        [Fact]
        public void Una_sentencia_que_falla_llega_al_llamador_como_el_error_que_informa()
        {
            var sq = new SQL();
            sq.ConnectionOpen(TestDb.ConnectionString);
            try
            {
                double filas;
                var e = Assert.Throws<SqlException>(() => sq.Write("UPDATE tabla_que_no_existe SET codigo = 'x'", out filas));
                Assert.Equal(208, e.Number);
                Assert.Equal("Invalid object name 'tabla_que_no_existe'.", e.Errors[0].Message);
            }
            finally
            {
                sq.ConnectionClose();
            }
        }
    }
}
