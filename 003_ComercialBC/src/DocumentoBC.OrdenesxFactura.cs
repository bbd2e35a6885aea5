using System;
using System.Collections.Generic;
using System.Linq;
using static ralvoTec.ComunesObj;
using System.Data;
using ComercialDC;
using static ralvoTec.ComercialObj;
using ComunesBC;
using System.ComponentModel;

namespace ComercialBC
{
    public partial class DocumentoBC
    {
        #region CargaArchivoCSVOrdenesxFactura
        
        private DataSet BuscaOrdenesxFactura(DataTable oDtCSV,  List<TipoDocumentosFactura> oListTipoDoctoFact, string RutExentos, out string Msg, ref BackgroundWorker bg, DataTable oDtColsAnalisisE, bool bDifParidadAjuste = false)
        {
            DataSet oDsOrdenesXFactura;
            oDsOrdenesXFactura = new DataSet();
            Msg = "";
            List<string> oListRutExentos = new List<string>();
            List<string> oListRutProveedor = new List<string>();
            List<string> oListTipoDocto = new List<string>();
            List<string> oListTipoCompra = new List<string>();
            // Relation number shared by a header row and its detail rows; it starts at 1 and grows
            // by one for every order that produced candidates.
            int iIdRelacion = 1;
            int iCursorBusqueda = 1;
            double dMontoAsignado = 0;
            double dMontoTotal = 0;
            try
            {
                // Candidate invoices gathered for the order being examined; it is replaced with a
                // new list at the start of each order.
                List<DoctoxProcesObj> oDtCompraAgregadas = new List<DoctoxProcesObj>();
                DocumentoDC oDocumentoDC = new DocumentoDC(sConn, sEmpresa);
                // The returned DataSet must have the "Encabezado" and "Detalle" tables used below,
                // plus one column for each analysis column named in oDtColsAnalisisE.
                oDsOrdenesXFactura = ArmaEstructuraTablaOrdenxFactura(oDtColsAnalisisE);
                DataView oDvFacturas = new DataView(oDtCSV);
                // Distinct TIPODOC/TIPOCOMPRA/RUTPROVEEDOR combinations, so a supplier billed with
                // two document kinds appears twice and its RUT is looked up twice below.
                DataTable oDtListadoCompras = oDvFacturas.ToTable(true, "TIPODOC", "TIPOCOMPRA", "RUTPROVEEDOR");

                oListRutProveedor = oDtListadoCompras.AsEnumerable().Select(r => r.Field<string>("RUTPROVEEDOR")).ToList();
                oListTipoDocto = oListTipoDoctoFact.Select(c => c.TipoDocto).Distinct().ToList();

                DataTable oDtDatosProveedor;
                foreach (string sRutProveedor in oListRutProveedor)
                {
                    // Msg is overwritten by each call, so after the loop it only holds the result
                    // of the last lookup.
                    oDtDatosProveedor = oDocumentoDC.SelectCtaCte(sRutProveedor, "PROVEEDOR", true, out Msg);
                    foreach (DataRow PROVEEDOR in oDtDatosProveedor.Rows)
                    {
                        // The first column of each returned account row becomes a key in the
                        // supplier filter passed to SelectDetalleOrden.
                        oListRutExentos.Add(PROVEEDOR[0].ToString());
                    }
                }
                Gen_TabCodBC oMonedasBC = new Gen_TabCodBC(sConn, sEmpresa);
                string sMonedaNacional;
                int iDecimalesMonedaNac;
                double dDiferenciaParidad;
                double dDiferenciaTotal;
                // Supplies the national currency code and the two tolerances: dDiferenciaTotal
                // applies to national-currency orders and dDiferenciaParidad to foreign ones in
                // the tolerance filters below.
                oMonedasBC.BuscaMoneda(out sMonedaNacional, out iDecimalesMonedaNac, out dDiferenciaTotal, out dDiferenciaParidad, out Msg);

                // Detail lines of every open order of the configured types for the collected
                // suppliers; a Procesado column is added so a line can be marked once an invoice
                // is committed to it.
                DataTable oDtDatosOrdenCompra = oDocumentoDC.SelectDetalleOrden(oListTipoDocto, 0, oListRutExentos, "PROVEEDOR", false, out Msg, oDtColsAnalisisE);
                oDtDatosOrdenCompra.Columns.Add("Procesado", typeof(string));

                // Working on a copy keeps the caller's CSV table free of the helper columns and of
                // the flags written during matching.
                DataTable oDtCSVAux = oDtCSV.Copy();
                // These columns are written later through upper-case names; the DataRow indexer
                // still resolves them because DataTable column lookup falls back to a
                // case-insensitive match when there is no exact one.
                oDtCSVAux.Columns.Add("TipoDocto", typeof(string));
                oDtCSVAux.Columns.Add("Servicio", typeof(string));
                oDtCSVAux.Columns.Add("Procesado", typeof(string));
                oDtCSVAux.Columns.Add("Integrado", typeof(string));
                oDtCSVAux.Columns.Add("TipoDoctoSig", typeof(string));

                foreach (DataRow oDr in oDtCSVAux.Rows)
                {
                    // Progress is sent with 0 percent, so only the text changes for the listener.
                    if (bg != null)
                        bg.ReportProgress(0, "Revisando Ordenes por Factura");

                    // The configuration entries for this invoice are found by its TIPODOC and its
                    // TIPOCOMPRA in upper case; a row with no entry keeps empty tag columns.
                    List<TipoDocumentosFactura> oTipoDocFact = oListTipoDoctoFact.Where(c => c.TipoDte == oDr["TIPODOC"].ToString() && c.TipoCompra == oDr["TIPOCOMPRA"].ToString().ToUpper() ).ToList();

                    if (oTipoDocFact.Count > 0)
                    {
                        foreach (TipoDocumentosFactura oTipoDocuFact in oTipoDocFact)
                        {
                            // TIPODOCTO collects every matching order type as a comma-separated
                            // list; for example two entries with types A and B give "A, B", which
                            // the LIKE filters later match by substring.
                            if (string.IsNullOrEmpty(oDr["TIPODOCTO"].ToString()))
                                oDr["TIPODOCTO"] = oTipoDocuFact.TipoDocto;
                            else
                                oDr["TIPODOCTO"] = oDr["TIPODOCTO"] + ", " + oTipoDocuFact.TipoDocto;
                            // SERVICIO and TIPODOCTOSIG are set only once and always from the
                            // first matching entry, whichever entry the loop is on.
                            if (string.IsNullOrEmpty(oDr["SERVICIO"].ToString()))
                                oDr["SERVICIO"] = oTipoDocFact[0].TipoDoctoServicio == true ? "S" : "N";
                            if (string.IsNullOrEmpty(oDr["TIPODOCTOSIG"].ToString()))
                                oDr["TIPODOCTOSIG"] = oTipoDocFact[0].TipoDoctoGeneracion;
                        }
                    }                  

                    // An invoice already recorded under its next document type, DTE type, supplier
                    // and folio is tagged INTEGRADO "S", and every filter below accepts only "N".
                    bool Integrado = oDocumentoDC.SelectDocumentoProcesado(oDr["TIPODOCTOSIG"].ToString(), oDr["TIPODOC"].ToString(), oDr["RUTPROVEEDOR"].ToString(), oDr["FOLIO"].ToString(), "TOTAL", out Msg);
                    if (Integrado)
                        oDr["INTEGRADO"] = "S";
                    else
                        oDr["INTEGRADO"] = "N";
                }
                // Committing the edits keeps these tags from counting as pending changes on the
                // copy.
                oDtCSVAux.AcceptChanges();

                DataView oDvOrdenCompra = new DataView(oDtDatosOrdenCompra);
                // The header columns plus the analysis columns define one order; a distinct
                // projection over them gives one row per order instead of one per line.
                List<String> oColsOrdenCompra = new List<string> { "TIPODOCTO", "CTACTE", "CORRELATIVO", "NUMERO", "FECHA", "TOTALDOCTO", "TOTALPRODUCTOS", 
                        "MONEDA", "PARIDAD", "REFTIPODOCTO", "REFCORRELATIVO" };
                foreach (DataRow ColsAnalisisE in oDtColsAnalisisE.Rows)
                {
                    oColsOrdenCompra.Add(ColsAnalisisE[0].ToString());
                }
                string[] oColsOrdenCompraStr = oColsOrdenCompra.ToArray();

                DataTable OrdenAgrupadas = oDvOrdenCompra.ToTable(true, oColsOrdenCompraStr);
                foreach (DataRow DrOrdenAgrupadas in OrdenAgrupadas.Rows)
                {
                    // Fetches the order's lines in LINEA order; text keys are quoted and
                    // CORRELATIVO is compared as a number.
                    DataRow[] drDetalle = oDtDatosOrdenCompra.Select("TIPODOCTO = '" + DrOrdenAgrupadas["TIPODOCTO"] + "' AND CTACTE = '" + DrOrdenAgrupadas["CTACTE"] + "' AND CORRELATIVO = " + DrOrdenAgrupadas["CORRELATIVO"], "LINEA ASC");
                    if( drDetalle.Count() > 0)
                    { 
                        // The assigned and total amounts are reset so each order's header reports
                        // only its own figures.
                        dMontoAsignado = 0;
                        dMontoTotal = 0;
                        DoctoRaltarenObj oDoceRaltaRen = new DoctoRaltarenObj();
                        oDoceRaltaRen.Correlativo = DrOrdenAgrupadas["CORRELATIVO"].ToString();
                        oDoceRaltaRen.Empresa = sEmpresa;
                        oDoceRaltaRen.FechaDocto = Convert.ToDateTime(DrOrdenAgrupadas["FECHA"].ToString()).ToShortDateString();
                        oDoceRaltaRen.Monto = DrOrdenAgrupadas["TOTALDOCTO"].ToString();
                        oDoceRaltaRen.Numero = DrOrdenAgrupadas["NUMERO"].ToString();
                        oDoceRaltaRen.Rut = DrOrdenAgrupadas["CTACTE"].ToString();
                        oDoceRaltaRen.TipoCtaCte = "Proveedor";
                        oDoceRaltaRen.TipoDocto = DrOrdenAgrupadas["TIPODOCTO"].ToString();
                        oDoceRaltaRen.Moneda = DrOrdenAgrupadas["MONEDA"].ToString();
                        oDoceRaltaRen.Paridad = DrOrdenAgrupadas["PARIDAD"].ToString();
                        oDoceRaltaRen.TipoDoctoRef = DrOrdenAgrupadas["REFTIPODOCTO"].ToString();
                        oDoceRaltaRen.CorrelativoRef = DrOrdenAgrupadas["REFCORRELATIVO"].ToString();
                        // Up to ten analysis values are copied by the column names held in the
                        // first column of oDtColsAnalisisE; columns past the tenth are not carried
                        // to the header.
                        oDoceRaltaRen.AnalisisEConfig1 = oDtColsAnalisisE.Rows.Count > 0 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[0][0].ToString()].ToString() : "";
                        oDoceRaltaRen.AnalisisEConfig2 = oDtColsAnalisisE.Rows.Count > 1 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[1][0].ToString()].ToString() : "";
                        oDoceRaltaRen.AnalisisEConfig3 = oDtColsAnalisisE.Rows.Count > 2 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[2][0].ToString()].ToString() : "";
                        oDoceRaltaRen.AnalisisEConfig4 = oDtColsAnalisisE.Rows.Count > 3 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[3][0].ToString()].ToString() : "";
                        oDoceRaltaRen.AnalisisEConfig5 = oDtColsAnalisisE.Rows.Count > 4 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[4][0].ToString()].ToString() : "";
                        oDoceRaltaRen.AnalisisEConfig6 = oDtColsAnalisisE.Rows.Count > 5 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[5][0].ToString()].ToString() : "";
                        oDoceRaltaRen.AnalisisEConfig7 = oDtColsAnalisisE.Rows.Count > 6 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[6][0].ToString()].ToString() : "";
                        oDoceRaltaRen.AnalisisEConfig8 = oDtColsAnalisisE.Rows.Count > 7 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[7][0].ToString()].ToString() : "";
                        oDoceRaltaRen.AnalisisEConfig9 = oDtColsAnalisisE.Rows.Count > 8 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[8][0].ToString()].ToString() : "";
                        oDoceRaltaRen.AnalisisEConfig10 = oDtColsAnalisisE.Rows.Count > 9 ? DrOrdenAgrupadas[oDtColsAnalisisE.Rows[9][0].ToString()].ToString() : "";


                        // dMontoTotal is the order's product total, against which MONTOPENDIENTE
                        // is computed later.
                        dMontoTotal = Convert.ToDouble(DrOrdenAgrupadas["TOTALPRODUCTOS"].ToString());

                        oDtCompraAgregadas = new List<DoctoxProcesObj>();
                        List<DataRow> oListFacturasFiltradas = new List<DataRow>();
                        foreach (DataRow oDrRaltaren in drDetalle)
                        {
                            // First pass: for each order line, commit at most one qualifying
                            // invoice to it.
                            DataRow oDrDetalleFlex = oDrRaltaren;

                            // Without tolerance mode a foreign-currency order gets no first-pass
                            // match at all; the loop is left at its first line.
                            if (!bDifParidadAjuste && oDoceRaltaRen.Moneda != sMonedaNacional)
                                break;

                            // Only CSV rows whose TIPODOCTO list contains the order's type as a
                            // substring are considered.
                            DataRow[] drFacturaCsv = oDtCSVAux.Select("TIPODOCTO LIKE '%" + oDoceRaltaRen.TipoDocto + "%'");
                            oListFacturasFiltradas = new List<DataRow>();
                            foreach (DataRow oDrFactura in drFacturaCsv)
                            {
                                DataRow oDrOrdenCompra = oDrFactura;

                                if (bDifParidadAjuste)
                                {
                                    if (oDoceRaltaRen.Moneda == sMonedaNacional)
                                    {
                                        // National-currency order in tolerance mode: the invoice
                                        // must be unintegrated, from the line's supplier, with
                                        // MONTOTOTAL within the order total plus or minus
                                        // dDiferenciaTotal; for an order of 100000 and a tolerance
                                        // of 10 that accepts 99990 to 100010.
                                        if (oDrOrdenCompra["INTEGRADO"].ToString() == "N" && oDrOrdenCompra["RUTPROVEEDOR"].ToString() == oDrDetalleFlex["CTACTE"].ToString() &&
                                            Convert.ToDouble(oDrOrdenCompra["MONTOTOTAL"].ToString()) >= (Convert.ToDouble(oDoceRaltaRen.Monto) - dDiferenciaTotal) &&
                                            Convert.ToDouble(oDrOrdenCompra["MONTOTOTAL"].ToString()) <= (Convert.ToDouble(oDoceRaltaRen.Monto) + dDiferenciaTotal))
                                        {
                                            oListFacturasFiltradas.Add(oDrOrdenCompra);
                                        }
                                    }
                                    else
                                    {
                                        // Foreign-currency order in tolerance mode: same test but
                                        // the window uses dDiferenciaParidad.
                                        if (oDrOrdenCompra["INTEGRADO"].ToString() == "N" && oDrOrdenCompra["RUTPROVEEDOR"].ToString() == oDrDetalleFlex["CTACTE"].ToString() &&
                                            Convert.ToDouble(oDrOrdenCompra["MONTOTOTAL"].ToString()) >= (Convert.ToDouble(oDoceRaltaRen.Monto) - dDiferenciaParidad) &&
                                            Convert.ToDouble(oDrOrdenCompra["MONTOTOTAL"].ToString()) <= (Convert.ToDouble(oDoceRaltaRen.Monto) + dDiferenciaParidad))
                                        {
                                            oListFacturasFiltradas.Add(oDrOrdenCompra);
                                        }
                                    }
                                }
                                else
                                {
                                    // Without tolerance mode the invoice's net or exempt amount
                                    // must equal the line TOTAL exactly, as doubles.
                                    if (oDrOrdenCompra["INTEGRADO"].ToString() == "N" && oDrOrdenCompra["RUTPROVEEDOR"].ToString() == oDrDetalleFlex["CTACTE"].ToString() &&
                                            (Convert.ToDouble(oDrOrdenCompra["MONTONETO"].ToString()) == Convert.ToDouble(oDrDetalleFlex["TOTAL"].ToString()) || 
                                            Convert.ToDouble(oDrOrdenCompra["MONTOEXENTO"].ToString()) == Convert.ToDouble(oDrDetalleFlex["TOTAL"].ToString())))
                                        oListFacturasFiltradas.Add(oDrOrdenCompra);
                                }
                       
                            }
                            if (oListFacturasFiltradas.Count > 0)
                            {
                                DataRow oDrFactura;
                                int iCursor = 0;
                                bool bSinParidadValida = true;
                                // Picks the first filtered invoice not yet used for this order;
                                // iCursor counts the used ones passed over, so it ends as that
                                // invoice's index.
                                foreach ( DataRow fac in oListFacturasFiltradas)
                                {
                                    if (string.IsNullOrEmpty(fac["PROCESADO"].ToString()))
                                    {
                                        bSinParidadValida = false;
                                        break;
                                    }
                                    iCursor ++;
                                }
                                if (bSinParidadValida == false)
                                    oDrFactura = oListFacturasFiltradas[iCursor];
                                else
                                    continue;
                                
                                
                                // An invoice with both exempt and net amounts non-zero is skipped;
                                // both values are parsed with Convert.ToInt32, so a string that is
                                // not a whole number throws and ends the search through the catch.
                                if (Convert.ToInt32(oDrFactura["MONTOEXENTO"].ToString()) != 0 && Convert.ToInt32(oDrFactura["MONTONETO"].ToString()) != 0)
                                {
                                    continue;
                                }

                                DoctoxProcesObj oDoctoProces = new DoctoxProcesObj();

                                List<TipoDocumentosFactura> oTipoDocFact = oListTipoDoctoFact.Where(c => c.TipoDte == oDrFactura["TIPODOC"].ToString() && c.TipoCompra == oDrFactura["TIPOCOMPRA"].ToString().ToUpper()).ToList();
                                // The order's business name is taken from the first invoice
                                // committed to it.
                                if (string.IsNullOrEmpty(oDoceRaltaRen.RazonSocial))
                                    oDoceRaltaRen.RazonSocial = oDrFactura["RAZONSOCIAL"].ToString();
                                oDoctoProces.TipoDte = oDrFactura["TIPODOC"].ToString();
                                oDoctoProces.Folio = oDrFactura["FOLIO"].ToString();
                                oDoctoProces.FechaDocto = Convert.ToDateTime(oDrFactura["FECHADOCTO"].ToString()).ToShortDateString();
                                // The amount is the net value unless its text is exactly "0", in
                                // which case the exempt value is used.
                                oDoctoProces.Monto = oDrFactura["MONTONETO"].ToString() != "0" ? oDrFactura["MONTONETO"].ToString() : oDrFactura["MONTOEXENTO"].ToString();
                                oDoctoProces.RazonSocial = oDrFactura["RAZONSOCIAL"].ToString();
                                oDoctoProces.Rut = oDrFactura["RUTPROVEEDOR"].ToString();
                                // Generation type, payment type, classification and purchase type
                                // come from the first configuration entry matching the invoice.
                                oDoctoProces.NuevoTipoDocto = oTipoDocFact[0].TipoDoctoGeneracion;
                                oDoctoProces.TipoPago = oTipoDocFact[0].TipoPago;
                                oDoctoProces.Clasificacion = oTipoDocFact[0].Clasificacion;
                                oDoctoProces.TipoCompra = oTipoDocFact[0].TipoCompra;
                                // When there is no acknowledgement date the raw FECHADOCTO text is
                                // used as is, without the short-date formatting applied above.
                                oDoctoProces.FechaAceptacion = oDrFactura["FECHAACUSE"].ToString() != "" ? Convert.ToDateTime(oDrFactura["FECHAACUSE"].ToString()).ToShortDateString() : oDrFactura["FECHADOCTO"].ToString();
                                oDoctoProces.Linea = "";
                                oDoctoProces.Excento = oDrFactura["SERVICIO"].ToString() == "S" ? true : false;
                                // Reaching this point requires bSinParidadValida to be false, so
                                // first-pass candidates are always stored with Procesado true.
                                oDoctoProces.Procesado = bSinParidadValida == false ? true : false;
                                oDoctoProces.TotalFactura = oDrFactura["MONTOTOTAL"].ToString();
                                // The tolerance used to accept the invoice is kept with it, so the
                                // check before adding the detail row uses the same window.
                                if (bDifParidadAjuste)
                                {
                                    if (oDoceRaltaRen.Moneda == sMonedaNacional)
                                        oDoctoProces.Diferencia = dDiferenciaTotal;
                                    else
                                        oDoctoProces.Diferencia = dDiferenciaParidad;
                                }


                                // Only first-pass invoices count toward the amount assigned to the
                                // order.
                                dMontoAsignado += Convert.ToDouble(oDoctoProces.Monto);

                                // Marking the invoice stops it from being committed to another
                                // line of this order or added again by the second pass.
                                oDrFactura["PROCESADO"] = "S";
                                oDrFactura.AcceptChanges();

                                // The order line is marked in the order detail table, which is
                                // never reset here.
                                oDrDetalleFlex["PROCESADO"] = "S";
                                oDrDetalleFlex.AcceptChanges();

                                oDtCompraAgregadas.Add(oDoctoProces);
                            }
                        }
                        // Second pass: runs the same filters again and adds every remaining
                        // candidate, without touching the assigned amount or the order lines.
                        foreach (DataRow oDrRaltaren in drDetalle)
                        {
                            DataRow oDrDetalleFlex = oDrRaltaren;

                            // Unlike the first pass, this pass does not skip foreign-currency
                            // orders when tolerance mode is off.
                            DataRow[] drFacturaCsv = oDtCSVAux.Select("TIPODOCTO LIKE '%" + oDoceRaltaRen.TipoDocto + "%'");
                            oListFacturasFiltradas = new List<DataRow>();
                            foreach (DataRow oDrFactura in drFacturaCsv)
                            {
                                DataRow oDrOrdenCompra = oDrFactura;
                                if (bDifParidadAjuste)
                                {
                                    if (oDoceRaltaRen.Moneda == sMonedaNacional)
                                    {
                                        if (oDrOrdenCompra["INTEGRADO"].ToString() == "N" && oDrOrdenCompra["RUTPROVEEDOR"].ToString() == oDrDetalleFlex["CTACTE"].ToString() &&
                                            Convert.ToDouble(oDrOrdenCompra["MONTOTOTAL"].ToString()) >= (Convert.ToDouble(oDoceRaltaRen.Monto) - dDiferenciaTotal) &&
                                            Convert.ToDouble(oDrOrdenCompra["MONTOTOTAL"].ToString()) <= (Convert.ToDouble(oDoceRaltaRen.Monto) + dDiferenciaTotal))
                                        {
                                            oListFacturasFiltradas.Add(oDrOrdenCompra);
                                        }
                                    }
                                    else
                                    {
                                        if (oDrOrdenCompra["INTEGRADO"].ToString() == "N" && oDrOrdenCompra["RUTPROVEEDOR"].ToString() == oDrDetalleFlex["CTACTE"].ToString() &&
                                            Convert.ToDouble(oDrOrdenCompra["MONTOTOTAL"].ToString()) >= (Convert.ToDouble(oDoceRaltaRen.Monto) - dDiferenciaParidad) &&
                                            Convert.ToDouble(oDrOrdenCompra["MONTOTOTAL"].ToString()) <= (Convert.ToDouble(oDoceRaltaRen.Monto) + dDiferenciaParidad))
                                        {
                                            oListFacturasFiltradas.Add(oDrOrdenCompra);
                                        }
                                    }
                                }
                                else
                                {
                                    if (oDrOrdenCompra["INTEGRADO"].ToString() == "N" && oDrOrdenCompra["RUTPROVEEDOR"].ToString() == oDrDetalleFlex["CTACTE"].ToString() &&
                                            (Convert.ToDouble(oDrOrdenCompra["MONTONETO"].ToString()) == Convert.ToDouble(oDrDetalleFlex["TOTAL"].ToString()) ||
                                            Convert.ToDouble(oDrOrdenCompra["MONTOEXENTO"].ToString()) == Convert.ToDouble(oDrDetalleFlex["TOTAL"].ToString())))
                                        oListFacturasFiltradas.Add(oDrOrdenCompra);
                                }
                  
                            }

                            // Invoices the first pass committed carry PROCESADO "S" and are passed
                            // over here.
                            foreach (DataRow oDrFactura in oListFacturasFiltradas)
                            {
                                if (oDrFactura["PROCESADO"].ToString() != "S")
                                {
                                    // Same rule as the first pass: invoices with both exempt and
                                    // net amounts are not proposed.
                                    if (Convert.ToInt32(oDrFactura["MONTOEXENTO"].ToString()) != 0 && Convert.ToInt32(oDrFactura["MONTONETO"].ToString()) != 0)
                                    {
                                        continue;
                                    }

                                    DoctoxProcesObj oDoctoProces = new DoctoxProcesObj();

                                    List<TipoDocumentosFactura> oTipoDocFact = oListTipoDoctoFact.Where(c => c.TipoDte == oDrFactura["TIPODOC"].ToString() && c.TipoCompra == oDrFactura["TIPOCOMPRA"].ToString().ToUpper()).ToList();
                                    if (string.IsNullOrEmpty(oDoceRaltaRen.RazonSocial))
                                        oDoceRaltaRen.RazonSocial = oDrFactura["RAZONSOCIAL"].ToString();
                                    oDoctoProces.TipoDte = oDrFactura["TIPODOC"].ToString();
                                    oDoctoProces.Folio = oDrFactura["FOLIO"].ToString();
                                    oDoctoProces.FechaDocto = Convert.ToDateTime(oDrFactura["FECHADOCTO"].ToString()).ToShortDateString();
                                    oDoctoProces.Monto = oDrFactura["MONTONETO"].ToString() != "0" ? oDrFactura["MONTONETO"].ToString() : oDrFactura["MONTOEXENTO"].ToString();
                                    oDoctoProces.RazonSocial = oDrFactura["RAZONSOCIAL"].ToString();
                                    oDoctoProces.Rut = oDrFactura["RUTPROVEEDOR"].ToString();
                                    oDoctoProces.NuevoTipoDocto = oTipoDocFact[0].TipoDoctoGeneracion;
                                    oDoctoProces.TipoPago = oTipoDocFact[0].TipoPago;
                                    oDoctoProces.Clasificacion = oTipoDocFact[0].Clasificacion;
                                    oDoctoProces.TipoCompra = oTipoDocFact[0].TipoCompra;
                                    oDoctoProces.FechaAceptacion = oDrFactura["FECHAACUSE"].ToString() != "" ? Convert.ToDateTime(oDrFactura["FECHAACUSE"].ToString()).ToShortDateString() : oDrFactura["FECHADOCTO"].ToString();
                                    oDoctoProces.Linea = "";
                                    oDoctoProces.Excento = oDrFactura["SERVICIO"].ToString() == "S" ? true : false;
                                    // Second-pass candidates are stored with Procesado false,
                                    // which separates them from the committed ones.
                                    oDoctoProces.Procesado = false;
                                    oDoctoProces.TotalFactura = oDrFactura["MONTOTOTAL"].ToString();

                                    if (bDifParidadAjuste)
                                    {
                                        if (oDoceRaltaRen.Moneda == sMonedaNacional)
                                            oDoctoProces.Diferencia = dDiferenciaTotal;
                                        else
                                            oDoctoProces.Diferencia = dDiferenciaParidad;
                                    }

                                    // The flag prevents the same invoice from being added twice
                                    // when it qualifies for several lines of this order.
                                    oDrFactura["PROCESADO"] = "S";
                                    oDrFactura.AcceptChanges();

                                    oDtCompraAgregadas.Add(oDoctoProces);
                                }
                            }
                        }
                        // A header and its detail rows are produced only when at least one
                        // candidate was found for the order.
                        if (oDtCompraAgregadas.Count > 0)
                        {
                            // The number of detail lines of the order is read once and copied into
                            // every detail row as CantLineas.
                            DataTable oDtNumLineasxDocto = oDocumentoDC.SelectNumerosLineasDetallexDocto(oDoceRaltaRen.TipoDocto, oDoceRaltaRen.Correlativo, out Msg);

                            DataRow oDr = oDsOrdenesXFactura.Tables["Encabezado"].NewRow();
                            oDr["CHECK"] = false;
                            oDr["TIPODOCTO"] = oDoceRaltaRen.TipoDocto;
                            oDr["CTACTE"] = oDoceRaltaRen.Rut;
                            oDr["RAZONSOCIAL"] = oDoceRaltaRen.RazonSocial;
                            oDr["NUMERO"] = oDoceRaltaRen.Numero;
                            oDr["CORRELATIVO"] = oDoceRaltaRen.Correlativo;
                            oDr["TOTAL"] = oDoceRaltaRen.Monto;
                            oDr["FECHA"] = oDoceRaltaRen.FechaDocto;
                            oDr["MONTOASIGNADO"] = dMontoAsignado.ToString();
                            // Pending amount is the absolute gap between product total and
                            // assigned amount: with a total of 1000, assigning 800 or 1200 both
                            // give 200.
                            oDr["MONTOPENDIENTE"] = Math.Abs(dMontoTotal - dMontoAsignado).ToString();
                            oDr["IDRELACION"] = iIdRelacion.ToString();
                            oDr["MONEDA"] = oDoceRaltaRen.Moneda;
                            oDr["PARIDAD"] = oDoceRaltaRen.Paridad;
                            oDr["TIPODOCTOREF"] = oDoceRaltaRen.TipoDoctoRef;
                            oDr["CORRELATIVOREF"] = oDoceRaltaRen.CorrelativoRef.ToString();
                            // Analysis values are written only when non-empty, so empty ones leave
                            // the header column at its default.
                            if (oDoceRaltaRen.AnalisisEConfig1 != "")
                                oDr[oDtColsAnalisisE.Rows[0][0].ToString()] = oDoceRaltaRen.AnalisisEConfig1;
                            if (oDoceRaltaRen.AnalisisEConfig2 != "")
                                oDr[oDtColsAnalisisE.Rows[1][0].ToString()] = oDoceRaltaRen.AnalisisEConfig2;
                            if (oDoceRaltaRen.AnalisisEConfig3 != "")
                                oDr[oDtColsAnalisisE.Rows[2][0].ToString()] = oDoceRaltaRen.AnalisisEConfig3;
                            if (oDoceRaltaRen.AnalisisEConfig4 != "")
                                oDr[oDtColsAnalisisE.Rows[3][0].ToString()] = oDoceRaltaRen.AnalisisEConfig4;
                            if (oDoceRaltaRen.AnalisisEConfig5 != "")
                                oDr[oDtColsAnalisisE.Rows[4][0].ToString()] = oDoceRaltaRen.AnalisisEConfig5;
                            if (oDoceRaltaRen.AnalisisEConfig6 != "")
                                oDr[oDtColsAnalisisE.Rows[5][0].ToString()] = oDoceRaltaRen.AnalisisEConfig6;
                            if (oDoceRaltaRen.AnalisisEConfig7 != "")
                                oDr[oDtColsAnalisisE.Rows[6][0].ToString()] = oDoceRaltaRen.AnalisisEConfig7;
                            if (oDoceRaltaRen.AnalisisEConfig8 != "")
                                oDr[oDtColsAnalisisE.Rows[7][0].ToString()] = oDoceRaltaRen.AnalisisEConfig8;
                            if (oDoceRaltaRen.AnalisisEConfig9 != "")
                                oDr[oDtColsAnalisisE.Rows[8][0].ToString()] = oDoceRaltaRen.AnalisisEConfig9;
                            if (oDoceRaltaRen.AnalisisEConfig10 != "")
                                oDr[oDtColsAnalisisE.Rows[9][0].ToString()] = oDoceRaltaRen.AnalisisEConfig10;

                            // Counts detail rows actually added, which decides whether the header
                            // row is added.
                            int iContMovimientosDetalle = 0;

                            foreach (DoctoxProcesObj cargaVarios in oDtCompraAgregadas)
                            {
                                DataRow oDrDetalle = oDsOrdenesXFactura.Tables["Detalle"].NewRow();
                                // The first column of the detail row starts as false, like CHECK
                                // on the header.
                                oDrDetalle[0] = false;
                                oDrDetalle["TIPODTE"] = cargaVarios.TipoDte;
                                oDrDetalle["FOLIO"] = cargaVarios.Folio;
                                oDrDetalle["RUT"] = cargaVarios.Rut;
                                oDrDetalle["RAZONSOCIAL"] = cargaVarios.RazonSocial;
                                oDrDetalle["FECHADOCTO"] = cargaVarios.FechaDocto;
                                oDrDetalle["MONTO"] = cargaVarios.Monto;
                                oDrDetalle["FACTSERVICIO"] = cargaVarios.Excento == true ? "SI" : "NO";
                                oDrDetalle["FECHAACEPTACION"] = cargaVarios.FechaAceptacion;
                                oDrDetalle["LINEA"] = cargaVarios.Linea;
                                oDrDetalle["CLASIFICACION"] = cargaVarios.Clasificacion;
                                oDrDetalle["TIPODOCTOSIG"] = cargaVarios.NuevoTipoDocto;
                                oDrDetalle["IDRELACION"] = iIdRelacion.ToString();
                                oDrDetalle["CantLineas"] = oDtNumLineasxDocto.Rows[0][0].ToString();
                                oDrDetalle["TOTALFACTURA"] = cargaVarios.TotalFactura;
                                // In tolerance mode the order total must also lie within the
                                // invoice total plus or minus its stored difference; an order of
                                // 1000 with an invoice of 1003 and a difference of 5 is kept
                                // because 998 to 1008 contains 1000.
                                if (bDifParidadAjuste)
                                {
                                
                                        if (Convert.ToDouble(oDoceRaltaRen.Monto) >= (Convert.ToDouble(cargaVarios.TotalFactura) - cargaVarios.Diferencia) &&
                                            Convert.ToDouble(oDoceRaltaRen.Monto) <= (Convert.ToDouble(cargaVarios.TotalFactura) + cargaVarios.Diferencia))
                                        {
                                            oDrDetalle["DIFERENCIA"] = cargaVarios.Diferencia;
                                            oDsOrdenesXFactura.Tables["Detalle"].Rows.Add(oDrDetalle);
                                            iContMovimientosDetalle += 1;
                                        }
                                }
                                else
                                {
                                    // Outside tolerance mode only the lower bound is tested, so
                                    // the row is kept when the order total is at least the invoice
                                    // total less the stored difference.
                                    if (Convert.ToDouble(oDoceRaltaRen.Monto) >= (Convert.ToDouble(cargaVarios.TotalFactura) - cargaVarios.Diferencia))
                                    {
                                        oDsOrdenesXFactura.Tables["Detalle"].Rows.Add(oDrDetalle);
                                        iContMovimientosDetalle += 1;
                                    }
                                }
                                
                            }


                            // A header whose candidates were all rejected by the checks above is
                            // not added.
                            if (iContMovimientosDetalle > 0)
                                oDsOrdenesXFactura.Tables["Encabezado"].Rows.Add(oDr);

                            // iIdRelacion advances even when the header was not added, so relation
                            // numbers in the result can have gaps.
                            oDtCompraAgregadas = new List<DoctoxProcesObj>();
                            iIdRelacion += 1;
                        }
                        // PROCESADO on the CSV copy is cleared after each order, so an invoice
                        // used for one order can be matched again for the next.
                        foreach (DataRow cargaVarios in oDtCSVAux.Rows)
                        {
                            cargaVarios["PROCESADO"] = "";
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure stops the search; the caller gets the message in Msg and the headers
                // and details added before it.
                Msg = ex.Message;
            }

            // Returns the structure from ArmaEstructuraTablaOrdenxFactura even when no order
            // matched or an exception was caught.
            return oDsOrdenesXFactura;
        }

        #endregion
    }
}
