/*
 * Turns each ticked purchase-invoice header into one new document built from the stored documents
 * ticked in its detail rows. Rows of the "Encabezado" table are matched to rows of the "Detalle"
 * table by Folio, and each matched row names a stored document that ArmaObjDocumento loads. The
 * loaded documents are checked for prior processing, validity, assigned quantities, account and
 * cost centre. Their lines and payments are then moved onto a single new header of type
 * NUEVOTIPODOCTO, stored through DocumentoDC and passed to IntegradorDoctos. The outcome for each
 * header is appended to a text log and the loop moves on, except where an exception ends the whole
 * run.
 */
using System;
using System.Linq;
using System.Text;
using System.Security;
using System.Data;
using ralvoTec;
using ComercialBC;
using ComercialDC;
using System.Collections.Generic;
using ComunesBC;
using static ralvoTec.ComercialObj;

namespace ComercialBC
{
    public partial class DocumentoBC
    {
        /// <summary>
        /// Expects oDsFacturas to hold "Encabezado" and "Detalle" tables with a Check column, and
        /// uses the class's sConn, sEmpresa and sUsuario. MsgProceso collects a readable log per
        /// header, and Msg holds the last helper message or the exception text. The return value is
        /// false on every path, so callers must read MsgProceso and Msg to learn what happened.
        /// </summary>
        public bool GeneraFacturasConDetalle
            (DataSet oDsFacturas, 
             string RutaComercial,
             out string MsgProceso, 
             out string Msg)
        {
            DataTable dt;
            DataTable dt1;
            bool bValid;
            DocumentoDC oDoc;
            Gen_TabCodBC oGenTabCodBC;
            DataRow[] oRows;

            Documento oDocumento;
            Documento_P oDocumentoP;

            StringBuilder sbMensajes;
            Documento_V oDocumentoV;
            List<Documento_V> ListDocumentoV;
            List<Documento> ListDocumentos;

            string sProveedor = ""; 
            string sCentroCosto = "";
            string sTipoPago = "";
            string sClase ="";
            string sMonedaXDefecto = "";
            string sMonedaDocto = "";
            // Sum of Total over the documents linked to the current header. It becomes the single
            // payment amount when more than one document is merged.
            double dTotalPago = 0;
            bool bHaySaldo = true;
            // Set when the header's target has already been processed, so that header is skipped.
            // It is cleared when it is acted on.
            bool bDocProcesado = false;

            string sCorrelativoSistema;
            string sNroDocumento;
            int iCorrelativo=0;
            // Next line number for moved detail lines. It restarts at 1 for each header, so the
            // new document's lines are numbered continuously across all its source documents.
            int iLiniea = 1;
            bool bMismoTipoPago = true;
            bool bEmitido = false;
            string sMsgExec = "";
            // Position of the payment instalment being built. The first instalment uses the term
            // in days and later ones use multiples of the frequency.
            int iCantDias = 1;
            int iFrecuencia;
            int iDiasPlazo;
            double dDiferenciaParidad;
            double dDiferencia;
            int iDecimales;
            double dDiferenciaAjuste;

            double dSubTotalAcum = 0 ;
            double dSubTotalRecalc = 0;
            double dSubTotalIngresoAcum = 0;
            double dTotalBimonedaAcum = 0;
            double dTotalIngresoAcum = 0;
            // Sum of Neto over the linked documents. Every subtotal and net field of the new
            // header is set to this value.
            double dNetoRecalc = 0;
            double dNetoBimonedaAcum = 0;
            double dNetoIngresoAcum = 0;
            // Raised when a linked document is no longer valid, has assigned quantities or has
            // non-valid lines. It is cleared just before skipping to the next header.
            bool bDeclaraDocManual=false;


          

            Msg= "";
            MsgProceso = "";

            try
            {
                sbMensajes = new StringBuilder();
                // Both helpers share the class's connection string and company code.
                oDoc = new DocumentoDC(sConn, sEmpresa);
                oGenTabCodBC = new Gen_TabCodBC(sConn, sEmpresa);

                //Verificar si hay filas marcadas
                if (oDsFacturas.Tables["Encabezado"].Select("check = 'True'").Count() <= 0 )
                {
                    // Returns before any lookup or write when no header row is ticked.
                    MsgProceso = "    - No se han seleccionado filas a integrar" 
                                  + Environment.NewLine + Environment.NewLine;
                    return false;
                }

                //Buscar Moneda Base
                oGenTabCodBC.BuscaMoneda(out sMonedaXDefecto, out iDecimales, out dDiferenciaAjuste, out dDiferenciaParidad, out Msg);

                //Recorre Cabeceras
                 foreach (DataRow oWkRow in oDsFacturas.Tables["Encabezado"].Select("Check = 'True'"))
                 {
                    // The document list, message buffer, totals and counters are reset per header
                    // so that values from the previous header do not carry over.
                    ListDocumentos = new List<Documento>();

                    sbMensajes = new StringBuilder();
                    iLiniea = 1;
                    dTotalPago = 0;
                    bHaySaldo = true;

                    dSubTotalAcum =0;
                    dSubTotalRecalc = 0;
                    dSubTotalIngresoAcum =0;
                    dTotalBimonedaAcum =0;
                    dTotalIngresoAcum =0;
                    dNetoRecalc =0;
                    dNetoBimonedaAcum =0;
                    dNetoIngresoAcum = 0;
                    
                    iCantDias = 1;
                    
                    // Selects the ticked detail rows whose Folio equals this header's. The Folio
                    // value is pasted between single quotes into the filter expression.
                    oRows=oDsFacturas.Tables["Detalle"].Select("Check = 'True' AND Folio = '"
                                              +  oWkRow["Folio"] + "'");
                    // When there is no ticked detail row, the else branch logs the header and
                    // moves to the next one.
                    if (oRows.Count() > 0)
                    {
                                                 
                        //Trae los documentos a integrar
                        foreach (DataRow oWkRow1 in oRows)
                        {
                            // Asks whether the header's own target (new type, DTE type, RUT and
                            // folio, with the literal "TOTAL") was already processed. The query
                            // uses only header values, so a true answer stops the loop at the
                            // first detail row.
                            bValid = oDoc.SelectDocumentoProcesado(oWkRow["NUEVOTIPODOCTO"].ToString(),
                                                                   oWkRow["TIPODTE"].ToString(),
                                                                   oWkRow["RUT"].ToString(),
                                                                   oWkRow["FOLIO"].ToString(),
                                                                   "TOTAL",
                                                                   out Msg);
                            if (bValid)
                            {
                                sbMensajes = new StringBuilder();
                                sbMensajes.Append("TipoDTE: " + oWkRow["TIPODTE"] 
                                                 + ", Folio: " + oWkRow["FOLIO"] 
                                                 + ", Rut :" + oWkRow["RUT"] + Environment.NewLine);
                                sbMensajes.Append("   - " + Msg + Environment.NewLine);
                                sbMensajes.Append("  - No se puede saldar la factura");

                                MsgProceso = MsgProceso  
                                                  + sbMensajes.ToString()
                                                  + Environment.NewLine;
                                // The header is not skipped at once; the validity checks below
                                // still run on the documents loaded so far.
                                bDocProcesado = true;
                                break;
                            }

                            // Loads the full stored document named by the detail row's
                            // TipoDocumento and Correlativo. A non-empty Msg is raised as an
                            // exception, which the catch below turns into the end of the run.
                            oDocumento = ArmaObjDocumento(oWkRow1["TipoDocumento"].ToString()
                                                        , oWkRow1["Correlativo"].ToString(), out Msg, "", "");
                            if (Msg !="") throw new Exception(Msg);

                            ListDocumentos.Add(oDocumento);
                        }

                        foreach (Documento otmpDocumento in ListDocumentos)
                        {
                            // Only documents with Vigencia "S" can be merged. The first one that
                            // fails logs the cause and stops the checks for this header.
                            if (otmpDocumento.Vigencia != "S")
                            {
                                MsgProceso += "    - Tipo Docto: " + otmpDocumento.TipoDocto  
                                                  + ", CtaCte: " + (otmpDocumento.Proveedor !="" ? otmpDocumento.Proveedor
                                                                  : otmpDocumento.CtaCte)
                                                  + ", Numero: " + otmpDocumento.Numero 
                                                  + " Correlativo" + Environment.NewLine ;
                                MsgProceso += "         Ya no esta vigente" + Environment.NewLine; 
                                MsgProceso += "    - Se cancela integración";
                                bDeclaraDocManual = true;
                                break;
                            }

                            // A break inside this loop leaves only the line loop. The flag test
                            // after it then leaves the document loop as well.
                            foreach (Documento_D otmpDetalle in otmpDocumento.ListDetalle)
                            {
                                // A line that already has quantities assigned blocks the merge.
                                if (otmpDetalle.CantidadAsignada > 0)
                                {
                                    MsgProceso += "    - Tipo Docto: " + otmpDocumento.TipoDocto
                                                      + ", CtaCte: " + (otmpDocumento.Proveedor != "" ? otmpDocumento.Proveedor
                                                                      : otmpDocumento.CtaCte)
                                                      + ", Numero: " + otmpDocumento.Numero
                                                      + " Correlativo" + Environment.NewLine ;
                                    MsgProceso += "         Posee cantidades asignadas" + Environment.NewLine;
                                    MsgProceso += "    - Se cancela integración";
                                    bDeclaraDocManual = true;
                                    break;
                                }

                                if (otmpDetalle.Vigente != "S")
                                {
                                    MsgProceso += "    - Tipo Docto: " + otmpDocumento.TipoDocto
                                                      + ", CtaCte: " + (otmpDocumento.Proveedor != "" ? otmpDocumento.Proveedor
                                                                      : otmpDocumento.CtaCte)
                                                      + ", Numero: " + otmpDocumento.Numero
                                                      + " Correlativo" + Environment.NewLine;
                                    MsgProceso += "         Posee detalles no vigentes" + Environment.NewLine;
                                    MsgProceso += "    - Se cancela integración";
                                    bDeclaraDocManual = true;
                                    break;
                                }

                            }

                            if (bDeclaraDocManual)
                            {
                                break;
                            }
                        }

                        // Either flag makes this header skip integration, and each flag is cleared
                        // when it is acted on.
                        if (bDeclaraDocManual)
                        {
                            bDeclaraDocManual = false;
                            continue;
                        }

                        if (bDocProcesado)
                        {
                            bDocProcesado = false;
                            continue;
                        }


                        // The first linked document fixes the account, cost centre and currency.
                        // The other documents are compared against these values, and the new
                        // document and its payments inherit them.
                        sProveedor= ListDocumentos[0].Proveedor;
                        sCentroCosto = ListDocumentos[0].CentroCosto;
                        sMonedaDocto = ListDocumentos[0].Moneda;

                        //Recorre Documetnos 
                        foreach (Documento otmpDocumento in ListDocumentos)
                        {
                            // Running totals over the linked documents. For example, nets of 100
                            // and 250 give a dNetoRecalc of 350, which becomes the new header's
                            // amount.
                            dSubTotalAcum = dSubTotalAcum + otmpDocumento.SubTotal;
                            dSubTotalRecalc = dSubTotalRecalc + otmpDocumento.SubTotal;
                            dSubTotalIngresoAcum = dSubTotalIngresoAcum + otmpDocumento.SubTotalIngreso;
                            dTotalBimonedaAcum = dTotalBimonedaAcum + otmpDocumento.TotalBimoneda;
                            dTotalIngresoAcum = dTotalIngresoAcum + otmpDocumento.TotalIngreso;
                            dNetoRecalc = dNetoRecalc + otmpDocumento.Neto;
                            dNetoBimonedaAcum = dNetoBimonedaAcum + otmpDocumento.NetoBimoneda;
                            dNetoIngresoAcum = dNetoIngresoAcum + otmpDocumento.NetoIngreso;
                         
                            // A mismatch does not stop the loop. It adds a message, and a
                            // non-empty sbMensajes later blocks integration for this header. The
                            // document identity is written only before the first message.
                            if (sProveedor != otmpDocumento.Proveedor)
                            { 
                                if (sbMensajes.ToString() == "")
                                {
                                    sbMensajes.AppendLine("  TipoDocto: " + otmpDocumento.TipoDocto
                                                       + ", Correlativo: " + otmpDocumento.Correlativo);
                                    sbMensajes.AppendLine("    - Las cuentas corrientes de los documentos asociados no coinciden");

                                }
                                else
                                    sbMensajes.AppendLine("    - Las cuentas corrientes de los documentos asociados no coinciden");
                                   
                            }

                            if (sCentroCosto != otmpDocumento.CentroCosto)
                            {
                                if (sbMensajes.ToString() == "")
                                {
                                    sbMensajes.AppendLine("  TipoDocto: " + otmpDocumento.TipoDocto
                                                       + ", Correlativo: " + otmpDocumento.Correlativo);
                                    sbMensajes.AppendLine("    - Los centros de costos de los documentos asociados no coinciden");

                                }
                                else
                                    sbMensajes.AppendLine("    - Los centros de costos de los documentos asociados no coinciden");
                            }

                            // Adds each linked document's Total to the payment amount.
                            dTotalPago = dTotalPago + otmpDocumento.Total;

                        }

                    }
                    else
                    {
                        // Logs the header's DTE type, folio and RUT with the reason, then skips
                        // integration.
                        MsgProceso = MsgProceso + "TipoDTE: " + oWkRow["TIPODTE"] 
                                                 + ", Folio: " + oWkRow["FOLIO"] 
                                                 + ", Rut :" + oWkRow["RUT"] + Environment.NewLine ;
                        MsgProceso = MsgProceso + "    - No se han seleccionado documentos para relacionar." + Environment.NewLine;
                        continue;
                    }

                    // Any account or cost-centre mismatch gathered above is logged under the
                    // header and clears bHaySaldo, so nothing is written for this header.
                    if (sbMensajes.ToString() != "")
                    {
                        MsgProceso = MsgProceso
                                          + "TipoDTE: " + oWkRow["TIPODTE"]
                                          + ", Folio: " + oWkRow["FOLIO"]
                                          + ", Rut :" + oWkRow["RUT"] + Environment.NewLine;
                        if (sbMensajes.ToString() != "")
                            MsgProceso = MsgProceso + sbMensajes.ToString() + Environment.NewLine;

                        bHaySaldo = false;
                    }

                    if(bHaySaldo)
                    {  
                        #region "Integracion de dctos"
  
                        //Trae nuevo correlativo
                        iCorrelativo = BuscaNuevoCorrelativo(oWkRow[9].ToString(), out sNroDocumento,
                                                             sProveedor, oWkRow[2].ToString(), out Msg);
                        // If no new correlativo and document number can be obtained, the header is
                        // logged and skipped before anything is stored.
                        if (Msg != "")
                        {
                            MsgProceso = MsgProceso + "TipoDTE: " + oWkRow["TIPODTE"] + ", Folio: " + oWkRow["FOLIO"] + ", Rut :" + oWkRow["RUT"] + Environment.NewLine;
                            MsgProceso = MsgProceso + "    - " + Msg + Environment.NewLine;
                            continue;
                        }

                        //Insertar cabecera
                        oDocumento = ArmaObjDocumento(ListDocumentos[0].TipoDocto,  ListDocumentos[0].Correlativo.ToString(), out Msg, "", "");

                        // The new document starts as the first linked document loaded again from
                        // storage. It then takes the target type, the new correlativo and the new
                        // number.
                        string sTipoDoctoNC = oWkRow["NUEVOTIPODOCTO"].ToString();
                        // Only the first row of the type definition is read. It supplies ZONA,
                        // FACTORMONTO, SISTEMA, FOLIOCLASE and CLASE for the steps below.
                        dt = oDoc.ExistTipoDocto(sTipoDoctoNC, this.sUsuario, out Msg);
                        oDocumento.TipoDocto = oWkRow["NUEVOTIPODOCTO"].ToString();
                        oDocumento.Correlativo = iCorrelativo;
                        oDocumento.Numero = sNroDocumento;
                        // The account is set from the provider, and the next line assigns the same
                        // value back.
                        oDocumento.CtaCte = oDocumento.Proveedor;
                        oDocumento.Proveedor = oDocumento.CtaCte;
                        // The zone is cleared unless the target type is marked "S" for zones.
                        if (dt.Rows[0]["ZONA"].ToString()!= "S") 
                            oDocumento.Zona ="";
                        oDocumento.FactorMonto = Convert.ToInt32(dt.Rows[0]["FACTORMONTO"].ToString());
                        oDocumento.PorcentajeAsignado    = 0;
                        oDocumento.Vigencia  = "S";
                        oDocumento.Emitido   = "N";
                        oDocumento.Clasificacion = oWkRow["CLASIFICACION"].ToString();
                        // The date is parsed from column 5 of the header row. The modification
                        // date follows it, while the user-modification stamp is the current time.
                        oDocumento.Fecha = Convert.ToDateTime(oWkRow[5].ToString());
                        oDocumento.FechaModif  = oDocumento.Fecha;
                        oDocumento.FechaUModif = DateTime.Now;
                        oDocumento.Comentario1 = oWkRow["COMENTARIO1"].ToString();
                        oDocumento.Comentario2 = oWkRow["COMENTARIO2"].ToString();
                        oDocumento.Comentario3 = oWkRow["COMENTARIO3"].ToString();
                        oDocumento.Comentario4 = oWkRow["COMENTARIO4"].ToString();
                        // The origin text records header columns 1 to 3, labelled as DTE, folio
                        // and RUT.
                        oDocumento.Origen_Glosa =  "DTE: " + oWkRow[1].ToString()
                                                       + ", Folio: " + oWkRow[2].ToString()
                                                       + ", RUT: " + oWkRow[3].ToString();
                        oDocumento.Origen = "IMPORTACION COMPRAS";
                        oDocumento.FechaAceptacion = oWkRow["FECHAACEPTACION"].ToString();
                        // The header currency drives the line handling below. It is then replaced
                        // by the base currency just before the document is stored.
                        oDocumento.Moneda = oWkRow["MONEDA"].ToString();
                        oDocumento.Paridad = Convert.ToDouble(oWkRow["PARIDAD"].ToString());

                        // Total is left at 0. Every subtotal, bimoneda, income and net figure is
                        // set to the summed net of the linked documents.
                        oDocumento.Total = 0;
                        oDocumento.SubTotal = dNetoRecalc;
                        oDocumento.SubtotalBimoneda  = dNetoRecalc;
                        oDocumento.SubTotalIngreso   =  dNetoRecalc;
                        oDocumento.TotalBimoneda    =   dNetoRecalc;
                        oDocumento.TotalIngreso   = dNetoRecalc;
                        oDocumento.SubtotalBimoneda = dNetoRecalc;
                        oDocumento.Neto = dNetoRecalc;
                        oDocumento.NetoBimoneda = dNetoRecalc;
                        oDocumento.NetoIngreso = dNetoRecalc;

                        // The fresh line list is filled with the linked documents' own line
                        // objects. These objects are changed in place, not copied.
                        oDocumento.ListDetalle = new List<Documento_D>();

                        //Recorre documentos para sacar detalles
                        foreach (Documento otmpDocumento in ListDocumentos)
                        {
                            //Detalle
                            foreach (Documento_D otmpDocumentoD in otmpDocumento.ListDetalle)
                            {
                                // The old type, correlativo and sequence are kept as origin
                                // references before the line is pointed at the new document.
                                otmpDocumentoD.TipoDoctoOrigen = otmpDocumentoD.TipoDocto;
                                otmpDocumentoD.CorrelativoOrigen = otmpDocumentoD.Correlativo;
                                otmpDocumentoD.SecuenciaOrigen = otmpDocumentoD.Secuencia;

                                otmpDocumentoD.TipoDocto = sTipoDoctoNC;
                                otmpDocumentoD.Correlativo = iCorrelativo;
                                otmpDocumentoD.Secuencia = iLiniea;
                                otmpDocumentoD.Linea = iLiniea;
                                otmpDocumentoD.CantidadAsignada = 0;
                                otmpDocumentoD.MontoAsignado = 0;
                                otmpDocumentoD.Vigente = "S";
                                iLiniea = iLiniea + 1;

                                // When the header currency differs from the base currency, the
                                // income fields take the document-currency values. The price is
                                // rounded to the base currency's decimals.
                                if (oDocumento.Moneda != sMonedaXDefecto)
                                {  
                                    otmpDocumentoD.PrecioIngreso = Math.Round(otmpDocumentoD.Precio, iDecimales);
                                    otmpDocumentoD.SubTotalIngreso = otmpDocumentoD.SubTotal;
                                    otmpDocumentoD.TotalIngreso = otmpDocumentoD.Total;
                                    otmpDocumentoD.NetoIngreso = otmpDocumentoD.Neto;
                                    otmpDocumentoD.ImpuestoIngreso = otmpDocumentoD.Impuesto;

                                }

                                oDocumento.ListDetalle.Add(otmpDocumentoD);
                            }

                            // Records the first payment code seen and whether any later code
                            // differs.
                            foreach (Documento_P otmpDocumentoP in otmpDocumento.ListPago)
                            {
                                if (sTipoPago == "")
                                    sTipoPago = otmpDocumentoP.CodigoPago;
                                else
                                {
                                    if (sTipoPago != otmpDocumentoP.CodigoPago)
                                        bMismoTipoPago = false;
                                }
                            }

                        }

                        //Arma Pagos
                        dt1 = oGenTabCodBC.TipoPago((ListDocumentos.Count > 1 ? oWkRow["TIPOPAGO"].ToString() : oDocumento.ListPago[0].CodigoPago), 
                                                           dt.Rows[0]["SISTEMA"].ToString(), out Msg);
                        // The payment type looked up above is the header's TIPOPAGO when several
                        // documents are merged; otherwise it is the first payment of the single
                        // linked document. VALOR1 gives the frequency and VALOR4 the term in days.
                        iFrecuencia = Convert.ToInt32(dt1.Rows[0]["VALOR1"]);
                        iDiasPlazo = Convert.ToInt32(dt1.Rows[0]["VALOR4"]);
                        iCantDias = 1;

                        // Payments are rebuilt on a new list, so the loaded document's payment
                        // list is not carried over directly.
                        oDocumento.ListPago = new List<Documento_P>();

                        oDocumentoP = new Documento_P();

                        // Several merged documents yield one payment line. Since iCantDias is 1,
                        // it falls due iDiasPlazo days after the document date and carries
                        // dTotalPago at paridad 1.
                        if (ListDocumentos.Count > 1)
                        {
                            oDocumentoP.Empresa = sEmpresa;
                            oDocumentoP.TipoDocto = oDocumento.TipoDocto;
                            oDocumentoP.Correlativo = oDocumento.Correlativo;
                            oDocumentoP.Linea = 1;
                            oDocumentoP.CodigoPago = oWkRow["TIPOPAGO"].ToString();
                            oDocumentoP.TipoPago = "S";
                            oDocumentoP.FechaVcto  = (iCantDias == 1 ? oDocumento.Fecha.AddDays(iDiasPlazo) : oDocumento.Fecha.AddDays(iFrecuencia * iCantDias));
                            oDocumentoP.FechaVctoDocto = oDocumentoP.FechaVcto;
                            oDocumentoP.MonedaPago = oDocumento.Moneda;
                            oDocumentoP.Monto = dTotalPago;
                            oDocumentoP.MontoPago = dTotalPago;
                            oDocumentoP.MontoIngreso = oDocumentoP.Monto;
                            oDocumentoP.ParidadPago = 1;
                            oDocumento.ListPago.Add(oDocumentoP);

                        }

                        // A single linked document keeps its own payment objects, each pointed at
                        // the new type, correlativo and number.
                        if (ListDocumentos.Count ==1)
                        {
                            foreach (Documento_P otmpDocumentoP in ListDocumentos[0].ListPago)
                            {
                                oDocumentoP = new Documento_P();
                                // The instance from the line above is replaced by the existing
                                // payment object, so the source payment itself is changed.
                                oDocumentoP = otmpDocumentoP;
                                oDocumentoP.TipoDocto = sTipoDoctoNC;
                                oDocumentoP.Correlativo = iCorrelativo;
                                oDocumentoP.TipoDoctoPago = sTipoDoctoNC;
                                oDocumentoP.NroDoctoPago = sNroDocumento;
                                oDocumentoP.MonedaPago = sMonedaDocto;
                                // The first payment falls due after iDiasPlazo days and the nth
                                // after iFrecuencia times n days. With a term of 30 and a
                                // frequency of 30 the due days are 30, 60 and 90; a frequency of
                                // 15 gives 30, 30 and 45.
                                oDocumentoP.FechaVcto  =  (iCantDias == 1 ? oDocumento.Fecha.AddDays(iDiasPlazo) : oDocumento.Fecha.AddDays(iFrecuencia * iCantDias));
                                // This reads the same object just assigned above, so it equals the
                                // new due date.
                                oDocumentoP.FechaVctoDocto = otmpDocumentoP.FechaVcto;
                                oDocumentoP.FechaVctoTarjeta = "";
                                oDocumentoP.MontoIngreso = oDocumentoP.Monto;
                                oDocumentoP.MontoPago = oDocumentoP.Monto;
                                // Overrides the document currency set a few lines up, so payments
                                // end in the base currency.
                                oDocumentoP.MonedaPago = sMonedaXDefecto;
                                oDocumentoP.ParidadPago = 1;
                                iCantDias = iCantDias + 1;  
                                oDocumento.ListPago.Add(oDocumentoP);  
                            }
                        }

                        //Insertar valores
                        oDocumento.Moneda = sMonedaXDefecto;
                        // Compares the summed net with the header's MONTOLINEAL exactly, so any
                        // difference yields one adjustment entry. For example, MONTOLINEAL 1000
                        // against 950 gives a Recargo of 50 with order 3 and factor 1, while 900
                        // gives a Descto of 100 with order 2 and factor -1.
                        if (oDocumento.SubTotal != Convert.ToDouble(oWkRow["MONTOLINEAL"].ToString()))
                        {
                            dDiferencia = Convert.ToDouble(oWkRow["MONTOLINEAL"].ToString()) - oDocumento.SubTotal;

                            ListDocumentoV = new List<Documento_V>();
                            oDocumentoV = new Documento_V();
                            oDocumentoV.Empresa = sEmpresa;
                            oDocumentoV.TipoDocto = sTipoDoctoNC;
                            oDocumentoV.Correlativo = iCorrelativo;
                            oDocumentoV.Nombre = (dDiferencia > 0 ? "Recargo" : "Descto");
                            oDocumentoV.Orden = (dDiferencia > 0 ? 3 : 2);
                            oDocumentoV.Factor = (dDiferencia > 0 ? 1 :-1);
                            oDocumentoV.Monto =  Math.Abs(dDiferencia);
                            oDocumentoV.MontoIngreso = Math.Abs(dDiferencia);
                            oDocumentoV.Ajuste = 0;
                            oDocumentoV.AjusteIngreso = 0;
                            oDocumentoV.Texto = "";
                            oDocumentoV.Porcentaje = 0;
                            oDocumentoV.MontoBimoneda = Math.Abs(dDiferencia);

                            // Appended to the values list already held by the document.
                            oDocumento.ListValores.Add(oDocumentoV);
                        }




                        // A storage failure raises an exception, which ends processing of any
                        // remaining headers.
                        if (!oDoc.InyectaDocumento(oDocumento, out Msg))
                           throw new Exception(Msg);

                        
                        // The acceptance date and folio sequence are updated only when
                        // IntegradorDoctos succeeds. Its execution message is logged either way.
                        if (IntegradorDoctos(oDocumento.TipoDocto, oDocumento.Correlativo.ToString(), oDocumento.Numero,
                                             oDocumento.CtaCte, RutaComercial, out sMsgExec, out Msg))
                        {
                            //Actualiza fecha de aceptacion comercial
                            oDoc.ActualizaFechaAceptacion(oDocumento.TipoDocto, oDocumento.Correlativo.ToString(), oDocumento.FechaAceptacion, oDocumento.Origen_Glosa, out Msg);

                            //Actualiza secuencia de foleacion
                            if (dt.Rows[0]["FOLIOCLASE"].ToString() != "")
                            {
                                // CLASE is reduced to C or V when it contains "(C)" or "(V)". If
                                // both appear, V wins because it is tested last.
                                sCorrelativoSistema = dt.Rows[0]["CLASE"].ToString();
                                //Arreglo par integrar doctos sin clase (de VendedorSQL)
                                if (sCorrelativoSistema.ToUpper().Contains("(C)")) { sCorrelativoSistema = "C"; }
                                if (sCorrelativoSistema.ToUpper().Contains("(V)")) { sCorrelativoSistema = "V"; }
                                // The period key is the year followed by a two-digit month, so
                                // month 3 contributes "03".
                                sClase = oDocumento.Fecha.Year + oDocumento.Fecha.Month.ToString("D2");

                                // The result goes only into Msg and is not checked here.
                                oDoc.UpdateCorrelativoFoleacion(oDocumento.TipoDocto, oDocumento.Correlativo.ToString(),
                                                                dt.Rows[0]["SISTEMA"].ToString(), sCorrelativoSistema,
                                                                sClase, out Msg);
                            }


                        }

                        // The log entry for an integrated header shows its DTE, folio and RUT
                        // followed by the integrator's execution message.
                        sbMensajes = new StringBuilder();
                        sbMensajes.Append("TipoDTE: " + oWkRow["TIPODTE"]
                                         + ", Folio: " + oWkRow["FOLIO"]
                                         + ", Rut :" + oWkRow["RUT"]+ Environment.NewLine);
                        sbMensajes.Append(sMsgExec + Environment.NewLine);

                        MsgProceso = MsgProceso 
                                          + sbMensajes.ToString()
                                          + Environment.NewLine;

                       
                        #endregion
                    }

                }

            }
            catch (Exception ex)
            {
                // Any exception ends the loop over headers. Documents already stored stay stored,
                // MsgProceso keeps their log, and Msg receives the exception text.
                Msg = ex.Message;
            }


            // Still false here, because bEmitido is never set to true.
            return bEmitido;         
        }
    }
}
