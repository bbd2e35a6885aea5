/*
 * Tests the purchase-invoice import from CSV through DocumentoBC, down to the rows it leaves in
 * the database. xUnit creates a new instance for each Fact, so the constructor runs
 * Compras.Preparar and Compras.ConfigurarIntegrador before every test and Dispose runs
 * Compras.Borrar after it. Each test builds a DocumentoBC for period 202612 and loads CSV rows
 * through Cargar, which sorts them into direct, unprocessed, by-order and by-difference data sets.
 * The test then marks rows by setting column 0 to true and calls GeneraFacturaDirecta or
 * GeneraFacturaxOrden with Compras.Integrador. Compras.Leer reads back the tables that were
 * written.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Threading;
using ComercialBC;
using ComunesBC;
using Xunit;

namespace Suite.Tests.CS.P044
{
    // The jobs of FrmMain ("Cargar Archivo", "Generar Documentos") as it joins Gen_TabCodBC and DocumentoBC,
    // with the integrator stand-in that the program starts.
    public class ImportacionComprasTests : IDisposable
    {
        public ImportacionComprasTests()
        {
            // The test thread uses the es-CL culture, so numbers and dates follow Chilean Spanish
            // formats, such as the comma as decimal separator, when the code under test formats or
            // parses them.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("es-CL");
            Compras.Preparar();
            Compras.ConfigurarIntegrador();
        }

        public void Dispose()
        {
            Compras.Borrar();
        }

        /// <summary>
        /// Runs the same steps as the load job: it reads the invoice document-type configuration
        /// and the exempt-RUT table, then runs ProcesaDocumentoCSV and asserts that it succeeded.
        /// It returns the direct data set and hands back the unprocessed, by-order and
        /// by-difference sets through out parameters.
        /// </summary>
        static DataSet Cargar(DocumentoBC oBC, DataTable oDtCsv, out DataSet oDsSnProcesar, out DataSet oDsOrden, out DataSet oDsDif)
        {
            var oGen = new Gen_TabCodBC(TestDb.ConnectionString, Compras.Empresa);
            string sMsg, sValidaciones;
            DataSet oDsConfig = oGen.TipoDoctoFactura(out sMsg);
            // The configuration read must report no message; asserting here stops the test before
            // the CSV is processed with incomplete configuration.
            Assert.Equal("", sMsg);
            DataTable oDtExentos = oGen.Rutexentos(out sMsg);
            DataSet oDsDirecta, oDsConRef;
            // A null BackgroundWorker is passed by reference, so processing runs on the test
            // thread.
            BackgroundWorker bg = null;
            // The last argument is the "IMP.COM.ANALISISE.OC" table of the same configuration set.
            // On failure, the assertion message joins the validation text and the error message.
            Assert.True(oBC.ProcesaDocumentoCSV(oDtCsv, oDsConfig, oDtExentos, out sValidaciones, out oDsDirecta, out oDsConRef, out oDsSnProcesar,
                out oDsOrden, out oDsDif, out sMsg, ref bg, false, oDsConfig.Tables["IMP.COM.ANALISISE.OC"]), sValidaciones + sMsg);
            return oDsDirecta;
        }

        [Fact]
        public void Cargar_y_generar_los_documentos_conciliados_integra_la_factura_y_la_deja_procesada()
        {
            var oBC = new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN") { PeriodoLibro = "202612" };
            DataSet oDsSn, oDsOrden, oDsDif;
            // The CSV fields are document type 33, supplier RUT, folio 501, net 100000 and total
            // 119000, as the Origen_Glosa, Neto and Total assertions below show.
            DataSet oDsDirecta = Cargar(oBC, Compras.Csv("33;76123456-7;501;100000;119000"), out oDsSn, out oDsOrden, out oDsDif);

            // Exactly one header matches directly, and it points to order OC with correlative 1.
            DataRow oFila = Assert.Single(oDsDirecta.Tables["Encabezado"].Rows.Cast<DataRow>());
            Assert.Equal("OC", oFila["TipoDoctoRaltaren"]);
            Assert.Equal("1", oFila["CorrelativoDoctoFlex"]);
            // Column 0 is the check column, and the Select below only picks rows marked true, so
            // unmarked rows are not generated.
            oFila[0] = true;
            string sMsgIntegrador, sMsg;
            oBC.GeneraFacturaDirecta(oDsDirecta.Tables["Encabezado"].Select("check = 'True'"), Compras.Integrador, out sMsgIntegrador, out sMsg);

            Assert.Equal("", sMsg);
            // The integrator's message names the integrated document type and folio.
            Assert.Contains("INTEGRADO: TIPODOCTO: FACTURA COMPRA Numero: 501", sMsgIntegrador);
            DataRow oDoc = Assert.Single(Compras.Leer("SELECT * FROM documento WHERE Empresa = @e AND TipoDocto = 'FACTURA COMPRA'").Rows.Cast<DataRow>());
            Assert.Equal("IMPORTACION COMPRAS", oDoc["Origen"]);
            Assert.Equal("DTE: 33, Folio: 501, RUT: 76123456-7", oDoc["Origen_Glosa"]);
            Assert.Equal(100000m, Convert.ToDecimal(oDoc["Neto"]));
            Assert.Equal(119000m, Convert.ToDecimal(oDoc["Total"]));
            Assert.Equal(1, Convert.ToInt32(oDoc["NroMensaje"]));
            Assert.Equal("OC", Compras.Leer("SELECT TipoDoctoOrigen FROM documentod WHERE Empresa = @e AND TipoDocto = 'FACTURA COMPRA'").Rows[0][0]);
            // After a successful integration no staging row is left in gen_documento.
            Assert.Equal(0, Compras.Leer("SELECT * FROM gen_documento WHERE Empresa = @e").Rows.Count);
            // The invoice correlative advanced once, from 0 to 1.
            Assert.Equal(1, Convert.ToInt32(Compras.Leer("SELECT Correlativo FROM TipoCorrelativo WHERE Empresa = @e").Rows[0][0]));

            // Loaded again, the invoice is no longer offered: it is listed as processed.
            oDsDirecta = Cargar(oBC, Compras.Csv("33;76123456-7;501;100000;119000"), out oDsSn, out oDsOrden, out oDsDif);
            // On the second load the same CSV row no longer reaches the direct set.
            Assert.Empty(oDsDirecta.Tables["Encabezado"].Rows);
            // Instead it shows up in the unprocessed set, with this comment.
            Assert.Equal("Documento ya procesado por Importación de Compras", oDsSn.Tables["Encabezado"].Rows[0]["Comentario"]);
        }

        [Fact]
        public void Si_el_integrador_rechaza_el_documento_se_borra_lo_preparado_y_no_se_folia()
        {
            // The correlative that the import takes next is already used by another invoice.
            Compras.Ejecutar("INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, Vigencia) VALUES (@e, 'FACTURA COMPRA', 'X', '9', 1, '2026-12-01', 'S')");
            var oBC = new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN") { PeriodoLibro = "202612" };
            DataSet oDsSn, oDsOrden, oDsDif;
            DataSet oDsDirecta = Cargar(oBC, Compras.Csv("33;76123456-7;501;100000;119000"), out oDsSn, out oDsOrden, out oDsDif);
            // The single direct row is marked without checking the header count, because the
            // matching itself is not under test here.
            oDsDirecta.Tables["Encabezado"].Rows[0][0] = true;

            string sMsgIntegrador, sMsg;
            oBC.GeneraFacturaDirecta(oDsDirecta.Tables["Encabezado"].Select("check = 'True'"), Compras.Integrador, out sMsgIntegrador, out sMsg);

            // The integrator rejects the document because correlative 1 is already taken by the
            // row inserted above.
            Assert.Contains("ya existe, no se puede integrar", sMsgIntegrador);
            // The integration batch row is flagged with Error = S.
            Assert.Equal("S", Compras.Leer("SELECT Error FROM IntegracionDoctosBAT WHERE Empresa = @e").Rows[0][0]);
            // All three staging tables must be empty after the rejection.
            foreach (string sTabla in new[] { "gen_documento", "gen_documentod", "gen_documentop" })
                Assert.Equal(0, Compras.Leer("SELECT * FROM " + sTabla + " WHERE Empresa = @e").Rows.Count);
            Assert.Equal(0, Compras.Leer("SELECT * FROM documento WHERE Empresa = @e AND Origen = 'IMPORTACION COMPRAS'").Rows.Count);
            // The correlative stays at 0, so the rejected attempt consumed no folio.
            Assert.Equal(0, Convert.ToInt32(Compras.Leer("SELECT Correlativo FROM TipoCorrelativo WHERE Empresa = @e").Rows[0][0]));
        }

        [Fact]
        public void Generar_por_orden_salda_la_linea_indicada_y_exige_una_linea()
        {
            var oBC = new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN") { PeriodoLibro = "202612" };
            DataSet oDsSn, oDsOrden, oDsDif;
            // Folio 505 has net 30000 and total 35700, which includes 5700 of tax at 19%. It
            // matches order correlative 2 rather than being imported directly.
            Cargar(oBC, Compras.Csv("33;76123456-7;505;30000;35700"), out oDsSn, out oDsOrden, out oDsDif);
            DataRow oEnc = Assert.Single(oDsOrden.Tables["Encabezado"].Rows.Cast<DataRow>());
            Assert.Equal("2", oEnc["Correlativo"]);
            DataRow oDet = Assert.Single(oDsOrden.Tables["Detalle"].Rows.Cast<DataRow>());
            // The detail row offers the lines "1,2" to choose from, and its Linea column starts
            // unset.
            Assert.Equal("1,2", oDet["CantLineas"]);
            oEnc[0] = true;
            oDet[0] = true;

            string sMsgProceso, sMsg;
            // With the header and detail marked but no Linea chosen, generation refuses with a
            // message and writes no invoice.
            oBC.GeneraFacturaxOrden(oDsOrden, Compras.Integrador, out sMsgProceso, out sMsg);
            Assert.Contains("No ha indicado una linea a la cual saldar", sMsgProceso);
            Assert.Equal(0, Compras.Leer("SELECT * FROM documento WHERE Empresa = @e AND TipoDocto = 'FACTURA COMPRA'").Rows.Count);

            oDet["Linea"] = "1";
            oBC.GeneraFacturaxOrden(oDsOrden, Compras.Integrador, out sMsgProceso, out sMsg);
            Assert.Equal("", sMsg);
            Assert.Contains("INTEGRADO: TIPODOCTO: FACTURA COMPRA Numero: 505", sMsgProceso);
            DataRow oLinea = Assert.Single(Compras.Leer("SELECT * FROM documentod WHERE Empresa = @e AND TipoDocto = 'FACTURA COMPRA'").Rows.Cast<DataRow>());
            Assert.Equal(2, Convert.ToInt32(oLinea["CorrelativoOrigen"]));
            Assert.Equal(1, Convert.ToInt32(oLinea["SecuenciaOrigen"]));
            // Staged with total 0, the invoice takes its amounts from its line (net 30000, tax 5700).
            DataRow oDoc = Assert.Single(Compras.Leer("SELECT * FROM documento WHERE Empresa = @e AND TipoDocto = 'FACTURA COMPRA'").Rows.Cast<DataRow>());
            Assert.Equal(30000m, Convert.ToDecimal(oDoc["Neto"]));
            Assert.Equal(35700m, Convert.ToDecimal(oDoc["Total"]));
        }

        // Each payment taken over from the order's installments carries the installment's share of what is billed:
        // for the whole order (OC 1) its own amount, for one line (OC 2) the line's total in the installment's proportion.
        [Fact]
        public void Generar_por_orden_lleva_cada_cuota_de_la_orden_con_su_parte_de_lo_facturado()
        {
            // This sets up two installments per order. OC 1 gets 70000 + 49000 = 119000, its full
            // total. OC 2 gets 39667 + 19833 = 59500.
            Compras.Ejecutar(@"UPDATE documentop SET Monto = 70000, MontoIngreso = 70000 WHERE Empresa = @e AND TipoDocto = 'OC' AND Correlativo = 1
UPDATE documentop SET Monto = 39667, MontoIngreso = 39667 WHERE Empresa = @e AND TipoDocto = 'OC' AND Correlativo = 2
INSERT INTO documentop (Empresa, TipoDocto, Correlativo, Linea, CodigoPago, TipoPago, FechaVcto, Monto, MontoIngreso) VALUES (@e, 'OC', 1, 2, 'CONTADO', 'S', '2026-12-31', 49000, 49000)
INSERT INTO documentop (Empresa, TipoDocto, Correlativo, Linea, CodigoPago, TipoPago, FechaVcto, Monto, MontoIngreso) VALUES (@e, 'OC', 2, 2, 'CONTADO', 'S', '2026-12-31', 19833, 19833)");
            var oBC = new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN") { PeriodoLibro = "202612" };
            DataSet oDsSn, oDsOrden, oDsDif;
            Cargar(oBC, Compras.Csv("33;76123456-7;505;30000;35700", "33;76123456-7;507;100003;119003"), out oDsSn, out oDsOrden, out oDsDif);
            // Each table of both sets must hold exactly one row, and that row gets marked.
            foreach (DataSet oDs in new[] { oDsOrden, oDsDif })
                foreach (DataTable oTabla in oDs.Tables)
                    Assert.Single(oTabla.Rows.Cast<DataRow>())[0] = true;
            oDsOrden.Tables["Detalle"].Rows[0]["Linea"] = "1";

            string sMsgProceso, sMsg;
            // Each set is generated by its own call, and each call must report success.
            Assert.True(oBC.GeneraFacturaxOrden(oDsOrden, Compras.Integrador, out sMsgProceso, out sMsg), sMsg);
            Assert.True(oBC.GeneraFacturaxOrden(oDsDif, Compras.Integrador, out sMsgProceso, out sMsg), sMsg);
            DataTable oPagos = Compras.Leer("SELECT d.Numero, p.MontoIngreso, p.MontoPago FROM documentop p INNER JOIN documento d ON d.Empresa = p.Empresa AND d.TipoDocto = p.TipoDocto " +
                                            "AND d.Correlativo = p.Correlativo WHERE p.Empresa = @e AND p.TipoDocto = 'FACTURA COMPRA' ORDER BY d.Numero, p.Linea");
            // For 505 the line's 30000 is split in proportion: 30000 × 39667 / 59500 ≈ 20000 and
            // 30000 × 19833 / 59500 ≈ 10000. For 507 the order is billed whole, so its
            // installments carry over as 70000 and 49000. Rows are ordered by folio, then by
            // payment line.
            Assert.Equal(new[] { "505 20000 20000", "505 10000 10000", "507 70000 70000", "507 49000 49000" },
                oPagos.Rows.Cast<DataRow>().Select(r => r[0] + " " + Convert.ToDouble(r[1]) + " " + Convert.ToDouble(r[2])));
        }

        [Fact]
        public void Generar_por_diferencia_de_total_factura_la_orden_entera_con_el_total_de_sus_lineas()
        {
            var oBC = new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN") { PeriodoLibro = "202612" };
            DataSet oDsSn, oDsOrden, oDsDif;
            // The CSV amounts (net 100003, total 119003) differ from order 1, so the row goes to
            // the difference set.
            Cargar(oBC, Compras.Csv("33;76123456-7;507;100003;119003"), out oDsSn, out oDsOrden, out oDsDif);
            DataRow oEnc = Assert.Single(oDsDif.Tables["Encabezado"].Rows.Cast<DataRow>());
            Assert.Equal("1", oEnc["Correlativo"]);
            oEnc[0] = true;
            // The difference set must hold exactly one detail row, and it is marked along with the
            // header.
            Assert.Single(oDsDif.Tables["Detalle"].Rows.Cast<DataRow>())[0] = true;

            string sMsgProceso, sMsg;
            oBC.GeneraFacturaxOrden(oDsDif, Compras.Integrador, out sMsgProceso, out sMsg);
            Assert.Equal("", sMsg);
            Assert.Contains("INTEGRADO: TIPODOCTO: FACTURA COMPRA Numero: 507", sMsgProceso);
            DataRow oDoc = Assert.Single(Compras.Leer("SELECT * FROM documento WHERE Empresa = @e AND TipoDocto = 'FACTURA COMPRA'").Rows.Cast<DataRow>());
            // The invoice takes the order's amounts, net 100000 and total 119000, not the CSV's.
            Assert.Equal(100000m, Convert.ToDecimal(oDoc["Neto"]));
            Assert.Equal(119000m, Convert.ToDecimal(oDoc["Total"]));
        }

        [Fact]
        public void Generar_por_orden_no_integra_un_folio_que_el_proveedor_ya_tiene()
        {
            // The same supplier already has an invoice with folio 505, at correlative 9.
            Compras.Ejecutar("INSERT INTO documento (Empresa, TipoDocto, CtaCte, Numero, Correlativo, Fecha, Vigencia) VALUES (@e, 'FACTURA COMPRA', '76123456-7', '505', 9, '2026-12-01', 'S')");
            var oBC = new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN") { PeriodoLibro = "202612" };
            DataSet oDsSn, oDsOrden, oDsDif;
            Cargar(oBC, Compras.Csv("33;76123456-7;505;30000;35700"), out oDsSn, out oDsOrden, out oDsDif);
            Assert.Single(oDsOrden.Tables["Encabezado"].Rows.Cast<DataRow>())[0] = true;
            DataRow oDet = Assert.Single(oDsOrden.Tables["Detalle"].Rows.Cast<DataRow>());
            oDet[0] = true;
            oDet["Linea"] = "1";

            string sMsgProceso, sMsg;
            oBC.GeneraFacturaxOrden(oDsOrden, Compras.Integrador, out sMsgProceso, out sMsg);
            // Generation stops on the duplicate folio for that supplier.
            Assert.Contains("La Factura con número: 505, Proveedor: 76123456-7 ya existe en el sistema", sMsgProceso);
            // Only the pre-existing invoice remains.
            Assert.Equal("505", Assert.Single(Compras.Leer("SELECT Numero FROM documento WHERE Empresa = @e AND TipoDocto = 'FACTURA COMPRA'").Rows.Cast<DataRow>())[0]);
            // No staging rows are left behind.
            Assert.Equal(0, Compras.Leer("SELECT * FROM gen_documento WHERE Empresa = @e").Rows.Count);
        }

        [Fact]
        public void Generar_por_diferencia_dos_facturas_de_una_orden_llevan_cada_una_su_ajuste()
        {
            var oBC = new DocumentoBC(TestDb.ConnectionString, Compras.Empresa, "ADMIN") { PeriodoLibro = "202612" };
            DataSet oDsSn, oDsOrden, oDsDif;
            // Both folios match order 1: 507 totals 119003 and 508 totals 118998, against the
            // order's 119000.
            Cargar(oBC, Compras.Csv("33;76123456-7;507;100003;119003", "33;76123456-7;508;99998;118998"), out oDsSn, out oDsOrden, out oDsDif);
            // Every row of every table in the difference set is marked.
            foreach (DataTable oTabla in oDsDif.Tables)
                foreach (DataRow oFila in oTabla.Rows)
                    oFila[0] = true;

            string sMsgProceso, sMsg;
            Assert.True(oBC.GeneraFacturaxOrden(oDsDif, Compras.Integrador, out sMsgProceso, out sMsg), sMsg);
            DataTable oValores = Compras.Leer("SELECT d.Numero, v.Nombre, v.Monto FROM documentov v INNER JOIN documento d ON d.Empresa = v.Empresa AND d.TipoDocto = v.TipoDocto " +
                                              "AND d.Correlativo = v.Correlativo WHERE v.Empresa = @e AND v.TipoDocto = 'FACTURA COMPRA' ORDER BY d.Numero");
            // Each invoice carries its own adjustment against the order's total: 119003 − 119000 =
            // 3 as a surcharge for 507, and 119000 − 118998 = 2 as a discount for 508.
            Assert.Equal(new[] { "507 Recargo 3", "508 Descto 2" }, oValores.Rows.Cast<DataRow>().Select(r => r[0] + " " + r[1] + " " + Convert.ToDouble(r[2])));
            // The staging table for these values is empty after integration.
            Assert.Equal(0, Compras.Leer("SELECT * FROM gen_documentov WHERE Empresa = @e").Rows.Count);
        }
    }
}
