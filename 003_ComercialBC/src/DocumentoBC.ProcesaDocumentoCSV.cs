/*
 * Matches the rows of an imported invoice table against the configured document types, and against
 * existing orders or documents found for each supplier's accounts. The results are sorted into
 * DataSets for display. ProcesaDocumentoCSV first validates the type configuration, builds the
 * list of exempt RUTs and runs the per-invoice order queries. It then walks each distinct
 * TIPODOC/TIPOCOMPRA pair, once for non-exempt suppliers and, when exempt RUTs exist, once more
 * for exempt ones. Invoices with a matching configuration become DoctoxProcesObj entries, and
 * their SinReferencias and MultipleLinea flags decide where each one ends up. Entries with exactly
 * one reference fill the direct header table, and GrillaSinReferencias builds the rest from a copy
 * of the input taken before rows were deleted from the caller's table.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Text;
using ComercialDC;
using static ralvoTec.ComercialObj;
using ComunesBC;
using static ralvoTec.ComunesObj;

namespace ComercialBC
{
    public partial class DocumentoBC
    {
        /// <summary>
        /// Returns true only when every step completes. It returns false in two ways: a
        /// type-configuration validation failure, which fills Validaciones and throws nothing, or
        /// any exception, whose message lands in Msg. The out DataSets are created empty up front,
        /// so on an early return they hold whatever had been assigned by then. The input table
        /// oDtCSV is changed in place: rows are deleted from it and the deletions are accepted.
        /// </summary>
        public bool ProcesaDocumentoCSV(DataTable oDtCSV, DataSet oDsTipoDoctos, DataTable oDtExcentos, out string Validaciones, out DataSet oDsFacturaDirecta, out DataSet oDsFacturaConRef, out DataSet oDsFacturaSnProcesar, out DataSet oDsOrdenFactura, out DataSet oDsOrdenFactDif, out string Msg, ref BackgroundWorker bg, bool bFacturarSinOrdenCompra = false, DataTable oDtColsAnalisisE = null)
        {
            bool b_res = false;
            DataTable dtRecibido;
            var dtDoctosRaltaren = new DataTable();
            // Msg doubles as the out parameter for nearly every helper call below, so its value is
            // overwritten repeatedly. Only the calls followed by an explicit check abort the run.
            Msg = "";
            Validaciones = "";
            oDsFacturaDirecta = new DataSet();
            oDsFacturaConRef = new DataSet();
            oDsFacturaSnProcesar = new DataSet();
            string sRutsExcentos = "";
            oDsOrdenFactura = new DataSet();
            oDsOrdenFactDif = new DataSet();
            // An empty table makes every Rows.Count test on the analysis configuration fail, so
            // all ten analysis fields stay empty and no analysis columns are written.
            if (oDtColsAnalisisE == null) oDtColsAnalisisE = new DataTable();

            try
            {
                // The worker is optional; every progress report uses 0 percent and only changes
                // the status text.
                if (bg != null)
                    bg.ReportProgress(0, "Iniciando carga de valores");
                Gen_TabCodBC oGen_TabCodBC = new Gen_TabCodBC(sConn, sEmpresa);
                oGen_TabCodBC.BuscaMoneda(out string sMonedaLocal, out int iNumDecimalesL, out double nDiferenciaAjuste, out double nDiferenciaParidad, out Msg);

                StringBuilder sbMsg;
                DataRow[] rowsFacturas;
                DataRow[] rowsDocumentos;
                // The copy keeps every original row for GrillaSinReferencias at the end. Without
                // it, the rows deleted from oDtCSV during the removal pass would be lost to that
                // step.
                dtRecibido = oDtCSV.Copy();
                sbMsg = new StringBuilder();

                //Capturamos los valores recibidos del excel
                List<TipoDocumentosFactura> lstTiposFactura = ArmaObjetoTipoDocumentos(oDsTipoDoctos, out Msg);
                // Throwing here sends the message to the catch block, which returns false with Msg
                // set.
                if (Msg != "") throw new Exception(Msg);
                string sValidaciones;
                sValidaciones = ValidaTipoDocto(lstTiposFactura, out Msg);
                if (Msg != "") throw new Exception(Msg);
                // Validation findings are returned to the caller with a header line instead of
                // being thrown; processing stops before any query runs.
                if (sValidaciones != "")
                {
                    sbMsg.AppendLine("Al validar los documentos definidos, se informa lo siguiente: ");
                    sbMsg.AppendLine("");
                    sbMsg.AppendLine(sValidaciones);
                    Validaciones = sbMsg.ToString();
                    return false;
                }

                //Creamos lo indispensable
                foreach (DataRow row in oDtExcentos.Rows)
                {
                    // Builds a quoted, comma-separated list for use in Select IN clauses. For
                    // example, rows X and Y give 'X', 'Y'. An empty exempt table leaves the string
                    // empty, and the filters below then omit their exempt clauses.
                    if (sRutsExcentos == "")
                        sRutsExcentos = "\'" + row[0].ToString() + "\'";
                    else
                        sRutsExcentos = sRutsExcentos + ", \'" + row[0].ToString() + "\'";
                }

                if (bg != null)
                    bg.ReportProgress(0, "Revisando Ordenes por Factura");
                // Both order queries run over the full input before any rows are removed from it;
                // their results are returned as out DataSets and also handed to
                // GrillaSinReferencias.
                oDsOrdenFactura = BuscaOrdenesxFactura(oDtCSV, lstTiposFactura, sRutsExcentos, out Msg, ref bg, oDtColsAnalisisE);
                // Same query as above, with the extra trailing argument set to true; its result is
                // kept separately in oDsOrdenFactDif.
                oDsOrdenFactDif = BuscaOrdenesxFactura(oDtCSV, lstTiposFactura, sRutsExcentos, out Msg, ref bg, oDtColsAnalisisE, true);

                DocumentoDC oDocumentoDC = new DocumentoDC(sConn, sEmpresa);
                sbMsg = new StringBuilder();
                List<DoctoxProcesObj> lstDoctosxProcesar = new List<DoctoxProcesObj>();


                // Obtengo los tipos distintos de la GRID que voy a procesar
                var dvdtFacturas = new DataView(oDtCSV);
                // ToTable with distinct set to true keeps one row per TIPODOC/TIPOCOMPRA pair, so
                // each pair is processed once. Column 0 is the type and column 1 is the purchase
                // type.
                DataTable dtFacturas = dvdtFacturas.ToTable(true, "TIPODOC", "TIPOCOMPRA");

                if (bg != null)
                    bg.ReportProgress(0, "Revisando Facturas con Orden");

                //Proceso todas las facturas que quiero procesar
                foreach (DataRow row in dtFacturas.Rows)
                {
                    string TipoDoctoAct = row[0].ToString();
                    string TipoCompraAct = row[1].ToString().ToUpper();
                    // Rows with an empty TIPODOC are never turned into entries here, so they stay
                    // in oDtCSV for the leftover pass further down.
                    if (TipoDoctoAct == "")
                        continue;

                    // The filter uses DataTable expression syntax. When exempt RUTs exist, a NOT
                    // IN clause leaves those suppliers for the exempt pass of the same pair. For
                    // example, with pair T/C and exempt list 'X', 'Y', the filter reads TIPODOC =
                    // 'T' AND TIPOCOMPRA = 'C' AND RUTPROVEEDOR NOT IN ('X', 'Y').
                    rowsFacturas = oDtCSV.Select("TIPODOC = '" + TipoDoctoAct + "' AND TIPOCOMPRA = '" + TipoCompraAct + "' " +
                                                 (sRutsExcentos != "" ? "AND RUTPROVEEDOR NOT IN (" + sRutsExcentos + ")" : ""));
                    foreach (DataRow rowFact in rowsFacturas)
                    {
                        if (bg != null)
                            bg.ReportProgress(0, "Revisando Facturas con Orden");

                        // The lookup depends only on the current pair, so every invoice of this
                        // pair gets the same configuration list.
                        List<TipoDocumentosFactura> lstTipoDocFact = lstTiposFactura.Where(x => x.TipoDte == TipoDoctoAct && x.TipoCompra == TipoCompraAct).ToList();
                        // Without a configuration the invoice gets no entry and only a note in
                        // sbMsg.
                        if (lstTipoDocFact.Count <= 0)
                        {
                            sbMsg.AppendLine(" - No se ha podido procesar los documentos TipoDTE: " + TipoDoctoAct + " TipoCompra: " + TipoCompraAct + ", revisar la tabla genérica correspondiente");
                            continue;
                        }

                        //Proceso todos los tipos de documento que puede tener la factura
                        foreach (TipoDocumentosFactura oTipoDocFac in lstTipoDocFact)
                        {
                            // One entry is created per configuration, so an invoice whose pair has
                            // two configurations appears twice in lstDoctosxProcesar, with
                            // different generation types.
                            DoctoxProcesObj doctoxProcesObj = new DoctoxProcesObj();
                            doctoxProcesObj.ListCtaCte = new List<string>();
                            //Factura
                            doctoxProcesObj.TipoDte = rowFact["TIPODOC"].ToString();
                            doctoxProcesObj.Folio = rowFact["FOLIO"].ToString();
                            // Convert.ToDateTime on the cell text throws on an unparseable date.
                            // That aborts the whole run through the catch block rather than
                            // skipping the row.
                            doctoxProcesObj.FechaDocto = Convert.ToDateTime(rowFact["FECHADOCTO"].ToString()).ToShortDateString();
                            doctoxProcesObj.Monto = rowFact["MONTOTOTAL"].ToString();
                            doctoxProcesObj.RazonSocial = rowFact["RAZONSOCIAL"].ToString();
                            doctoxProcesObj.Rut = rowFact["RUTPROVEEDOR"].ToString();
                            doctoxProcesObj.NuevoTipoDocto = oTipoDocFac.TipoDoctoGeneracion;
                            doctoxProcesObj.TipoPago = oTipoDocFac.TipoPago;
                            doctoxProcesObj.Clasificacion = oTipoDocFac.Clasificacion;
                            doctoxProcesObj.TipoCompra = oTipoDocFac.TipoCompra;
                            // The acceptance date falls back to the document date when FECHAACUSE
                            // is empty.
                            doctoxProcesObj.FechaAceptacion = (rowFact["FECHAACUSE"].ToString() != "" ? Convert.ToDateTime(rowFact["FECHAACUSE"].ToString()).ToShortDateString() : Convert.ToDateTime(rowFact["FECHADOCTO"].ToString()).ToShortDateString());
                            // The test compares text, so only an exact "0" in MONTONETO selects
                            // MONTOEXENTO. For example, net "0" and exempt "5000" give "5000"; net
                            // "1200" gives "1200".
                            doctoxProcesObj.TotalFactura = rowFact["MONTONETO"].ToString() != "0" ? rowFact["MONTONETO"].ToString() : rowFact["MONTOEXENTO"].ToString();

                            // Busco la cuenta corriente para poder buscar en Raltaren la orden o la factura
                            DataTable dtCtaCte = oDocumentoDC.SelectCtaCte(rowFact["RUTPROVEEDOR"].ToString(), "PROVEEDOR", true, out Msg);
                            List<string> lstCtasCtes = new List<string>();
                            if (dtCtaCte.Rows.Count > 0)
                            {
                                foreach (DataRow rowCtaCte in dtCtaCte.Rows)
                                {
                                    lstCtasCtes.Add(rowCtaCte["CTACTE"].ToString());
                                }
                            }
                            else
                            {
                                // A supplier with no account ends here as an entry with a comment
                                // and SinReferencias set, so it never reaches the direct table.
                                doctoxProcesObj.Comentario = "No se ha encontrado información de cuenta corriente para el RUT: " + doctoxProcesObj.Rut;
                                doctoxProcesObj.MultipleLinea = false;
                                doctoxProcesObj.SinReferencias = true;
                                lstDoctosxProcesar.Add(doctoxProcesObj);
                                continue;
                            }

                            // Renombreo los objetos para mejor entendimiento porque ya estoy en otro Binding
                            foreach (string CtaCte in lstCtasCtes)
                            {
                                string CtaCteAux = CtaCte;
                                doctoxProcesObj.ListCtaCte.Add(CtaCteAux);
                            }

                            //Busco si la factura ya esta procesada
                            bool bExiste = oDocumentoDC.SelectDocumentoProcesado(doctoxProcesObj.NuevoTipoDocto, rowFact[1].ToString(), doctoxProcesObj.Rut, doctoxProcesObj.Folio, doctoxProcesObj.Monto.ToString(), out Msg);
                            if (bExiste)
                            {
                                doctoxProcesObj.Comentario = Msg;
                                doctoxProcesObj.MultipleLinea = false;
                                doctoxProcesObj.SinReferencias = true;
                                lstDoctosxProcesar.Add(doctoxProcesObj);
                                continue;
                            }

                            // Candidates are searched by the configured source document type, the
                            // invoice's total amount and all of the supplier's accounts. The
                            // analysis configuration is passed along, so the result carries the
                            // analysis columns read further down.
                            dtDoctosRaltaren = oDocumentoDC.SelectDocumento(oTipoDocFac.TipoDocto, rowFact["MONTOTOTAL"].ToString(), lstCtasCtes, "PROVEEDOR", out Msg, oDtColsAnalisisE);

                            // An empty filter string returns every row of the result.
                            rowsDocumentos = dtDoctosRaltaren.Select("");

                            if (dtDoctosRaltaren.Rows.Count <= 0)
                            {
                                doctoxProcesObj.MultipleLinea = false;
                                doctoxProcesObj.SinReferencias = true;
                                doctoxProcesObj.Comentario = "No se encontraron Órdenes para relacionar";
                            }
                            else
                            {
                                // With no follow-up type, the code prefers a single unassigned row
                                // whose SALDO is TOTAL. For example, if three unassigned rows come
                                // back and two have SALDO TOTAL, the first filter yields 2, not 1.
                                // The fallback then takes all three unassigned rows, and the entry
                                // becomes multi-line.
                                if (oTipoDocFac.TipoDoctoPosterior == "")
                                {
                                    rowsDocumentos = dtDoctosRaltaren.Select("SALDO = 'TOTAL' AND CANTASIG = 'N'");
                                    if (rowsDocumentos.Count() != 1)
                                        rowsDocumentos = dtDoctosRaltaren.Select("CANTASIG = 'N'");
                                }

                                // With a follow-up type, only rows with SALDO TOTAL and CANTIDAD S
                                // are kept, and each is checked for assigned quantity below.
                                if (oTipoDocFac.TipoDoctoPosterior != "")
                                {
                                    rowsDocumentos = dtDoctosRaltaren.Select("SALDO = 'TOTAL' AND CANTIDAD = 'S' ");
                                }

                                if (rowsDocumentos.Count() > 0)
                                {
                                    // This check reads a column by position rather than by name,
                                    // so it depends on the column order of SelectDocumento's
                                    // result. A single candidate failing it is recorded with a
                                    // mismatch comment and SinReferencias set.
                                    if (rowsDocumentos.Count() == 1 && rowsDocumentos[0].ItemArray[8].ToString() != "TOTAL")
                                    {
                                        doctoxProcesObj.SinReferencias = true;
                                        doctoxProcesObj.MultipleLinea = false;
                                        doctoxProcesObj.Comentario = "Se encontraron documentos para procesar, pero no calzan los totales";
                                        lstDoctosxProcesar.Add(doctoxProcesObj);
                                        continue;
                                    }

                                    // From here the entry counts as referenced; MultipleLinea then
                                    // decides whether it can go straight into the direct table.
                                    doctoxProcesObj.SinReferencias = false;
                                    // More than one candidate marks the entry as multi-line, which
                                    // excludes it from the direct table built near the end.
                                    doctoxProcesObj.MultipleLinea = rowsDocumentos.Count() > 1 ? true : false;
                                    doctoxProcesObj.ListDoctosRaltaren = new List<DoctoRaltarenObj>();

                                    // Each candidate becomes a DoctoRaltarenObj. Its analysis
                                    // fields are read from the result columns named in the first
                                    // column of oDtColsAnalisisE, in row order.
                                    if (oTipoDocFac.TipoDoctoPosterior == "")
                                    {
                                        foreach (DataRow rowDoctos in rowsDocumentos)
                                        {
                                            //Orden de compra y/o Certificado de Recepción
                                            DoctoRaltarenObj doctoRaltaren = new DoctoRaltarenObj();
                                            doctoRaltaren.Empresa = sEmpresa;
                                            doctoRaltaren.TipoDocto = rowDoctos["TIPODOCTO"].ToString();
                                            doctoRaltaren.Correlativo = rowDoctos["CORRELATIVO"].ToString();
                                            doctoRaltaren.Numero = rowDoctos["NUMERO"].ToString();
                                            doctoRaltaren.TipoCtaCte = "PROVEEDOR";
                                            // TipoCtaCte is set to PROVEEDOR on the line above, so
                                            // in this branch the RUT always comes from the
                                            // PROVEEDOR column.
                                            doctoRaltaren.Rut = (doctoRaltaren.TipoCtaCte == "PROVEEDOR" ? rowDoctos["PROVEEDOR"].ToString() : rowDoctos["CLIENTE"].ToString());
                                            doctoRaltaren.FechaDocto = Convert.ToDateTime(rowDoctos["FECHA"].ToString()).ToShortDateString();
                                            doctoRaltaren.Monto = rowDoctos["TOTAL"].ToString();
                                            doctoRaltaren.Moneda = rowDoctos["MONEDA"].ToString();
                                            doctoRaltaren.Paridad = rowDoctos["PARIDAD"].ToString();
                                            doctoRaltaren.TipoDoctoRef = rowDoctos["REFTIPODOCTO"].ToString();
                                            doctoRaltaren.CorrelativoRef = rowDoctos["REFCORRELATIVO"].ToString();
                                            // Each analysis field is filled only when the
                                            // configuration table has enough rows; for example,
                                            // with 3 configured rows, fields 4 to 10 stay empty.
                                            doctoRaltaren.AnalisisEConfig1 = oDtColsAnalisisE.Rows.Count > 0 ? rowDoctos[oDtColsAnalisisE.Rows[0][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig2 = oDtColsAnalisisE.Rows.Count > 1 ? rowDoctos[oDtColsAnalisisE.Rows[1][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig3 = oDtColsAnalisisE.Rows.Count > 2 ? rowDoctos[oDtColsAnalisisE.Rows[2][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig4 = oDtColsAnalisisE.Rows.Count > 3 ? rowDoctos[oDtColsAnalisisE.Rows[3][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig5 = oDtColsAnalisisE.Rows.Count > 4 ? rowDoctos[oDtColsAnalisisE.Rows[4][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig6 = oDtColsAnalisisE.Rows.Count > 5 ? rowDoctos[oDtColsAnalisisE.Rows[5][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig7 = oDtColsAnalisisE.Rows.Count > 6 ? rowDoctos[oDtColsAnalisisE.Rows[6][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig8 = oDtColsAnalisisE.Rows.Count > 7 ? rowDoctos[oDtColsAnalisisE.Rows[7][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig9 = oDtColsAnalisisE.Rows.Count > 8 ? rowDoctos[oDtColsAnalisisE.Rows[8][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig10 = oDtColsAnalisisE.Rows.Count > 9 ? rowDoctos[oDtColsAnalisisE.Rows[9][0].ToString()].ToString() : "";
                                            doctoxProcesObj.ListDoctosRaltaren.Add(doctoRaltaren);
                                        }
                                    }

                                    if (oTipoDocFac.TipoDoctoPosterior != "")
                                    {
                                        foreach (DataRow rowDoctos in rowsDocumentos)
                                        {
                                            // Only candidates for which SelectCantAsignada returns
                                            // false are added. If every candidate is rejected, the
                                            // list stays empty even though SinReferencias is
                                            // false, and the direct-table loop later skips such an
                                            // entry.
                                            if (oDocumentoDC.SelectCantAsignada(oTipoDocFac.TipoDocto, rowDoctos["CORRELATIVO"].ToString(), out Msg) == false)
                                            {
                                                //Orden de compra y/o Certificado de Recepción
                                                DoctoRaltarenObj doctoRaltaren = new DoctoRaltarenObj();
                                                doctoRaltaren.Empresa = sEmpresa;
                                                doctoRaltaren.TipoDocto = rowDoctos["TIPODOCTO"].ToString();
                                                doctoRaltaren.Correlativo = rowDoctos["CORRELATIVO"].ToString();
                                                doctoRaltaren.Numero = rowDoctos["NUMERO"].ToString();
                                                // In the follow-up branch the RUT is taken from the
                                                // CTACTE column instead of PROVEEDOR or CLIENTE.
                                                doctoRaltaren.Rut = rowDoctos["CTACTE"].ToString();
                                                doctoRaltaren.TipoCtaCte = "PROVEEDOR";
                                                doctoRaltaren.FechaDocto = Convert.ToDateTime(rowDoctos["FECHA"].ToString()).ToShortDateString();
                                                doctoRaltaren.Monto = rowDoctos["TOTAL"].ToString();
                                                doctoRaltaren.Moneda = rowDoctos["MONEDA"].ToString();
                                                doctoRaltaren.Paridad = rowDoctos["PARIDAD"].ToString();
                                                doctoRaltaren.TipoDoctoRef = rowDoctos["REFTIPODOCTO"].ToString();
                                                doctoRaltaren.CorrelativoRef = rowDoctos["REFCORRELATIVO"].ToString();
                                                doctoRaltaren.AnalisisEConfig1 = oDtColsAnalisisE.Rows.Count > 0 ? rowDoctos[oDtColsAnalisisE.Rows[0][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig2 = oDtColsAnalisisE.Rows.Count > 1 ? rowDoctos[oDtColsAnalisisE.Rows[1][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig3 = oDtColsAnalisisE.Rows.Count > 2 ? rowDoctos[oDtColsAnalisisE.Rows[2][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig4 = oDtColsAnalisisE.Rows.Count > 3 ? rowDoctos[oDtColsAnalisisE.Rows[3][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig5 = oDtColsAnalisisE.Rows.Count > 4 ? rowDoctos[oDtColsAnalisisE.Rows[4][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig6 = oDtColsAnalisisE.Rows.Count > 5 ? rowDoctos[oDtColsAnalisisE.Rows[5][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig7 = oDtColsAnalisisE.Rows.Count > 6 ? rowDoctos[oDtColsAnalisisE.Rows[6][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig8 = oDtColsAnalisisE.Rows.Count > 7 ? rowDoctos[oDtColsAnalisisE.Rows[7][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig9 = oDtColsAnalisisE.Rows.Count > 8 ? rowDoctos[oDtColsAnalisisE.Rows[8][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig10 = oDtColsAnalisisE.Rows.Count > 9 ? rowDoctos[oDtColsAnalisisE.Rows[9][0].ToString()].ToString() : "";
                                                doctoxProcesObj.ListDoctosRaltaren.Add(doctoRaltaren);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    doctoxProcesObj.SinReferencias = true;
                                    doctoxProcesObj.MultipleLinea = false;
                                    doctoxProcesObj.Comentario = "No se encontraron Órdenes para relacionar";
                                }
                            }
                            // Entries that reach this point are added whatever their outcome; the
                            // flags set above decide which output they feed.
                            lstDoctosxProcesar.Add(doctoxProcesObj);
                        }
                    }

                    // Facturas de proveedores exentos de orden de compra
                    if (sRutsExcentos != "")
                    {
                        // The exempt pass uses the same pair filter, but with IN instead of NOT
                        // IN, so it sees exactly the rows the first filter left out.
                        string sFiltroExcentos = "TIPODOC = '" + TipoDoctoAct + "' AND TIPOCOMPRA = '" + TipoCompraAct + "'  AND RUTPROVEEDOR IN (" + sRutsExcentos + ")";
                        rowsFacturas = oDtCSV.Select(sFiltroExcentos);
                        foreach (DataRow oDrFacturas in rowsFacturas)
                        {
                            // Same pair lookup as the non-exempt pass; only its first
                            // configuration is used below, so an exempt invoice yields at most one
                            // entry.
                            List<TipoDocumentosFactura> lstTipoDocExc = lstTiposFactura.Where(x => x.TipoDte == TipoDoctoAct && x.TipoCompra == TipoCompraAct).ToList();
                            if (lstTipoDocExc.Count <= 0)
                            {
                                sbMsg.AppendLine(" - No se ha podido procesar los documentos TipoDTE: " + TipoDoctoAct + " TipoCompra: " + TipoCompraAct + ", revisar la tabla genérica correspondiente");
                                continue;
                            }

                            // Si la factura ya fue relacionada con documentos, no se vuelve a procesar
                            DoctoxProcesObj oDoctoExistente = lstDoctosxProcesar.FirstOrDefault(x => x.TipoDte == oDrFacturas["TIPODOC"].ToString() && x.Rut == oDrFacturas["RUTPROVEEDOR"].ToString() && x.Folio == oDrFacturas["FOLIO"].ToString());
                            if (oDoctoExistente != null && oDoctoExistente.ListDoctosRaltaren != null && oDoctoExistente.ListDoctosRaltaren.Count > 0)
                                continue;

                            DoctoxProcesObj doctoxProcesObj = new DoctoxProcesObj();
                            doctoxProcesObj.ListCtaCte = new List<string>();
                            //Factura
                            doctoxProcesObj.TipoDte = oDrFacturas["TIPODOC"].ToString();
                            doctoxProcesObj.Folio = oDrFacturas["FOLIO"].ToString();
                            doctoxProcesObj.FechaDocto = Convert.ToDateTime(oDrFacturas["FECHADOCTO"].ToString()).ToShortDateString();
                            doctoxProcesObj.Monto = oDrFacturas["MONTOTOTAL"].ToString();
                            doctoxProcesObj.RazonSocial = oDrFacturas["RAZONSOCIAL"].ToString();
                            doctoxProcesObj.Rut = oDrFacturas["RUTPROVEEDOR"].ToString();
                            doctoxProcesObj.NuevoTipoDocto = lstTipoDocExc[0].TipoDoctoGeneracion;
                            doctoxProcesObj.TipoPago = lstTipoDocExc[0].TipoPago;
                            doctoxProcesObj.Clasificacion = lstTipoDocExc[0].Clasificacion;
                            doctoxProcesObj.TipoCompra = lstTipoDocExc[0].TipoCompra;
                            doctoxProcesObj.FechaAceptacion = (oDrFacturas["FECHAACUSE"].ToString() != "" ? Convert.ToDateTime(oDrFacturas["FECHAACUSE"].ToString()).ToShortDateString() : Convert.ToDateTime(oDrFacturas["FECHADOCTO"].ToString()).ToShortDateString());
                            // Excento marks the entry so the direct table shows SI in its
                            // FACT.SERVICIO column.
                            doctoxProcesObj.Excento = true;

                            // Busco la cuenta corriente para poder buscar en Raltaren la orden o la factura
                            DataTable dtCtaCte = oDocumentoDC.SelectCtaCte(oDrFacturas["RUTPROVEEDOR"].ToString(), lstTipoDocExc[0].TipoCtaCte, true, out Msg);
                            List<string> lstCtasCtes = new List<string>();
                            if (dtCtaCte.Rows.Count > 0)
                            {
                                foreach (DataRow rowCtaCte in dtCtaCte.Rows)
                                {
                                    lstCtasCtes.Add(rowCtaCte["CTACTE"].ToString());
                                }
                            }
                            else
                            {
                                doctoxProcesObj.Comentario = "No se ha encontrado información de cuenta corriente para el RUT: " + doctoxProcesObj.Rut;
                                doctoxProcesObj.MultipleLinea = false;
                                doctoxProcesObj.SinReferencias = true;
                                lstDoctosxProcesar.Add(doctoxProcesObj);
                                continue;
                            }

                            foreach (string CtaCte in lstCtasCtes)
                            {
                                string CtaCteAux = CtaCte;
                                doctoxProcesObj.ListCtaCte.Add(CtaCteAux);
                            }

                            //Busco si la factura ya esta procesada
                            bool bExiste = oDocumentoDC.SelectDocumentoProcesado(doctoxProcesObj.NuevoTipoDocto, oDrFacturas[1].ToString(), doctoxProcesObj.Rut, doctoxProcesObj.Folio, doctoxProcesObj.Monto.ToString(), out Msg);
                            if (bExiste)
                            {
                                doctoxProcesObj.Comentario = Msg;
                                doctoxProcesObj.MultipleLinea = false;
                                doctoxProcesObj.SinReferencias = true;
                                lstDoctosxProcesar.Add(doctoxProcesObj);
                                continue;
                            }

                            dtDoctosRaltaren = oDocumentoDC.SelectDocumento(lstTipoDocExc[0].TipoDocto, oDrFacturas["MONTOTOTAL"].ToString(), lstCtasCtes, lstTipoDocExc[0].TipoCtaCte, out Msg, oDtColsAnalisisE);

                            rowsDocumentos = dtDoctosRaltaren.Select("");

                            // When no documents are found, an exempt invoice is still treated as
                            // referenced. It gets one synthetic link built from its own data, so
                            // it goes to the direct table with the services comment.
                            if (dtDoctosRaltaren.Rows.Count <= 0)
                            {
                                doctoxProcesObj.MultipleLinea = false;
                                // SinReferencias is false here, unlike the non-exempt case with no
                                // documents, because exempt suppliers do not need an order.
                                doctoxProcesObj.SinReferencias = false;
                                doctoxProcesObj.Comentario = "No requiere Orden de compra por ser de Servicios";
                                DoctoRaltarenObj doctoRaltaren = new DoctoRaltarenObj();
                                doctoRaltaren.Empresa = sEmpresa;
                                doctoRaltaren.TipoDocto = doctoxProcesObj.NuevoTipoDocto;
                                // The synthetic link uses correlativo "0" and the invoice folio as
                                // its number, with an empty RUT.
                                doctoRaltaren.Correlativo = "0";
                                doctoRaltaren.Numero = doctoxProcesObj.Folio;
                                doctoRaltaren.TipoCtaCte = lstTipoDocExc[0].TipoCtaCte;
                                doctoRaltaren.Rut = "";
                                doctoRaltaren.FechaDocto = doctoxProcesObj.FechaDocto;
                                doctoRaltaren.Monto = doctoxProcesObj.Monto;
                                // No order, no analysis values: the direct table below skips empty ones.
                                doctoRaltaren.AnalisisEConfig1 = doctoRaltaren.AnalisisEConfig2 = doctoRaltaren.AnalisisEConfig3 = doctoRaltaren.AnalisisEConfig4 = doctoRaltaren.AnalisisEConfig5 =
                                    doctoRaltaren.AnalisisEConfig6 = doctoRaltaren.AnalisisEConfig7 = doctoRaltaren.AnalisisEConfig8 = doctoRaltaren.AnalisisEConfig9 = doctoRaltaren.AnalisisEConfig10 = "";
                                doctoxProcesObj.ListDoctosRaltaren = new List<DoctoRaltarenObj>();
                                doctoxProcesObj.ListDoctosRaltaren.Add(doctoRaltaren);
                            }
                            else
                            {
                                // Candidate selection follows the same rules as the non-exempt
                                // pass: prefer a single unassigned SALDO TOTAL row, otherwise take
                                // all unassigned rows; with a follow-up type, take SALDO TOTAL
                                // rows with CANTIDAD S.
                                if (lstTipoDocExc[0].TipoDoctoPosterior == "")
                                {
                                    rowsDocumentos = dtDoctosRaltaren.Select("SALDO = 'TOTAL' AND CANTASIG = 'N'");
                                    if (rowsDocumentos.Count() != 1)
                                        rowsDocumentos = dtDoctosRaltaren.Select("CANTASIG = 'N'");
                                }

                                if (lstTipoDocExc[0].TipoDoctoPosterior != "")
                                {
                                    rowsDocumentos = dtDoctosRaltaren.Select("SALDO = 'TOTAL' AND CANTIDAD = 'S' ");
                                }

                                // Unlike the non-exempt pass, there is no check that a single
                                // candidate's totals match, so any non-empty selection is linked.
                                if (rowsDocumentos.Count() > 0)
                                {
                                    doctoxProcesObj.SinReferencias = false;
                                    doctoxProcesObj.MultipleLinea = rowsDocumentos.Count() > 1 ? true : false;
                                    doctoxProcesObj.ListDoctosRaltaren = new List<DoctoRaltarenObj>();

                                    if (lstTipoDocExc[0].TipoDoctoPosterior == "")
                                    {
                                        foreach (DataRow rowDoctos in rowsDocumentos)
                                        {
                                            DoctoRaltarenObj doctoRaltaren = new DoctoRaltarenObj();
                                            doctoRaltaren.Empresa = sEmpresa;
                                            doctoRaltaren.TipoDocto = rowDoctos["TIPODOCTO"].ToString();
                                            doctoRaltaren.Correlativo = rowDoctos["CORRELATIVO"].ToString();
                                            doctoRaltaren.Numero = rowDoctos["NUMERO"].ToString();
                                            doctoRaltaren.TipoCtaCte = lstTipoDocExc[0].TipoCtaCte;
                                            doctoRaltaren.Rut = (doctoRaltaren.TipoCtaCte == "PROVEEDOR" ? rowDoctos["PROVEEDOR"].ToString() : rowDoctos["CLIENTE"].ToString());
                                            doctoRaltaren.FechaDocto = Convert.ToDateTime(rowDoctos["FECHA"].ToString()).ToShortDateString();
                                            doctoRaltaren.Monto = rowDoctos["TOTAL"].ToString();
                                            doctoRaltaren.Moneda = rowDoctos["MONEDA"].ToString();
                                            doctoRaltaren.Paridad = rowDoctos["PARIDAD"].ToString();
                                            doctoRaltaren.TipoDoctoRef = rowDoctos["REFTIPODOCTO"].ToString();
                                            doctoRaltaren.CorrelativoRef = rowDoctos["REFCORRELATIVO"].ToString();
                                            doctoRaltaren.AnalisisEConfig1 = oDtColsAnalisisE.Rows.Count > 0 ? rowDoctos[oDtColsAnalisisE.Rows[0][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig2 = oDtColsAnalisisE.Rows.Count > 1 ? rowDoctos[oDtColsAnalisisE.Rows[1][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig3 = oDtColsAnalisisE.Rows.Count > 2 ? rowDoctos[oDtColsAnalisisE.Rows[2][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig4 = oDtColsAnalisisE.Rows.Count > 3 ? rowDoctos[oDtColsAnalisisE.Rows[3][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig5 = oDtColsAnalisisE.Rows.Count > 4 ? rowDoctos[oDtColsAnalisisE.Rows[4][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig6 = oDtColsAnalisisE.Rows.Count > 5 ? rowDoctos[oDtColsAnalisisE.Rows[5][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig7 = oDtColsAnalisisE.Rows.Count > 6 ? rowDoctos[oDtColsAnalisisE.Rows[6][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig8 = oDtColsAnalisisE.Rows.Count > 7 ? rowDoctos[oDtColsAnalisisE.Rows[7][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig9 = oDtColsAnalisisE.Rows.Count > 8 ? rowDoctos[oDtColsAnalisisE.Rows[8][0].ToString()].ToString() : "";
                                            doctoRaltaren.AnalisisEConfig10 = oDtColsAnalisisE.Rows.Count > 9 ? rowDoctos[oDtColsAnalisisE.Rows[9][0].ToString()].ToString() : "";
                                            doctoxProcesObj.ListDoctosRaltaren.Add(doctoRaltaren);
                                        }
                                    }
                                    else
                                    {
                                        foreach (DataRow rowDoctos in rowsDocumentos)
                                        {
                                            // As in the non-exempt pass, only candidates for which
                                            // SelectCantAsignada returns false are added.
                                            if (oDocumentoDC.SelectCantAsignada(lstTipoDocExc[0].TipoDocto, rowDoctos["CORRELATIVO"].ToString(), out Msg) == false)
                                            {
                                                DoctoRaltarenObj doctoRaltaren = new DoctoRaltarenObj();
                                                doctoRaltaren.Empresa = sEmpresa;
                                                doctoRaltaren.TipoDocto = rowDoctos["TIPODOCTO"].ToString();
                                                doctoRaltaren.Correlativo = rowDoctos["CORRELATIVO"].ToString();
                                                doctoRaltaren.Numero = rowDoctos["NUMERO"].ToString();
                                                doctoRaltaren.Rut = rowDoctos["CTACTE"].ToString();
                                                doctoRaltaren.TipoCtaCte = lstTipoDocExc[0].TipoCtaCte;
                                                doctoRaltaren.FechaDocto = Convert.ToDateTime(rowDoctos["FECHA"].ToString()).ToShortDateString();
                                                doctoRaltaren.Monto = rowDoctos["TOTAL"].ToString();
                                                doctoRaltaren.Moneda = rowDoctos["MONEDA"].ToString();
                                                doctoRaltaren.Paridad = rowDoctos["PARIDAD"].ToString();
                                                doctoRaltaren.TipoDoctoRef = rowDoctos["REFTIPODOCTO"].ToString();
                                                doctoRaltaren.CorrelativoRef = rowDoctos["REFCORRELATIVO"].ToString();
                                                doctoRaltaren.AnalisisEConfig1 = oDtColsAnalisisE.Rows.Count > 0 ? rowDoctos[oDtColsAnalisisE.Rows[0][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig2 = oDtColsAnalisisE.Rows.Count > 1 ? rowDoctos[oDtColsAnalisisE.Rows[1][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig3 = oDtColsAnalisisE.Rows.Count > 2 ? rowDoctos[oDtColsAnalisisE.Rows[2][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig4 = oDtColsAnalisisE.Rows.Count > 3 ? rowDoctos[oDtColsAnalisisE.Rows[3][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig5 = oDtColsAnalisisE.Rows.Count > 4 ? rowDoctos[oDtColsAnalisisE.Rows[4][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig6 = oDtColsAnalisisE.Rows.Count > 5 ? rowDoctos[oDtColsAnalisisE.Rows[5][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig7 = oDtColsAnalisisE.Rows.Count > 6 ? rowDoctos[oDtColsAnalisisE.Rows[6][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig8 = oDtColsAnalisisE.Rows.Count > 7 ? rowDoctos[oDtColsAnalisisE.Rows[7][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig9 = oDtColsAnalisisE.Rows.Count > 8 ? rowDoctos[oDtColsAnalisisE.Rows[8][0].ToString()].ToString() : "";
                                                doctoRaltaren.AnalisisEConfig10 = oDtColsAnalisisE.Rows.Count > 9 ? rowDoctos[oDtColsAnalisisE.Rows[9][0].ToString()].ToString() : "";
                                                doctoxProcesObj.ListDoctosRaltaren.Add(doctoRaltaren);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    doctoxProcesObj.SinReferencias = true;
                                    doctoxProcesObj.MultipleLinea = false;
                                    doctoxProcesObj.Comentario = "No se encontraron Ordenes para relacionar";
                                }
                            }
                            // The exempt entry is added after its outcome is set, whether or not
                            // documents were linked.
                            lstDoctosxProcesar.Add(doctoxProcesObj);
                        }
                    }
                }

                if (bg != null)
                    bg.ReportProgress(0, "Revisando Facturas sin procesar");

                // Quitamos de la entrada las facturas que ya fueron revisadas
                foreach (DoctoxProcesObj oDoctoxProcesObj in lstDoctosxProcesar)
                {
                    if (bg != null)
                        bg.ReportProgress(0, "Revisando Facturas sin procesar");

                    // The break limits each entry to deleting at most one input row, the first one
                    // that meets the comparison.
                    for (int i = 0; i < oDtCSV.Rows.Count; i++)
                    {
                        if (oDtCSV.Rows[i]["TIPODOC"] == (object)oDoctoxProcesObj.TipoDte &&
                            oDtCSV.Rows[i]["TIPOCOMPRA"].ToString().ToUpper() == oDoctoxProcesObj.TipoCompra.ToUpper() &&
                            oDtCSV.Rows[i]["RUTPROVEEDOR"] == (object)oDoctoxProcesObj.Rut && oDtCSV.Rows[i]["FOLIO"] == (object)oDoctoxProcesObj.Folio &&
                            Convert.ToDouble(oDtCSV.Rows[i]["MONTOTOTAL"]) == Convert.ToDouble(oDoctoxProcesObj.Monto))
                        {
                            oDtCSV.Rows[i].Delete();
                            break;
                        }
                    }
                }

                // AcceptChanges removes the rows marked Deleted from Rows. Without it, reading
                // their fields in the loop below would throw, because deleted rows cannot be read.
                oDtCSV.AcceptChanges();
                if (oDtCSV.Rows.Count > 0)
                {
                    // Rows still in the input after the removal pass become entries with a generic
                    // comment and SinReferencias set. TipoCompra and the configuration fields stay
                    // unset on these entries.
                    foreach (DataRow rowFact in oDtCSV.Rows)
                    {
                        DoctoxProcesObj doctoxProcesObj = new DoctoxProcesObj();
                        doctoxProcesObj.TipoDte = rowFact["TIPODOC"].ToString();
                        doctoxProcesObj.Folio = rowFact["FOLIO"].ToString();
                        doctoxProcesObj.FechaDocto = Convert.ToDateTime(rowFact["FECHADOCTO"].ToString()).ToShortDateString();
                        doctoxProcesObj.Monto = rowFact["MONTOTOTAL"].ToString();
                        doctoxProcesObj.RazonSocial = rowFact["RAZONSOCIAL"].ToString();
                        doctoxProcesObj.Rut = rowFact["RUTPROVEEDOR"].ToString();
                        doctoxProcesObj.Comentario = "No se ha podido procesar esta fila, posiblemente por falta de información en la tabla genérica";
                        doctoxProcesObj.MultipleLinea = false;
                        doctoxProcesObj.SinReferencias = true;
                        lstDoctosxProcesar.Add(doctoxProcesObj);
                    }
                }

                // Clears the references to the intermediate tables; only the entry list and the
                // output DataSets are used from here on.
                dtDoctosRaltaren = null;
                dtFacturas = null;

                //Recorremos la lista para ingresar la data en las tablas correspondientes
                oDsFacturaDirecta = ArmaEstructurasTablas("CORRECTO", oDtColsAnalisisE);
                oDsFacturaConRef = ArmaEstructurasTablas("", oDtColsAnalisisE);

                if (bg != null)
                    bg.ReportProgress(0, "Llenando tablas para mostrar detalle");

                // Direct entries are those with a reference, a single candidate and ProdAsignados
                // not set. Multi-line and unreferenced entries are left for GrillaSinReferencias.
                var lstProDirecto = lstDoctosxProcesar.Where(x => !x.SinReferencias && !x.MultipleLinea && !x.ProdAsignados).ToList();
                if (lstProDirecto.Count > 0)
                {
                    foreach (DoctoxProcesObj d in lstProDirecto)
                    {
                        DateTime dtAux;
                        DataRow row = oDsFacturaDirecta.Tables["Encabezado"].NewRow();
                        // The first column of the header row is set to false.
                        row[0] = false;
                        row["TIPODTE"] = d.TipoDte;
                        row["FOLIO"] = d.Folio;
                        row["RUT"] = d.Rut;
                        row["RAZONSOCIAL"] = d.RazonSocial;
                        // Dates are reformatted to dd-MM-yyyy when they parse. For example, a
                        // stored short date for 5 March 2024 becomes 05-03-2024. The entry object
                        // is updated too, so later readers of the list see the new format.
                        if (DateTime.TryParse(d.FechaDocto, out dtAux))
                            d.FechaDocto = dtAux.ToString("dd-MM-yyyy");
                        row["FECHADOCTO"] = d.FechaDocto;
                        row["MONTO"] = d.Monto;
                        row["FACT.SERVICIO"] = (d.Excento ? "SI" : "NO");
                        row["COMENTARIO"] = d.Comentario;
                        row["NUEVOTIPODOCTO"] = d.NuevoTipoDocto;
                        row["TIPOPAGO"] = d.TipoPago;
                        row["CLASIFICACION"] = d.Clasificacion.ToString();
                        if (DateTime.TryParse(d.FechaAceptacion, out dtAux))
                            d.FechaAceptacion = dtAux.ToString("dd-MM-yyyy");
                        row["FECHAACEPTACION"] = d.FechaAceptacion;

                        // An entry without linked documents leaves the loop before Rows.Add, so
                        // its header row is dropped rather than added half-filled.
                        if (d.ListDoctosRaltaren == null || d.ListDoctosRaltaren.Count == 0)
                            continue;

                        // Only the first linked document is shown. Entries here are single-line,
                        // so normally it is the only one.
                        DoctoRaltarenObj doctoRaltaren = d.ListDoctosRaltaren[0];
                        row["TipoDoctoRaltaren"] = doctoRaltaren.TipoDocto;
                        row["NumeroRaltaren"] = doctoRaltaren.Numero;
                        if (DateTime.TryParse(doctoRaltaren.FechaDocto, out dtAux))
                            doctoRaltaren.FechaDocto = dtAux.ToString("dd-MM-yyyy");
                        row["FechaDoctoRaltaren"] = doctoRaltaren.FechaDocto;
                        // The first account found for the supplier is shown. Entries reach this
                        // point only after at least one account was found, so index 0 exists.
                        row["CtaCteRaltaren"] = d.ListCtaCte[0].ToString();
                        row["CorrelativoDoctoFlex"] = d.ListDoctosRaltaren[0].Correlativo;
                        row["Moneda"] = doctoRaltaren.Moneda;
                        row["Paridad"] = doctoRaltaren.Paridad;
                        row["TipoDoctoRef"] = doctoRaltaren.TipoDoctoRef;
                        row["CorrelativoRef"] = doctoRaltaren.CorrelativoRef;
                        // Analysis field k is written to the column named in row k of the
                        // configuration table. Empty values are skipped, so the synthetic exempt
                        // link never touches those columns.
                        if (doctoRaltaren.AnalisisEConfig1 != "")
                            row[oDtColsAnalisisE.Rows[0][0].ToString()] = doctoRaltaren.AnalisisEConfig1;
                        if (doctoRaltaren.AnalisisEConfig2 != "")
                            row[oDtColsAnalisisE.Rows[1][0].ToString()] = doctoRaltaren.AnalisisEConfig2;
                        if (doctoRaltaren.AnalisisEConfig3 != "")
                            row[oDtColsAnalisisE.Rows[2][0].ToString()] = doctoRaltaren.AnalisisEConfig3;
                        if (doctoRaltaren.AnalisisEConfig4 != "")
                            row[oDtColsAnalisisE.Rows[3][0].ToString()] = doctoRaltaren.AnalisisEConfig4;
                        if (doctoRaltaren.AnalisisEConfig5 != "")
                            row[oDtColsAnalisisE.Rows[4][0].ToString()] = doctoRaltaren.AnalisisEConfig5;
                        if (doctoRaltaren.AnalisisEConfig6 != "")
                            row[oDtColsAnalisisE.Rows[5][0].ToString()] = doctoRaltaren.AnalisisEConfig6;
                        if (doctoRaltaren.AnalisisEConfig7 != "")
                            row[oDtColsAnalisisE.Rows[6][0].ToString()] = doctoRaltaren.AnalisisEConfig7;
                        if (doctoRaltaren.AnalisisEConfig8 != "")
                            row[oDtColsAnalisisE.Rows[7][0].ToString()] = doctoRaltaren.AnalisisEConfig8;
                        if (doctoRaltaren.AnalisisEConfig9 != "")
                            row[oDtColsAnalisisE.Rows[8][0].ToString()] = doctoRaltaren.AnalisisEConfig9;
                        if (doctoRaltaren.AnalisisEConfig10 != "")
                            row[oDtColsAnalisisE.Rows[9][0].ToString()] = doctoRaltaren.AnalisisEConfig10;
                        // The row is added only after every column is set, so a failure partway
                        // through leaves it out of the table.
                        oDsFacturaDirecta.Tables["Encabezado"].Rows.Add(row);
                    }
                }

                // GrillaSinReferencias receives the untouched copy dtRecibido, not the trimmed
                // oDtCSV, together with every DataSet built so far and the exempt list.
                oDsFacturaSnProcesar = GrillaSinReferencias(dtRecibido, oDsFacturaDirecta, oDsFacturaConRef, oDsOrdenFactura, oDsOrdenFactDif, lstTiposFactura, sRutsExcentos, out Msg, bFacturarSinOrdenCompra);
                // A message from the grid step aborts the run through the catch block, so the
                // method returns false even though the other DataSets are already filled.
                if (Msg != "") throw new Exception(Msg);

                if (bg != null)
                    bg.ReportProgress(0, "Finalizado");

                // True is returned only when the grid step finishes without a message.
                b_res = true;
            } catch (Exception e)
            {
                // Any exception message overwrites Msg. The out DataSets keep whatever had been
                // assigned before the failure.
                Msg = e.Message;
            }
            return b_res;
        }
    }
}
