/*
 * Exercises DocumentoBC.ProcesaDocumentoCSV and GeneraFacturaDirecta against the test database.
 * Each test seeds rows with Compras.Ejecutar, reads the invoice definitions through Gen_TabCodBC,
 * feeds a CSV built by Compras.Csv and checks where each row lands in the returned datasets. xUnit
 * builds a new instance for every test, so the constructor's Compras.Preparar and Dispose's
 * Compras.Borrar run around each test. Seeding always comes before the definitions are read, so
 * changes made to gen_tabcod are already in oDsConfig when it is passed in.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Threading;
using ComercialBC;
using ComunesBC;
using Suite.Tests.CS.P044;
using Xunit;

namespace Suite.Tests.CS.P003
{
    // DocumentoBC.ProcesaDocumentoCSV: where an invoice of the purchase register lands, and why it is not taken.
    public class ProcesaDocumentoCSVTests : IDisposable
    {
        public ProcesaDocumentoCSVTests()
        {
            // Every instance runs under es-CL, with a comma as the decimal separator, so
            // culture-dependent parsing and formatting in the code under test behave the same on
            // any machine.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("es-CL");
            Compras.Preparar();
        }

        public void Dispose()
        {
            Compras.Borrar();
        }

        // Each case follows an invoice that matches OC 1, so the reason must come from the row itself.
        [Theory]
        [InlineData("33;99888777-6;502;10000;11900", false, "No se ha encontrado información de cuenta corriente para el RUT: 99888777-6")]
        [InlineData("46;76123456-7;503;20000;23800", false, "No se ha encontrado una definición para este tipo de factura en la tabla genérica")]
        [InlineData("33;76123456-7;504;42017;50000", false, "No se han encontrado Órdenes para saldar con esta factura")]
        [InlineData("33;76123456-7;507;42017;50000", false, "Documento ya procesado por Importación de Compras")]
        [InlineData("33;76123456-7;504;42017;50000", true, "")]
        [InlineData("33;77777777-7;508;20000;23800", true, "")]
        public void Una_factura_sin_orden_que_saldar_queda_sin_procesar_con_su_motivo(string sFactura, bool bFacturarSinOC, string sMotivo)
        {
            // This row is seeded in every case, but only the 507 row's RUT and folio match this
            // already imported purchase invoice, which is what yields the "ya procesado" reason;
            // folios 502, 503, 504 and 508 pass it by.
            Compras.Ejecutar("INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, Vigencia, Origen, Origen_Glosa) " +
                             "VALUES (@e, 'FACTURA COMPRA', '76123456-7', '507', 7, '2026-12-01', 'S', 'IMPORTACION COMPRAS', 'DTE: 33, Folio: 507, RUT: 76123456-7')");
            var oGen = new Gen_TabCodBC(TestDb.ConnectionString, Compras.Empresa);
            string sMsg, sValidaciones;
            // sMsg is reused: whatever TipoDoctoFactura and Rutexentos put there is overwritten by
            // ProcesaDocumentoCSV's own out argument, so the check after the call sees only the
            // run's message.
            DataSet oDsConfig = oGen.TipoDoctoFactura(out sMsg);
            DataSet oDsDirecta, oDsConRef, oDsSn, oDsOrden, oDsDif;
            BackgroundWorker bg = null;

            // The base invoice 501 comes first in the CSV and the case row second, so row 0 of the
            // direct table is 501 and a taken case row is row 1; on failure, the validations and
            // the message become the assertion text.
            Assert.True(new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN").ProcesaDocumentoCSV(
                Compras.Csv("33;76123456-7;501;100000;119000", sFactura), oDsConfig, oGen.Rutexentos(out sMsg), out sValidaciones,
                out oDsDirecta, out oDsConRef, out oDsSn, out oDsOrden, out oDsDif, out sMsg, ref bg, bFacturarSinOC,
                oDsConfig.Tables["IMP.COM.ANALISISE.OC"]), sValidaciones + sMsg);
            // A row's reason is no failure of the run.
            Assert.Equal("", sMsg);

            DataTable oDirecta = oDsDirecta.Tables["Encabezado"], oSn = oDsSn.Tables["Encabezado"];
            Assert.Equal("501", oDirecta.Rows[0]["Folio"]);
            if (bFacturarSinOC)
            {
                // Invoicing without an order, or from a service supplier, takes it as a service invoice of the service definition.
                Assert.Empty(oSn.Rows);
                Assert.Equal("SI", oDirecta.Rows[1]["Fact.Servicio"]);
                Assert.Equal("FACTURA COMPRA", oDirecta.Rows[1]["NuevoTipoDocto"]);
                return;
            }
            // Without invoicing without an order, the case row is refused: only the base invoice
            // stays direct, and the without-order table holds exactly the case row, with its
            // reason in Comentario.
            Assert.Equal(1, oDirecta.Rows.Count);
            Assert.Equal(sMotivo, Assert.Single(oSn.Select())["Comentario"]);
        }

        [Fact]
        public void Una_definicion_invalida_detiene_la_carga_con_las_validaciones()
        {
            // Each changed column is checked on its own: the type name in Texto2 gives the "NO
            // EXISTE" message and the value in Texto5 gives the classification message, and
            // ProcesaDocumentoCSV returns false with both listed.
            Compras.Ejecutar("UPDATE gen_tabcod SET Texto2 = 'NO EXISTE', Texto5 = '9' WHERE Empresa = @e AND Tipo = 'IMP.COM.FACTURA'");
            var oGen = new Gen_TabCodBC(TestDb.ConnectionString, Compras.Empresa);
            string sMsg, sValidaciones;
            DataSet oDsConfig = oGen.TipoDoctoFactura(out sMsg);
            DataSet oDsDirecta, oDsConRef, oDsSn, oDsOrden, oDsDif;
            BackgroundWorker bg = null;

            Assert.False(new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN").ProcesaDocumentoCSV(
                Compras.Csv("33;76123456-7;501;100000;119000"), oDsConfig, oGen.Rutexentos(out sMsg), out sValidaciones,
                out oDsDirecta, out oDsConRef, out oDsSn, out oDsOrden, out oDsDif, out sMsg, ref bg, false, oDsConfig.Tables["IMP.COM.ANALISISE.OC"]));
            Assert.Contains("El tipo de documento: NO EXISTE no está definido o vigente", sValidaciones);
            Assert.Contains("La Clasificación ingresada en la tabla genérica no pertenece a un número correcto", sValidaciones);
            // A failed definition stops the load before any result table is built, so the direct
            // dataset comes back with no tables.
            Assert.Empty(oDsDirecta.Tables);
        }

        [Fact]
        public void Una_factura_exenta_con_orden_lleva_el_analisis_de_la_orden()
        {
            // OC 3 of supplier 77777777-7 totals 23800, the same as invoice 508's total, and
            // carries PRJ1 in AnalisisE1. Registering ANALISISE1 under IMP.COM.ANALISISE.OC puts
            // it in the table passed as the last argument, and the final check expects PRJ1 to
            // come through.
            Compras.Ejecutar(@"INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, Proveedor, TipoCtaCte, Moneda, Paridad, Neto, SubTotal, Total, Vigencia, Aprobacion, Emitido, FactorMonto, AnalisisE1)
VALUES (@e, 'OC', '77777777-7', '3', 3, '2026-12-01', '77777777-7', 'PROVEEDOR', 'PESO', 1, 23800, 23800, 23800, 'S', 'S', 'S', 1, 'PRJ1')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo) VALUES (@e, 'IMP.COM.ANALISISE.OC', 'ANALISISE1')
INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Texto2) VALUES (@e, 'CONFIG.TABDOC', 'ANALISISE1', 'Proyecto')
UPDATE gen_tabcod SET Texto3 = '' WHERE Empresa = @e AND Tipo = 'IMP.COM.FACTURA'");
            var oGen = new Gen_TabCodBC(TestDb.ConnectionString, Compras.Empresa);
            string sMsg, sValidaciones;
            DataSet oDsConfig = oGen.TipoDoctoFactura(out sMsg);
            DataSet oDsDirecta, oDsConRef, oDsSn, oDsOrden, oDsDif;
            BackgroundWorker bg = null;

            Assert.True(new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN").ProcesaDocumentoCSV(
                Compras.Csv("33;77777777-7;508;20000;23800"), oDsConfig, oGen.Rutexentos(out sMsg), out sValidaciones,
                out oDsDirecta, out oDsConRef, out oDsSn, out oDsOrden, out oDsDif, out sMsg, ref bg, false,
                oDsConfig.Tables["IMP.COM.ANALISISE.OC"]), sValidaciones + sMsg);
            Assert.Equal("", sMsg);
            DataRow oFila = Assert.Single(oDsDirecta.Tables["Encabezado"].Rows.Cast<DataRow>());
            // The invoice is matched to the order with correlative 3, and the order's analysis
            // value lands in a column named after the code ANALISISE1.
            Assert.Equal("3", oFila["CorrelativoDoctoFlex"]);
            Assert.Equal("PRJ1", oFila["ANALISISE1"]);
        }

        // The invoice generated from a matched order takes over the order's installments, each with its own share.
        [Fact]
        public void Una_factura_directa_lleva_cada_cuota_de_la_orden_con_su_monto()
        {
            Compras.ConfigurarIntegrador();
            Compras.Ejecutar(@"UPDATE documentop SET Monto = 70000, MontoIngreso = 70000 WHERE Empresa = @e AND TipoDocto = 'OC' AND Correlativo = 1
INSERT INTO documentop (Empresa, TipoDocto, Correlativo, Linea, CodigoPago, TipoPago, FechaVcto, Monto, MontoIngreso) VALUES (@e, 'OC', 1, 2, 'CONTADO', 'S', '2026-12-31', 49000, 49000)");
            var oBC = new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN") { PeriodoLibro = "202612" };
            var oGen = new Gen_TabCodBC(TestDb.ConnectionString, Compras.Empresa);
            string sMsg, sValidaciones, sMsgIntegrador;
            DataSet oDsConfig = oGen.TipoDoctoFactura(out sMsg);
            DataSet oDsDirecta, oDsConRef, oDsSn, oDsOrden, oDsDif;
            BackgroundWorker bg = null;
            Assert.True(oBC.ProcesaDocumentoCSV(Compras.Csv("33;76123456-7;501;100000;119000"), oDsConfig, oGen.Rutexentos(out sMsg), out sValidaciones,
                out oDsDirecta, out oDsConRef, out oDsSn, out oDsOrden, out oDsDif, out sMsg, ref bg, false, oDsConfig.Tables["IMP.COM.ANALISISE.OC"]), sValidaciones + sMsg);
            // Assert.Single returns the only direct row, and setting its first column to true
            // marks it, which is what the "check = 'True'" filter below selects.
            Assert.Single(oDsDirecta.Tables["Encabezado"].Rows.Cast<DataRow>())[0] = true;

            oBC.GeneraFacturaDirecta(oDsDirecta.Tables["Encabezado"].Select("check = 'True'"), Compras.Integrador, out sMsgIntegrador, out sMsg);
            Assert.Equal("", sMsg);
            // Each installment of the order reappears on the generated FACTURA COMPRA in line
            // order with its own amount, 70000 and then 49000, rather than as one amount for the
            // whole total.
            Assert.Equal(new[] { 70000.0, 49000.0 }, Compras.Leer("SELECT MontoPago FROM documentop WHERE Empresa = @e AND TipoDocto = 'FACTURA COMPRA' ORDER BY Linea")
                .Rows.Cast<DataRow>().Select(r => Convert.ToDouble(r[0])));
        }
    }
}
