using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ComunesBC;
using Xunit;

namespace Suite.Tests.CS.P005
{
    public class Gen_TabCodBCTests : IDisposable
    {
        const string Empresa = "T05";

        public Gen_TabCodBCTests()
        {
            Ejecutar("DELETE FROM gen_tabcod WHERE Empresa = @e");
            Fila("CONFIG.EMPRESA", "MONEDA", "DOLAR", null, null, null);
            Fila("GEN_MONEDA", "DOLAR", null, null, null, 2);
            Fila("IMP.COM.PARAMETROS", "DIFERENCIA.PARIDAD", "5", null, null, null);
            Fila("IMP.COM.PARAMETROS", "DIFERENCIA.AJUSTE", "3", null, null, null);
            Fila("CONFIG.PERIODO", "202601", null, "SN", null, null);
            Fila("CONFIG.PERIODO", "202602", null, "NS", null, null);
            Fila("CONFIG.PERIODO", "202603", null, "S", null, null);
            Fila("IMP.COM.FACTURA", "33", "FACTURA", null, null, null);
            Fila("IMP.COM.SERVICIOS", "SERV", "SERVICIO", null, null, null);
            Fila("IMP.COM.ANALISISE.OC", "ANALISISE10", null, null, null, null);
            Fila("IMP.COM.ANALISISE.OC", "ANALISISE2", null, null, null, null);
            Fila("CONFIG.TABDOC", "ANALISISE2", null, null, "Centro de costo", null);
            Fila("IMP.COM.RUT_EXCEP", "11111111-1", "P001", null, null, null);
        }

        public void Dispose()
        {
            Ejecutar("DELETE FROM gen_tabcod WHERE Empresa = @e");
        }

        [Fact]
        public void Al_iniciar_lee_la_moneda_local_y_los_periodos_abiertos_en_comercial()
        {
            var bc = new Gen_TabCodBC(TestDb.ConnectionString, Empresa);
            string moneda, msg;
            int decimales;
            double ajuste, paridad;
            List<string> periodos;

            Assert.True(bc.BuscaMoneda(out moneda, out decimales, out ajuste, out paridad, out msg), msg);
            Assert.Equal("DOLAR", moneda);
            Assert.Equal(2, decimales);
            Assert.Equal(3.0, ajuste);
            Assert.Equal(5.0, paridad);

            // Only the second character of Texto1 marks a period open in Comercial.
            Assert.True(bc.GetPeriodosComercial(true, out periodos, out msg), msg);
            Assert.Equal(new[] { "202603", "202602" }, periodos);
        }

        [Fact]
        public void Sin_configuracion_o_sin_conexion_responde_con_el_mensaje_y_no_lanza()
        {
            var sinDatos = new Gen_TabCodBC(TestDb.ConnectionString, "T05X");
            string moneda, msg;
            int decimales;
            double ajuste, paridad;
            List<string> periodos;

            Assert.False(sinDatos.BuscaMoneda(out moneda, out decimales, out ajuste, out paridad, out msg));
            Assert.StartsWith("No se ha podido identificar la Moneda Local", msg);
            Assert.False(sinDatos.GetPeriodosComercial(true, out periodos, out msg));
            Assert.Equal("No hay períodos abiertos en Comercial", msg);
            Assert.Empty(periodos);

            var sinConexion = new Gen_TabCodBC(TestDb.ConnectionString.Replace("Password=", "Password=x"), Empresa);
            Assert.False(sinConexion.BuscaMoneda(out moneda, out decimales, out ajuste, out paridad, out msg));
            Assert.Contains("Login failed", msg);
        }

        [Fact]
        public void Al_cargar_el_archivo_lee_los_tipos_de_documento_los_analisis_y_los_rut_exentos()
        {
            var bc = new Gen_TabCodBC(TestDb.ConnectionString, Empresa);
            string msg;

            DataSet ds = bc.TipoDoctoFactura(out msg);
            Assert.Equal("", msg);
            Assert.Equal("33", ds.Tables["IMP.COM.FACTURA"].Rows[0]["CODIGO"]);
            Assert.Equal("SERV", ds.Tables["IMP.COM.SERVICIOS"].Rows[0]["CODIGO"]);
            DataTable analisis = ds.Tables["IMP.COM.ANALISISE.OC"];
            Assert.Equal("ANALISISE2", analisis.Rows[0]["CODIGO"]);
            Assert.Equal("Centro de costo", analisis.Rows[0]["TITULO"]);
            Assert.Equal("ANALISISE10", analisis.Rows[1]["CODIGO"]);
            Assert.Equal(DBNull.Value, analisis.Rows[1]["TITULO"]);

            DataTable exentos = bc.Rutexentos(out msg);
            Assert.Equal("", msg);
            Assert.Equal("P001", exentos.Rows[0]["producto"]);
        }

        static void Fila(string tipo, string codigo, string texto, string texto1, string texto2, decimal? valor2)
        {
            Ejecutar("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Texto, Texto1, Texto2, Valor2) VALUES (@e, @t, @c, @x, @x1, @x2, @v2)",
                "@t", tipo, "@c", codigo, "@x", texto, "@x1", texto1, "@x2", texto2, "@v2", valor2);
        }

        static void Ejecutar(string sql, params object[] parametros)
        {
            using (var cnn = new SqlConnection(TestDb.ConnectionString))
            using (var cmd = new SqlCommand(sql, cnn))
            {
                cmd.Parameters.AddWithValue("@e", Empresa);
                for (int i = 0; i < parametros.Length; i += 2)
                    cmd.Parameters.AddWithValue((string)parametros[i], parametros[i + 1] ?? DBNull.Value);
                cnn.Open();
                cmd.ExecuteNonQuery();
            }
        }
    }
}
