/*
 * Lists the CSV invoices that cannot be settled against any order and returns them, each with its
 * reason, in the "Encabezado" table of a new dataset. Each CSV row goes through checks in order: a
 * generation document type must be found, the document must not already be processed, the supplier
 * must have a current account, and it must not already appear in the direct-invoice, order or
 * difference grids. A row found in one of those grids is skipped. A row with no orders, when
 * invoicing without a purchase order is allowed and a service type exists, is appended to the
 * caller's oDsFactDirecta instead, so that dataset is changed in place.
 */
using System;
using System.Data;
using ComercialDC;
using ralvoTec;
using static ralvoTec.ComercialObj;
using static ralvoTec.ComunesObj;
using System.Collections.Generic;
using System.Linq;
using System.Net.Security;

namespace ComercialBC
{
    public partial class DocumentoBC
    {
        /// <summary>
        /// Msg stays empty unless an exception ends the loop, in which case the rows built so far
        /// are still returned.
        /// </summary>
        DataSet GrillaSinReferencias(DataTable oDtCSV, DataSet oDsFactDirecta, DataSet oDsFactConRef, DataSet oDsOrdenFacr, DataSet oDsOrdenFacDif, List<TipoDocumentosFactura> oListTipoDocto, string RutExentos, out string Msg, bool bFacturarSinOrdenCompra)
        {
            DataSet myDataSet = new DataSet();
            DocumentoDC oDocumentoDC;

            bool bDocProcesado = false;
            string TipoDoctoAct = "", TipoDoctoServi = "";

            // bSalir stays true while the current row passes every check. Each failing check sets
            // it to false and stores its reason in sErrorComercial, and it is set back to true at
            // the end of each row.
            bool bSalir = true;
            string sErrorComercial = "";
            string sMsgDC = "";

            Msg = "";

            try
            {
                oDocumentoDC = new DocumentoDC(sConn, sEmpresa);

                // The returned structure must hold an "Encabezado" table with the columns written
                // below.
                myDataSet = ArmaEstructurasTablas("SNDETALLE", null);

                foreach (DataRow oDr in oDtCSV.Rows)
                {
                    TipoDoctoAct = ""; TipoDoctoServi = "";
                    // The active type also requires TipoDoctoServicio to match whether the
                    // supplier is exempt. RutExentos is one string, so a RUT counts as exempt when
                    // its text appears anywhere in it. TipoCompra is compared case-insensitively,
                    // and only the first match is used.
                    List<TipoDocumentosFactura> lstTipoAct = oListTipoDocto.Where(t =>
                       t.TipoDte == oDr["TIPODOC"].ToString() &&
                       t.TipoCompra.ToUpper() == oDr["TIPOCOMPRA"].ToString().ToUpper() &&
                       t.TipoDoctoServicio == RutExentos.Contains(oDr["RUTPROVEEDOR"].ToString())
                   ).ToList();
                    if (lstTipoAct.Count > 0)
                        TipoDoctoAct = lstTipoAct[0].TipoDoctoGeneracion;
                    
                    // The service type ignores exemption, so for an exempt supplier both lookups
                    // can return the same entry.
                    List<TipoDocumentosFactura> lstTipoServicio = oListTipoDocto.Where(t =>
                          t.TipoDte == oDr["TIPODOC"].ToString() &&
                          t.TipoCompra.ToUpper() == oDr["TIPOCOMPRA"].ToString().ToUpper() &&
                          t.TipoDoctoServicio == true
                           ).ToList();
                    if (lstTipoServicio.Count > 0)
                        TipoDoctoServi = lstTipoServicio[0].TipoDoctoGeneracion;

                    // The row fails only when neither lookup found a type; if just one is empty,
                    // the processed check still runs with that empty type.
                    if (TipoDoctoAct == "" && TipoDoctoServi == "")
                    {
                        bSalir = false;
                        sErrorComercial = "No se ha encontrado una definición para este tipo de factura en la tabla genérica";
                    }

                    if (bSalir)
                    {
                        // The document counts as processed if it is found under either the active
                        // or the service generation type. The matching call's message becomes the
                        // row's reason; Msg keeps to a failure of the run.
                        bDocProcesado = oDocumentoDC.SelectDocumentoProcesado(TipoDoctoAct, oDr["TIPODOC"].ToString(),
                                                                     oDr["RUTPROVEEDOR"].ToString(), oDr["FOLIO"].ToString(), "TOTAL", out sMsgDC);
                        if (bDocProcesado == false)
                            bDocProcesado = oDocumentoDC.SelectDocumentoProcesado(TipoDoctoServi, oDr["TIPODOC"].ToString(),
                                                                     oDr["RUTPROVEEDOR"].ToString(), oDr["FOLIO"].ToString(), "TOTAL", out sMsgDC);

                        if (bDocProcesado == true)
                        {
                            bSalir = false;
                            sErrorComercial = sMsgDC;
                        }
                    }

                    if (bSalir)
                    {
                        #region Cuenta Corriente

                        DataTable myDtCta;
                        // An empty table means the supplier has no current account, and the row is
                        // reported with its RUT.
                        myDtCta = oDocumentoDC.SelectCtaCte(oDr["RUTPROVEEDOR"].ToString(), "PROVEEDOR", true, out sMsgDC);
                        if (myDtCta.Rows.Count <= 0)
                        {
                            bSalir = false;
                            sErrorComercial = "No se ha encontrado información de cuenta corriente para el RUT: " + oDr["RUTPROVEEDOR"].ToString();
                        }
                        #endregion
                    }

                    #region Validaciones de OC
                    if (bSalir)
                    {
                        //FACTURA DIRECTA
                        DataRow[] oDrFacturas = oDsFactDirecta.Tables["Encabezado"].Select(
                            "TIPODTE = '" + oDr["TIPODOC"].ToString() +
                            "' AND FOLIO = '" + oDr["FOLIO"].ToString() +
                            "' AND RUT = '" + oDr["RUTPROVEEDOR"].ToString() + "'");

                        if (oDrFacturas.Count<DataRow>() > 0)
                        {
                            continue;
                        }

                        oDrFacturas = oDsOrdenFacr.Tables["Detalle"].Select(
                           "TIPODTE = '" + oDr["TIPODOC"].ToString() +
                           "' AND FOLIO = '" + oDr["FOLIO"].ToString() +
                           "' AND RUT = '" + oDr["RUTPROVEEDOR"].ToString() + "'");

                        if (oDrFacturas.Count<DataRow>() > 0)
                        {
                            continue;
                        }

                        oDrFacturas = oDsOrdenFacDif.Tables["Detalle"].Select(
                           "TIPODTE = '" + oDr["TIPODOC"].ToString() +
                           "' AND FOLIO = '" + oDr["FOLIO"].ToString() +
                           "' AND RUT = '" + oDr["RUTPROVEEDOR"].ToString() + "'");

                        if (oDrFacturas.Count<DataRow>() > 0)
                        {
                            continue;
                        }
                        else
                        {
                            // This is the only failure that can send a row to the direct-invoice
                            // grid.
                            bSalir = false;
                            sErrorComercial = "No se han encontrado Órdenes para saldar con esta factura";
                        }
                    }
                    #endregion

                    #region CSV sin referencias
                    if (!bSalir)
                    {
                        // Routing depends on the exact text of the no-orders message, so changing
                        // that literal above would send these rows to the returned grid instead.
                        // Indexing lstTipoServicio[0] below relies on the Count check here.
                        if (bFacturarSinOrdenCompra && lstTipoServicio.Count > 0 && sErrorComercial == "No se han encontrado Órdenes para saldar con esta factura")
                        {
                            DataRow oDrFacturas = oDsFactDirecta.Tables["Encabezado"].NewRow();
                            // The first column is set by position, not by name.
                            oDrFacturas[0] = false;
                            oDrFacturas["TIPODTE"] = oDr["TIPODOC"].ToString();
                            oDrFacturas["FOLIO"] = oDr["FOLIO"].ToString();
                            oDrFacturas["RUT"] = oDr["RUTPROVEEDOR"].ToString();
                            oDrFacturas["RAZONSOCIAL"] = oDr["RAZONSOCIAL"].ToString();
                            // Convert.ToDateTime parses with the current culture; an unparsable
                            // date throws and aborts the whole run through the catch below.
                            oDrFacturas["FECHADOCTO"] = Convert.ToDateTime(oDr["FECHADOCTO"].ToString()).ToShortDateString();
                            oDrFacturas["MONTO"] = oDr["MONTOTOTAL"].ToString();
                            oDrFacturas["FACT.SERVICIO"] = "SI";
                            oDrFacturas["COMENTARIO"] = sErrorComercial;
                            oDrFacturas["NUEVOTIPODOCTO"] = TipoDoctoServi;
                            oDrFacturas["TIPOPAGO"] = lstTipoServicio[0].TipoPago;
                            oDrFacturas["CLASIFICACION"] = lstTipoServicio[0].Clasificacion;
                            
                            // The acknowledgement date is used when present. Otherwise the raw
                            // FECHADOCTO text is copied without the short-date formatting used
                            // elsewhere.
                            oDrFacturas["FECHAACEPTACION"] = oDr["FECHAACUSE"].ToString() != "" ? Convert.ToDateTime(oDr["FECHAACUSE"].ToString()).ToShortDateString() : oDr["FECHADOCTO"].ToString();
                            oDrFacturas["TipoDoctoRaltaren"] = TipoDoctoServi;
                            oDrFacturas["NumeroRaltaren"] = oDr["FOLIO"].ToString();
                            oDrFacturas["CtaCteRaltaren"] = oDr["RUTPROVEEDOR"].ToString();
                            oDrFacturas["FechaDoctoRaltaren"] = Convert.ToDateTime(oDr["FECHADOCTO"].ToString()).ToShortDateString();

                            // The row is added to the caller's direct-invoice table, not to the
                            // returned dataset.
                            oDsFactDirecta.Tables["Encabezado"].Rows.Add(oDrFacturas);
                        }
                        else
                        {
                            // Every other failure is reported in the returned grid with blank
                            // service fields and the stored reason as the comment.
                            DataRow oDrFacturas = myDataSet.Tables["Encabezado"].NewRow();
                            oDrFacturas["TIPODTE"] = oDr["TIPODOC"].ToString();
                            oDrFacturas["FOLIO"] = oDr["FOLIO"].ToString();
                            oDrFacturas["RUT"] = oDr["RUTPROVEEDOR"].ToString();
                            oDrFacturas["RAZONSOCIAL"] = oDr["RAZONSOCIAL"].ToString();
                            oDrFacturas["FECHADOCTO"] = Convert.ToDateTime(oDr["FECHADOCTO"].ToString()).ToShortDateString();
                            oDrFacturas["MONTO"] = oDr["MONTOTOTAL"].ToString();
                            oDrFacturas["FACT.SERVICIO"] = "";
                            oDrFacturas["COMENTARIO"] = sErrorComercial;
                            oDrFacturas["NUEVOTIPODOCTO"] = "";
                            oDrFacturas["TIPOPAGO"] = "";
                            myDataSet.Tables["Encabezado"].Rows.Add(oDrFacturas);
                        }
                    }
                    #endregion
                    // This reset lets the next CSV row start its checks again.
                    bSalir = true;
                }
            }
            catch (Exception ex)
            {
                // Only the message is kept, and any rows added before the exception remain in both
                // datasets.
                Msg = ex.Message;
            }

            return myDataSet;
        }
    }
}
