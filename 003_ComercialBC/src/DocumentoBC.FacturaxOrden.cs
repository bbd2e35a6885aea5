/*
 * Turns selected invoice rows into new documents built from existing order documents, then runs
 * integration on each new document. The Encabezado table of the input DataSet names the orders,
 * and the Detail table holds the invoices (DTE type, folio, RUT) tied to each order through
 * IDRELACION. For each checked order, the order is loaded into objects with ArmaObjDocumento. Each
 * valid invoice row then produces a document of the follow-on type the row names: either a copy of
 * one order line or a copy of the whole order. That document is inserted, integrated, and its
 * acceptance date and folio data are updated.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;

using ComercialDC;
using ComercialBC;
using ComunesBC;

using ralvoTec;
using static ralvoTec.ComercialObj;
using static ralvoTec.ComunesObj;
using System.Collections;


namespace ComercialBC
{
    public partial class DocumentoBC
    {
        /// <summary>
        /// Returns true when every checked order has been processed, even if single invoice rows
        /// were skipped. It returns false when the selection is rejected or an exception ends the
        /// run. Per-row results build up in MsgProceso, and the last error goes in Msg.
        /// </summary>
        public bool GeneraFacturaxOrden(DataSet oDsFacturaxOrden, string RutaComercial, out string MsgProceso, out string Msg)
        {
            Msg = "";
            MsgProceso = "";
            try
            {
                DataTable dt;
                StringBuilder sbClaseNormal = new StringBuilder();
                DocumentoDC oDocumentoDC = new DocumentoDC(sConn, sEmpresa);
                Gen_TabCodBC oGen_TabCodBC = new Gen_TabCodBC(sConn, sEmpresa);

                string sCtaCte = "";
                string sCentroCosto = "";
                string sMonedaOrigen = "";
                string sTipoDocto = "";
                string sMonedaLocal = "";
                string sMonedaPago = "";
                string TipoAnulacion = "";
                int iDecimalesMonedaLocal;
                int Numero;
                int iDiasCreditoEntrega, iDiasCreditoVcto;
                double nDiferenciaAjuste, nParidad, nDiferenciaParidad;
                string TipoDoctoAnterior = "", NumeroAnterior = "", Descripcion = "";

                string sIdProductoAfecto;
                string sIdProductoExento;
                double nMontoExento = 0;
                double nMontoAfecto = 0;
                int iSecuencia = 1;
                Msg = "";
                MsgProceso = "";
                string MsgProcesoLocal = "";
                int iCorrelativo = 0;
                string NumeroDocto;
                double nTotalNotas = 0;
                double nTotalFacturas = 0;
                double nDiferenciaOriginal = 0;

                bool Ret = false;
                DataTable dtProductos;

                // Buscamos los parametros de Monedas
                oGen_TabCodBC.BuscaMoneda(out sMonedaLocal, out iDecimalesMonedaLocal, out nDiferenciaAjuste, out nDiferenciaParidad, out Msg);

                // Both the Afecto and Exento products must be configured before any order is
                // processed. A missing one throws and ends the run before anything is inserted.
                sIdProductoAfecto = "";
                sIdProductoExento = "";
                dtProductos = oDocumentoDC.SelectProductoServicio("(AFECTO)", out Msg);
                if (dtProductos.Rows.Count == 0) throw new Exception("No existe el producto configurado para asignar detalle Afecto");
                sIdProductoAfecto = dtProductos.Rows[0]["producto"].ToString();
                dtProductos = oDocumentoDC.SelectProductoServicio("(EXENTO)", out Msg);
                if (dtProductos.Rows.Count == 0) throw new Exception("No existe el producto configurado para asignar detalle Exento");
                sIdProductoExento = dtProductos.Rows[0]["producto"].ToString();

                // At least one order row must be checked, or nothing is processed and the caller
                // only gets a message.
                if (!(oDsFacturaxOrden.Tables["Encabezado"].Select("Check = 'True'").Count() > 0))
                {
                    MsgProceso = "    - No se han seleccionado filas a integrar " + Environment.NewLine;
                    return false;
                }

                // Each checked detail row is keyed by the values in columns 2, 3 and 4, joined
                // with " - ". If fewer distinct keys exist than rows, the same invoice was picked
                // more than once. For example, keys A, A, B give 2 distinct against 3 rows, so "A"
                // is reported and nothing is processed.
                IEnumerable<DataRow> iEnumerableDetalle = oDsFacturaxOrden.Tables["Detalle"].Select("Check = 'True'").Distinct().ToList();
                IEnumerable<string> IEnumerableIDRELACION = iEnumerableDetalle.Select(x => x.ItemArray[2] + " - " + x.ItemArray[3] + " - " + x.ItemArray[4]).Distinct().ToList();
                IEnumerable<string> streams = iEnumerableDetalle.Select(x => x.ItemArray[2] + " - " + x.ItemArray[3] + " - " + x.ItemArray[4]).ToList();

                var duplicteValue = streams.GroupBy(x => x).Select(y => new { Id = y.Key, Cantidad = y.Count() });
                if (IEnumerableIDRELACION.Count() != streams.Count())
                {
                    MsgProceso = "    - Se ha seleccionado un mismo documento más de una vez, revise:" + Environment.NewLine;
                    foreach (string IdRelacion in duplicteValue.Where(x => x.Cantidad > 1).Select(x => x.Id))
                    {
                        MsgProceso += IdRelacion + Environment.NewLine;
                    }
                    return false;
                }
                iEnumerableDetalle = null; IEnumerableIDRELACION = null; streams = null; duplicteValue = null;


                // Each order is handled in turn. Per-order state is reset at the top of the loop
                // so nothing from the previous order carries over.
                foreach (DataRow oDrEncabezado in oDsFacturaxOrden.Tables["Encabezado"].Select("Check = 'True'"))
                {
                    MsgProceso += "CtaCte: " + oDrEncabezado["CTACTE"].ToString() + ", TipoDocto: " + oDrEncabezado["TIPODOCTO"].ToString() +
                        ", Numero: " + oDrEncabezado["NUMERO"] + ", correlativo: " + oDrEncabezado["CORRELATIVO"] + Environment.NewLine;

                    // Decalramos las DataTable
                    List<Documento> ListaCabecera = new List<Documento>();
                    sbClaseNormal = new StringBuilder();
                    sCtaCte = "";
                    sCentroCosto = "";
                    sMonedaOrigen = "";
                    TipoAnulacion = "";
                    Documento oDocumentoA = new Documento();
                    Documento_V oValorAjuste = null;


                    // The order is loaded twice with the same arguments. oDocumentoA becomes the
                    // header of each new document and takes its changes, while oDocumento is read
                    // for the order's lines and amounts.
                    oDocumentoA = ArmaObjDocumento(oDrEncabezado["TIPODOCTO"].ToString(), oDrEncabezado["CORRELATIVO"].ToString(), out Msg);
                    Documento oDocumento = ArmaObjDocumento(oDrEncabezado["TIPODOCTO"].ToString(), oDrEncabezado["CORRELATIVO"].ToString(), out Msg);
                    if (Msg != "") throw new Exception(Msg);
                    // Provider, cost center and currency are taken before oDocumentoA is changed.
                    // sMonedaOrigen later decides the amount check and the adjustment rule.
                    sCtaCte = oDocumentoA.Proveedor;
                    sCentroCosto = oDocumentoA.CentroCosto;
                    sMonedaOrigen = oDocumentoA.Moneda;
                    
                    // Only the checked invoice rows of this order are selected. Single quotes in
                    // IDRELACION are doubled so the value stays a valid DataTable.Select string
                    // literal.
                    DataRow[] DrDetallePorDocto = oDsFacturaxOrden.Tables["Detalle"].Select("Check = 'True' AND IDRELACION = '" + oDrEncabezado["IDRELACION"].ToString().Replace("'", "''") + "'");

                    // This message replaces MsgProceso instead of adding to it, and the method
                    // returns false at the first order that has no checked invoice row.
                    if (DrDetallePorDocto.Count() == 0)
                    {
                        MsgProceso = "    - No se ha seleccionado detalle en las filas seleccionadas para integrar " + Environment.NewLine;
                        return false;
                    }
                    /*------------------------------------------------------*/
                    /*------------------------------------------------------*/
                    /* Primero recorremos la lista para FACTURAR DETALLE    */
                    /*------------------------------------------------------*/
                    /*------------------------------------------------------*/
                    foreach (DataRow oDrDet in DrDetallePorDocto)
                    {
                        List<Documento_D> lstDocDetalle;
                        // An empty DIFERENCIA means the invoice pays one order line, named by
                        // LINEA. A non-empty value means the invoice covers the whole order, and
                        // lstDocDetalle stays empty.
                        if (String.IsNullOrEmpty(oDrDet["DIFERENCIA"].ToString()))
                        {
                            // A line-based row with no LINEA is reported and skipped. Later rows
                            // still run.
                            if (String.IsNullOrEmpty(oDrDet["LINEA"].ToString()))
                            {
                                MsgProceso += Environment.NewLine + "    - TipoDTE: " + oDrDet["TIPODTE"] + ", Folio: " + oDrDet["FOLIO"] + ", Rut :" + oDrDet["RUT"] + "   - No ha indicado una linea a la cual saldar";
                                continue;
                            }
                            // Verificamos si el Documento aun está vigente.
                            /*-----------------------------------------------------------*/
                            /*-----------------------------------------------------------*/
                            /*Verificación si aun existe el documento vigente a saldar   */
                            /*-----------------------------------------------------------*/
                            /*-----------------------------------------------------------*/
                            DataTable dtEstadoDetalle = oDocumentoDC.SelectEstadoDetalle(oDrEncabezado["TIPODOCTO"].ToString(), oDrEncabezado["CORRELATIVO"].ToString(), oDrDet["LINEA"].ToString(), out Msg);
                            // The stored state of the order line is checked before the line is
                            // billed. A lookup error, a line that is not current (VIGENTE other
                            // than "S"), or a line that already has an assigned quantity each skip
                            // only this row.
                            if (Msg != "")
                            {
                                MsgProceso += Environment.NewLine + "    - TipoDTE: " + oDrDet["TIPODTE"] + ", Folio: " + oDrDet["FOLIO"] + ", Rut :" + oDrDet["RUT"] + "   - " + Msg;
                                continue;
                            }
                            if (dtEstadoDetalle.Rows[0]["VIGENTE"].ToString() != "S")
                            {
                                MsgProceso += Environment.NewLine + "    - TipoDTE: " + oDrDet["TIPODTE"] + ", Folio: " + oDrDet["FOLIO"] + ", Rut :" + oDrDet["RUT"] + "   - La linea: " + (oDrDet["LINEA"].ToString()) + " no está vigente";
                                continue;
                            }

                            // CANTIDADASIGNADA is converted from text. A non-numeric value throws,
                            // which ends the whole run through the outer catch.
                            if (Convert.ToDouble(dtEstadoDetalle.Rows[0]["CANTIDADASIGNADA"].ToString()) > 0)
                            {
                                MsgProceso += Environment.NewLine + "    - TipoDTE: " + oDrDet["TIPODTE"] + ", Folio: " + oDrDet["FOLIO"] + ", Rut :" + oDrDet["RUT"] + "   - La linea: " + (oDrDet["LINEA"].ToString()) + " ya tiene cantidades asignadas";
                                continue;
                            }

                            // Verificamos monto de documentos en moneda local
                            if (sMonedaOrigen == sMonedaLocal)
                            {

                                // This check runs only when the order is in local currency. The
                                // stored line TOTAL must equal the row's MONTO exactly, for
                                // example 1000 against 1000. Foreign-currency lines skip the
                                // comparison.
                                if (Convert.ToDouble(dtEstadoDetalle.Rows[0]["TOTAL"].ToString()) != Convert.ToDouble(oDrDet["MONTO"].ToString()))
                                {
                                    MsgProceso += Environment.NewLine + "    - TipoDTE: " + oDrDet["TIPODTE"] + ", Folio: " + oDrDet["FOLIO"] + ", Rut :" + oDrDet["RUT"] + "   - La linea: " + (oDrDet["LINEA"].ToString()) + " el monto de la línea y la factura no coincide";
                                    continue; ;
                                }
                            }

                            // ListD is the order's line list held by oDocumento. The matched line
                            // object is later changed and reused as the new document's line.
                            List<Documento_D> ListD = oDocumento.ListDetalle;
                            // The order line is matched by the LINEA typed in the grid row. If no
                            // line matches, the row is skipped without any message.
                            lstDocDetalle = ListD.Where(x => x.Linea == Convert.ToInt16(oDrDet["LINEA"])).ToList();

                            // A matched line that already has an assigned quantity or amount is
                            // still billed. The only extra step is an empty line added to
                            // sbClaseNormal.
                            if (lstDocDetalle.Count() > 0)
                            {
                                if (lstDocDetalle[0].CantidadAsignada > 0 || lstDocDetalle[0].MontoAsignado > 0) sbClaseNormal.AppendLine("");
                            }
                            else
                            {
                                continue;
                            }
                        }
                        else
                        {
                            // For a whole-order invoice, the empty list makes every later step
                            // copy all order lines and use the order totals.
                            lstDocDetalle = new List<Documento_D>();
                        }


                        // If the invoice (follow-on type, DTE type, RUT, folio) is already
                        // recorded as processed, the returned message is logged and no new
                        // document is built.
                        Ret = oDocumentoDC.SelectDocumentoProcesado(oDrDet["TIPODOCTOSIG"].ToString(), oDrDet["TIPODTE"].ToString(), oDrDet["RUT"].ToString(), oDrDet["FOLIO"].ToString(), "TOTAL", out Msg);
                        if (Ret == true)
                        {
                            MsgProceso += Environment.NewLine + "TipoDTE: " + oDrDet["TIPODTE"] + ", Folio: " + oDrDet["FOLIO"] + ", Rut :" + oDrDet["RUT"] + "   - " + Msg;
                        }
                        else
                        {
                            // Only rows with a matched line or a whole-order marker get here. A
                            // line row that failed validation has already left through continue.
                            if (lstDocDetalle.Count() > 0 || String.IsNullOrEmpty(oDrDet["DIFERENCIA"].ToString()) == false)
                            {
                                // The configuration of the follow-on type supplies ZONA,
                                // FACTORMONTO, SISTEMA, DETALLESIMPLE, FOLIOCLASE and CLASE for
                                // the steps below. Row 0 of this table is read without a row-count
                                // check.
                                sTipoDocto = oDrDet["TIPODOCTOSIG"].ToString();
                                // Buscamos datos del tipo Docto
                                DataTable dtTipoDocto = oDocumentoDC.ExistTipoDocto(sTipoDocto, sUsuario, out Msg);

                                // Buscaos el siguiente numero correlativo del 
                                // tipo de documento que estamos integrando
                                iCorrelativo = BuscaNuevoCorrelativo(sTipoDocto, out NumeroDocto, sCtaCte, oDrDet["FOLIO"].ToString(), out Msg);
                                // The new correlative and document number are fetched per invoice.
                                // A lookup message skips only this row.
                                if (Msg != "")
                                {
                                    MsgProceso += Environment.NewLine + "    - TipoDTE: " + oDrDet["TIPODTE"] + ", Folio: " + oDrDet["FOLIO"] + ", Rut :" + oDrDet["RUT"] + "   - " + Msg;
                                    continue;
                                }

                                Documento oCabecera;

                                // oCabecera starts from oDocumentoA and is given the follow-on
                                // type, the new correlative and number, and values from the
                                // invoice row. Because oDocumentoA is reused for each invoice of
                                // the order, every field the new document needs is set again here.
                                oCabecera = oDocumentoA;
                                oCabecera.TipoDocto = sTipoDocto;
                                oCabecera.Correlativo = iCorrelativo;
                                oCabecera.Numero = NumeroDocto;
                                oCabecera.CtaCte = oDocumentoA.Proveedor;
                                oCabecera.Proveedor = oDocumentoA.Proveedor;
                                // The order's zone is kept only when the follow-on type is set up
                                // with ZONA = "S". Otherwise it is cleared.
                                oCabecera.Zona = dtTipoDocto.Rows[0]["ZONA"].ToString() != "S" ? "" : oDocumentoA.Zona;
                                oCabecera.FactorMonto = Convert.ToInt32(dtTipoDocto.Rows[0]["FACTORMONTO"].ToString());
                                oCabecera.PorcentajeAsignado = 0;
                                oCabecera.Vigencia = "S";
                                oCabecera.Emitido = "N";
                                oCabecera.Paridad = 1;
                                oCabecera.Aprobacion = "";
                                oCabecera.Clasificacion = oDrDet["CLASIFICACION"].ToString();
                                oCabecera.Fecha = Convert.ToDateTime(oDrDet["FECHADOCTO"].ToString());
                                // A non-empty class-level PeriodoLibro takes precedence. Otherwise
                                // the order row's PeriodoLibro is used, and an empty one gives 0.
                                oCabecera.PeriodoLibro = (PeriodoLibro ?? "") != "" ? Convert.ToInt32(PeriodoLibro) : String.IsNullOrEmpty(oDrEncabezado["PeriodoLibro"].ToString()) ? 0 : Convert.ToInt32(oDrEncabezado["PeriodoLibro"].ToString());
                                oCabecera.FechaModif = DateTime.Now;
                                oCabecera.FechaUModif = DateTime.Now;
                                oCabecera.Origen_Glosa = "DTE: " + oDrDet["TIPODTE"].ToString() + ", Folio: " + oDrDet["FOLIO"].ToString() + ", RUT: " + oCabecera.CtaCte;
                                oCabecera.Origen = "IMPORTACION COMPRAS";
                                oCabecera.FechaAceptacion = oDrDet["FECHAACEPTACION"].ToString();


                                oCabecera.Total = 0;

                                // For a single-line invoice, every subtotal, total and net figure
                                // becomes that line's Total. For example, a line total of 500 sets
                                // them all to 500. A whole-order invoice takes the order's
                                // subtotal, total and net instead. Total itself is left at 0
                                // above.
                                oCabecera.SubTotal = lstDocDetalle.Count > 0 ? lstDocDetalle[0].Total : oDocumento.SubTotal; ;

                                oCabecera.SubtotalBimoneda = lstDocDetalle.Count > 0 ? lstDocDetalle[0].Total : oDocumento.SubTotal;
                                oCabecera.SubTotalIngreso = lstDocDetalle.Count > 0 ? lstDocDetalle[0].Total : oDocumento.SubTotal;
                                oCabecera.TotalBimoneda = lstDocDetalle.Count > 0 ? lstDocDetalle[0].Total : oDocumento.Total;
                                oCabecera.TotalIngreso = lstDocDetalle.Count > 0 ? lstDocDetalle[0].Total : oDocumento.Total;
                                oCabecera.SubtotalBimoneda = lstDocDetalle.Count > 0 ? lstDocDetalle[0].Total : oDocumento.SubTotal;
                                
                                oCabecera.Neto = lstDocDetalle.Count > 0 ? lstDocDetalle[0].Total : oDocumento.Neto; ;
                                oCabecera.NetoBimoneda = lstDocDetalle.Count > 0 ? lstDocDetalle[0].Total : oDocumento.Neto;
                                oCabecera.NetoIngreso = lstDocDetalle.Count > 0 ? lstDocDetalle[0].Total : oDocumento.Neto;
                                // Monedas
                                if (oCabecera.Moneda != sMonedaLocal)
                                {
                                    // The new document is always stored in local currency,
                                    // whatever the order's currency was.
                                    oCabecera.Moneda = sMonedaLocal;
                                }

                                // iFin is the last index to copy. It is 0 for the one matched line
                                // and the last order line for a whole order. An order with no
                                // lines gives -1, so no line is copied.
                                int iFin = 0;
                                if (lstDocDetalle.Count > 0)
                                {
                                    iFin = 0;
                                }
                                else
                                {
                                    iFin = (oDocumento.ListDetalle.Count() - 1);
                                }

                                // The new line list holds the same line objects read from the
                                // order, changed in place for the new document.
                                oCabecera.ListDetalle = new List<Documento_D>();
                                for (int i = 0; i <= iFin; i++)
                                {
                                    Documento_D oDocumentoDt;

                                    if (lstDocDetalle.Count == 0)
                                        oDocumentoDt = oDocumento.ListDetalle[i];
                                    else
                                        oDocumentoDt = lstDocDetalle[0];


                                    // The origin fields must be captured before TipoDocto and
                                    // Correlativo are overwritten, so each copied line keeps a
                                    // reference to the order line it came from.
                                    oDocumentoDt.CorrelativoOrigen = oDocumentoDt.Correlativo;
                                    oDocumentoDt.SecuenciaOrigen = oDocumentoDt.Secuencia;
                                    oDocumentoDt.TipoDoctoOrigen = oDocumentoDt.TipoDocto;
                                    oDocumentoDt.TipoDocto = sTipoDocto;
                                    oDocumentoDt.Correlativo = iCorrelativo;
                                    oDocumentoDt.Secuencia = oDocumentoDt.Secuencia;
                                    // Assigned quantity and amount are reset to 0, so the new line
                                    // starts with nothing consumed. The Ingreso fields copy the
                                    // line's current amounts, and the price is rounded to the
                                    // local currency's decimals.
                                    oDocumentoDt.CantidadAsignada = 0;
                                    oDocumentoDt.Vigente = "S";
                                    oDocumentoDt.MontoAsignado = 0;
                                    oDocumentoDt.PrecioIngreso = Math.Round(oDocumentoDt.Precio, iDecimalesMonedaLocal);
                                    oDocumentoDt.SubTotalIngreso = oDocumentoDt.SubTotal;
                                    oDocumentoDt.TotalIngreso = oDocumentoDt.Total;
                                    oDocumentoDt.NetoIngreso = oDocumentoDt.Neto;
                                    oDocumentoDt.ImpuestoIngreso = oDocumentoDt.Impuesto;

                                    oCabecera.ListDetalle.Add(oDocumentoDt);
                                }

                                // Creamos los pagos
                                DataTable dtTipoPago = oGen_TabCodBC.TipoPago(oDocumentoA.ListPago[0].CodigoPago, dtTipoDocto.Rows[0]["SISTEMA"].ToString(), out Msg);
                                // The payment type is looked up from the order's first payment, so
                                // the order must have at least one. A lookup error or an unknown
                                // code is logged, and the row is skipped.
                                if (Msg == "" && dtTipoPago.Rows.Count == 0) Msg = "El Pago ingresado: " + oDocumentoA.ListPago[0].CodigoPago + " no está definido en las tablas de pago";
                                if (Msg != "")
                                {
                                    MsgProceso += Environment.NewLine + "    - TipoDTE: " + oDrDet["TIPODTE"] + ", Folio: " + oDrDet["FOLIO"] + ", Rut :" + oDrDet["RUT"] + "   - " + Msg;
                                    continue;
                                }

                                // VALOR1 is the day spacing between installments, and VALOR4 is
                                // the day offset of the first installment. Both are read from the
                                // payment type.
                                int iDias = Convert.ToInt32(dtTipoPago.Rows[0]["VALOR1"]);
                                int iDiasV1 = Convert.ToInt32(dtTipoPago.Rows[0]["VALOR4"]);
                                iSecuencia = 1;

                                List<Documento_P> ListaPagos = new List<Documento_P>();
                                // Each order payment object is retargeted to the new document and
                                // becomes one of its installments. The earlier due date is kept in
                                // FechaVctoDocto.
                                foreach (Documento_P oPago in oDocumentoA.ListPago)
                                {
                                    Documento_P pDocumento_P = new Documento_P();

                                    pDocumento_P = oPago;
                                    pDocumento_P.TipoDocto = sTipoDocto;
                                    pDocumento_P.Correlativo = iCorrelativo;
                                    pDocumento_P.TipoDoctoPago = sTipoDocto;
                                    pDocumento_P.NroDoctoPago = NumeroDocto;
                                    pDocumento_P.MonedaPago = oDocumentoA.Moneda;

                                    // The first installment falls VALOR4 days after the order
                                    // date. Installment n after that falls VALOR1 × n days after
                                    // it. With VALOR4 = 30 and VALOR1 = 30, the due dates are +30,
                                    // +60 and +90 days.
                                    pDocumento_P.FechaVcto = iSecuencia == 1 ? (oDocumentoA.Fecha).AddDays(iDiasV1) : (oDocumentoA.Fecha).AddDays(iDias * iSecuencia);
                                    pDocumento_P.FechaVctoDocto = oPago.FechaVcto;
                                    pDocumento_P.FechaVctoTarjeta = "";
                                    // Each payment carries its installment's share of what is
                                    // billed: the whole order, the installment's own amount; one
                                    // line, the line total in the installment's proportion of the
                                    // order total (an order of total 0 leaves the line total).
                                    pDocumento_P.MontoIngreso = lstDocDetalle.Count > 0 ? (oDocumento.Total != 0 ? Math.Round(lstDocDetalle[0].Total * oPago.Monto / oDocumento.Total, iDecimalesMonedaLocal) : lstDocDetalle[0].Total) : oPago.Monto;
                                    // For example, a line total of 500 with an installment of 300
                                    // on an order of 1000 gives 500 × 300 / 1000 = 150. The
                                    // payment amount equals that value in local currency at parity
                                    // 1.
                                    pDocumento_P.MontoPago = pDocumento_P.MontoIngreso;
                                    pDocumento_P.MonedaPago = sMonedaLocal;
                                    pDocumento_P.ParidadPago = 1;
                                    iSecuencia += 1;

                                    ListaPagos.Add(pDocumento_P);
                                }

                                oCabecera.ListPago = new List<Documento_P>();
                                oCabecera.ListPago = ListaPagos;


                                // Cuando solo se integran servicios, revisamos que la diferencia.
                                nDiferenciaOriginal = lstDocDetalle.Count == 0 ? (Convert.ToDouble(oDrDet["TOTALFACTURA"].ToString()) - oDocumento.Total) : 0;
                                // nDiferenciaOriginal is set only for whole-order invoices, as the
                                // invoice's TOTALFACTURA minus the order total. Any adjustment
                                // added for an earlier invoice of the same order is first removed
                                // from oDocumentoA.ListValores, so adjustments never build up
                                // across invoices.
                                if (oValorAjuste != null) oDocumentoA.ListValores.Remove(oValorAjuste);
                                oValorAjuste = null;

                                if (nDiferenciaOriginal != 0)
                                {
                                    // A non-zero difference adds an adjustment only for
                                    // foreign-currency orders or when the parity difference is
                                    // positive. The adjustment is a surcharge (order 3, factor +1)
                                    // when the invoice exceeds the order and a discount (order 2,
                                    // factor -1) otherwise; the amount is always positive. For
                                    // example, a 1050 invoice against a 1000 order gives a
                                    // surcharge of 50.
                                    if (sMonedaOrigen != sMonedaLocal || nDiferenciaParidad > 0)
                                    {
                                        // Descuento por redondeo u otro facturado automaticamente
                                        List<Documento_V> ListaValores = new List<Documento_V>();
                                        // The adjustment is kept in oValorAjuste so the next
                                        // invoice of this order can remove it before computing its
                                        // own difference.
                                        Documento_V oValores = new Documento_V();

                                        oValores.Empresa = sEmpresa;
                                        oValores.TipoDocto = sTipoDocto;
                                        oValores.Correlativo = iCorrelativo;
                                        oValores.Nombre = nDiferenciaOriginal > 0 ? "Recargo" : "Descto";
                                        oValores.Orden = nDiferenciaOriginal > 0 ? 3 : 2;
                                        oValores.Factor = nDiferenciaOriginal > 0 ? 1 : -1;
                                        oValores.Monto = Math.Abs(nDiferenciaOriginal);
                                        oValores.MontoIngreso = Math.Abs(nDiferenciaOriginal);
                                        oValores.Ajuste = 0;
                                        oValores.AjusteIngreso = 0;
                                        oValores.Texto = "";
                                        oValores.Porcentaje = 0;
                                        oValores.MontoBimoneda = Math.Abs(nDiferenciaOriginal);
                                        oDocumentoA.ListValores.Add(oValores);
                                        oValorAjuste = oValores;
                                    }
                                }

                                // Ingresamos el documento y su detalle.
                                Ret = oDocumentoDC.InyectaDocumento(oCabecera, out Msg);
                                // A failed insert throws, which stops the remaining orders and
                                // invoices and returns false with the insert's message.
                                if (Ret == false) throw new Exception(Msg);

                                // INTEGRAMOS LOS DOCTOS.
                                bool bIntegrado = IntegradorDoctos(oCabecera.TipoDocto, oCabecera.Correlativo.ToString(), oCabecera.Numero, oCabecera.CtaCte, RutaComercial, out MsgProcesoLocal, out Msg);
                                // The follow-up updates run only when integration succeeds. Their
                                // messages are not checked.
                                if (bIntegrado)
                                {

                                    // Actualizamos la aceptacion de los documentos
                                    oDocumentoDC.ActualizaFechaAceptacion(oCabecera.TipoDocto, oCabecera.Correlativo.ToString(), oCabecera.FechaAceptacion, oDocumentoA.Origen_Glosa, out Msg);

                                    // Actualizamos los valores del detalle, Cantidad Asignada y Monto Asignado a uno.
                                    // Solo Cuando el documento es de tipo Simple.
                                    if (dtTipoDocto.Rows[0]["DETALLESIMPLE"].ToString() == "S")
                                        oDocumentoDC.UpdateMontoAsignadoCantAsignada(oCabecera.TipoDocto, oCabecera.Correlativo.ToString(), oCabecera.ListDetalle[0].MontoAsignado, 1, out Msg);

                                    // Actualizamos los folios de los documentos con foleacion propia
                                    if (dtTipoDocto.Rows[0]["FOLIOCLASE"].ToString() != "")
                                    {
                                        // A CLASE containing "(C)" or "(V)" is reduced to that
                                        // single letter. Any other value is passed on unchanged.
                                        string sClase = dtTipoDocto.Rows[0]["CLASE"].ToString();
                                        if (sClase.ToUpper().Contains("(C)")) sClase = "C";
                                        if (sClase.ToUpper().Contains("(V)")) sClase = "V";

                                        // The period is the year followed by the two-digit month
                                        // of the new document's date, for example month 3 becomes
                                        // "03".
                                        string sPeriodo = (oCabecera.Fecha.Year.ToString()) + (oCabecera.Fecha.Month).ToString("D2");
                                        oDocumentoDC.UpdateCorrelativoFoleacion(oCabecera.TipoDocto, oCabecera.Correlativo.ToString(), dtTipoDocto.Rows[0]["SISTEMA"].ToString(), sClase, sPeriodo, out Msg);
                                    }
                                }
                                // The invoice header and the integrator's output are added to
                                // MsgProceso whether integration succeeded or not.
                                MsgProcesoLocal = "TipoDTE: " + oDrDet["TIPODTE"] + ", Folio: " + oDrDet["FOLIO"] + ", Rut :" + oDrDet["RUT"] + Environment.NewLine + MsgProcesoLocal + Environment.NewLine;

                                MsgProceso += MsgProcesoLocal + Environment.NewLine;
                            }
                        }
                    }
                }
                
                // Reaching here means every checked order was walked. Skipped invoices are
                // reported only through MsgProceso.
                return true;
            }
            catch (Exception ex)
            {
                // Any exception, including failed inserts, missing configuration and conversion
                // errors, ends the run here. The message is handed back through Msg.
                Msg = ex.Message;
            }
            // The method returns true when the run completes and false otherwise. Results and
            // errors are reported through MsgProceso and Msg.
            return false;
        }

        /// <summary>
        /// Builds a document from a single data row instead of stored records: header from the row,
        /// lines from the products tied to the row's Rut, then payments. Errors are caught and
        /// returned in Msg together with the partly filled document.
        /// </summary>
        private Documento ArmaObjDocumentoServicio(String TipoDocto, String Correlativo, DataRow oDr, out String Msg, string sProdAfecto = "", string sProdExento = "")
        {
            Documento oDocumento = new Documento();
            Msg = "";
            try
            {
                DataTable dtTipoDocto, dtProductos;
                DocumentoDC oDocumentoDC = new DocumentoDC(sConn, sEmpresa);

                // The type configuration drives both the header and the line building. Its
                // TipoDoctoDTE decides the fallback product below.
                dtTipoDocto = oDocumentoDC.SelectTipoDocumento(TipoDocto, out Msg);
                
                oDocumento = ArmaObjEncabezadoServicio(oDr, dtTipoDocto, out Msg);
                if (Msg != "") throw new Exception(Msg);

                dtProductos = oDocumentoDC.SelectProductoServicio(oDr["Rut"].ToString(), out Msg);

                // With no product for the Rut, a DTE type starting with "034" uses the Exento
                // product and any other type uses the Afecto product. A missing fallback throws.
                if (dtProductos.Rows.Count == 0)
                {
                    if (dtTipoDocto.Rows[0]["TipoDoctoDTE"].ToString().StartsWith("034"))
                    {
                        dtProductos = oDocumentoDC.SelectProductoServicio("(EXENTO)", out Msg);
                        if (dtProductos.Rows.Count == 0) throw new Exception("No existe el producto configurado para asignar detalle Exento");
                    }
                    else
                    {
                        dtProductos = oDocumentoDC.SelectProductoServicio("(AFECTO)", out Msg);
                        if (dtProductos.Rows.Count == 0) throw new Exception("No existe el producto configurado para asignar detalle Afecto");
                    }

                }

                oDocumento.ListDetalle = ArmaObjDetalleServicio(oDr, dtTipoDocto, dtProductos, out Msg, sProdAfecto, sProdExento);
                
                
                if (Msg != "") throw new Exception(Msg);

                
                if (Msg != "") throw new Exception(Msg);

                // Buscamos los Pagos
                oDocumento.ListPago = ArmaObjPagosServicios(oDr, out Msg);
                // Payments are built last, so a payment error still returns the header and lines
                // already filled in.
                if (Msg != "") throw new Exception(Msg);
                
            }
            catch (Exception ex)
            {
                // Every failure in this method is caught here and becomes Msg. The caller must
                // check Msg, because the returned object is not null.
                Msg = ex.Message;
            }
            return oDocumento;
        }

        /// <summary>
        /// Loads a stored document by type and correlative: header, then lines, then payments, each
        /// built from its own query. The product arguments are not passed on to the line builder,
        /// which gets empty strings.
        /// </summary>
        private Documento ArmaObjDocumento(String TipoDocto, String Correlativo, out String Msg, string sProdAfecto = "", string sProdExento = "")
        {
            Documento oDocumento = new Documento();
            Msg = "";
            try
            {
                DataTable dtDocumento, dtTipoDocto;
                DocumentoDC oDocumentoDC = new DocumentoDC(sConn, sEmpresa);

                // The header is built from the document row and the type configuration. A builder
                // message throws, and the lines and payments stay unloaded.
                dtDocumento = oDocumentoDC.SelectEncabezadoDocto(TipoDocto, Correlativo, out Msg);

                dtTipoDocto = oDocumentoDC.SelectTipoDocumento(TipoDocto, out Msg);

                oDocumento = ArmaObjEncabezado(dtDocumento, dtTipoDocto, out Msg);
                if (Msg != "") throw new Exception(Msg);

                // Buscamos el Detalle
                dtDocumento = oDocumentoDC.SelectDetalleDocto(TipoDocto, Correlativo, out Msg);

                // Lines use the same type configuration as the header. The caller later matches
                // them by their Linea number.
                oDocumento.ListDetalle = ArmaObjDetalle(dtDocumento, dtTipoDocto, out Msg, "", "");
                if (Msg != "") throw new Exception(Msg);

                // Buscamos los Pagos
                dtDocumento = oDocumentoDC.SelectPagosDocto(TipoDocto, Correlativo, out Msg);
                if (Msg != "") throw new Exception(Msg);

                // The payment query's message is checked before the payments are built, so a
                // failed query leaves ListPago as it was.
                oDocumento.ListPago = ArmaObjPagos(dtDocumento, out Msg);
                if (Msg != "") throw new Exception(Msg);
                
            }
            catch (Exception ex)
            {
                // Errors are returned in Msg with a partly built document. GeneraFacturaxOrden
                // checks Msg only after its second call.
                Msg = ex.Message;
            }
            return oDocumento;
        }
    }
}
