using System.Data;
using DraviFen.AccesoDatos;
using Xunit;

namespace Suite.Tests.CS.P017
{
    public class SQLTests
    {
        [Fact]
        public void Lo_escrito_se_lee_dentro_de_la_transaccion_y_el_rollback_no_deja_nada()
        {
            const string lectura = "SELECT Descripcion FROM gen_tabcod WHERE Empresa = 'T17' AND Tipo = 'PRUEBA'";
            SQL oSql = new SQL(30);
            oSql.ConnectionOpen(TestDb.ConnectionString);
            try
            {
                double filas = 0;
                DataTable dt = null;
                oSql.BeginTransaction();
                long resultado = oSql.Write("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('T17', 'PRUEBA', 'A', 'Fila de prueba')", ref filas);
                Assert.Equal((long)SQL.Results.Ok, resultado);
                Assert.Equal(1, filas);
                oSql.Read(lectura, ref dt);
                Assert.Equal("Fila de prueba", dt.Rows[0]["Descripcion"]);

                oSql.Rollback();
                oSql.Read(lectura, ref dt);
                Assert.Empty(dt.Rows);
            }
            finally
            {
                oSql.ConnectionClose();
            }
        }
    }
}
