using System.Data;
using System.Data.SqlClient;
using syneNia;
using Xunit;

namespace Suite.Tests.CS.P042
{
    public class SQLTests
    {
        [Fact]
        public void El_commit_guarda_lo_escrito_en_la_transaccion_y_el_rollback_no_deja_nada()
        {
            SQL sq = new SQL();
            sq.New(30);
            sq.ConnectionOpen(TestDb.ConnectionString);
            try
            {
                double filas;
                DataTable dt;
                sq.BeginTransaction();
                sq.Write("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('T42', 'PRUEBA', 'A', 'Deshecha')", out filas);
                sq.Rollback();

                sq.BeginTransaction();
                double resultado = sq.Write("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion) VALUES ('T42', 'PRUEBA', 'B', 'Guardada')", out filas);
                sq.Commit();
                Assert.Equal((double)SQL.Results.Ok, resultado);
                Assert.Equal(1, filas);

                sq.Read("SELECT Codigo, Descripcion FROM gen_tabcod WHERE Empresa = 'T42' AND Tipo = 'PRUEBA'", out dt);
                Assert.Single(dt.Rows);
                Assert.Equal("Guardada", dt.Rows[0]["Descripcion"]);
            }
            finally
            {
                double filas;
                sq.Write("DELETE FROM gen_tabcod WHERE Empresa = 'T42'", out filas);
                sq.ConnectionClose();
            }
        }

        [Fact]
        public void Read_con_lector_lo_entrega_al_llamador_con_las_filas()
        {
            SQL sq = new SQL();
            sq.ConnectionOpen(TestDb.ConnectionString);
            try
            {
                SqlDataReader rd;
                sq.Read("SELECT Texto FROM gen_tabcod WHERE Empresa = '01' AND Tipo = 'CONFIG.EMPRESA' AND Codigo = 'RAZON'", out rd);
                Assert.True(rd.Read());
                Assert.Equal("Empresa de Prueba S.A.", rd.GetString(0));
                rd.Close();
            }
            finally
            {
                sq.ConnectionClose();
            }
        }
    }
}
