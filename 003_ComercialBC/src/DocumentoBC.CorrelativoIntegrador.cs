/*
 * Assigns a number to a new commercial document and hands the document to an external integration
 * program. BuscaNuevoCorrelativo reads the document type's settings and a new correlative from the
 * database. It then builds a zero-padded number, taken from the supplier's folio for third-party
 * documents or from the correlative otherwise. IntegradorDoctos runs the program at RutaComercial
 * for a given number, waits for it to finish and reads the result row the program records. Both
 * methods catch every exception and report it through Msg instead of throwing.
 */
using System;
using System.Data.SqlClient;
using System.Data;

namespace ComercialBC
{
    public partial class DocumentoBC
    {
        private int BuscaNuevoCorrelativo(string TipoDocto, out string Numero, string Proveedor, string Folio, out string Msg)
        {
            int Correlativo = 0;
            int largoNumero = 0;
            bool flagGraba = false;
            Numero = "";
            Msg = "";

            try
            {
                ComercialDC.DocumentoDC objDoctos = new ComercialDC.DocumentoDC(sConn, sEmpresa);
                System.Data.DataTable dtDoctos = objDoctos.SelectTipoDocumento(TipoDocto, out Msg);

                // With no type settings row, nothing is built: the method returns 0 and Numero
                // stays empty.
                if (dtDoctos.Rows.Count > 0)
                {
                    Correlativo = objDoctos.SelectNewCorrelativo(TipoDocto, out Msg);
                    if (Correlativo <= 0)
                        throw new Exception("No se ha podido identificar el correlativo para el documento: " + TipoDocto);
                    // A value of "N" means the number comes from the given Folio, not from the
                    // correlative, and must be unique per supplier.
                    if (dtDoctos.Rows[0]["DOCTOPROPIO"].ToString() == "N")
                    {
                        Numero = Folio;
                        string numeroFolio;
                        if (Convert.ToInt32(dtDoctos.Rows[0]["LARGOSERIE"]) > 0)
                        {
                            // The series prefix takes part of the total length. For example,
                            // LARGONUMERO 10, LARGOSERIE 3, SERIEDOCTO "001" and folio "45" give 7
                            // digits and "0010000045".
                            largoNumero = Convert.ToInt32(dtDoctos.Rows[0]["LARGONUMERO"]) - Convert.ToInt32(dtDoctos.Rows[0]["LARGOSERIE"]);
                            // A folio that is not an integer makes Convert.ToInt64 throw, which
                            // ends in the catch with an empty Numero.
                            numeroFolio = dtDoctos.Rows[0]["SERIEDOCTO"].ToString() + Convert.ToInt64(Numero).ToString("D" + largoNumero.ToString());
                        }
                        else
                        {
                            largoNumero = Convert.ToInt32(dtDoctos.Rows[0]["LARGONUMERO"]);
                            numeroFolio = Convert.ToInt64(Numero).ToString("D" + largoNumero.ToString());
                        }
                        //Busca que el número no exite en la tabla documentos.
                        flagGraba = objDoctos.SelectExisteDocto(TipoDocto, "", Proveedor, out Msg, numeroFolio);
                        // The number is only accepted when no document with this type, supplier
                        // and number exists yet.
                        if (!flagGraba)
                        {
                            Numero = numeroFolio;
                            flagGraba = true;
                        }
                        else
                            throw new Exception("La Factura con número: " + numeroFolio + ", Proveedor: " + Proveedor +
                                " ya existe en el sistema, no se puede integrar una factura con el mismo Folio");
                    }
                    else
                    {
                        if (Convert.ToInt32(dtDoctos.Rows[0]["LARGOSERIE"]) > 0)
                        {
                            //Crea el número del documento
                            largoNumero = Convert.ToInt32(dtDoctos.Rows[0]["LARGONUMERO"]) - Convert.ToInt32(dtDoctos.Rows[0]["LARGOSERIE"]);
                            Numero = dtDoctos.Rows[0]["SERIEDOCTO"].ToString() + Correlativo.ToString("D" + largoNumero.ToString());
                        }
                        else
                        {
                            // The padding width is the whole LARGONUMERO. For example, correlative
                            // 123 with LARGONUMERO 8 gives "00000123".
                            Numero = Correlativo.ToString("D" + dtDoctos.Rows[0]["LARGONUMERO"]);
                        }
                    }
                }          
            }
            catch (Exception e)
            {
                Numero = "";
                Msg = e.Message;
            }
            // The correlative is returned even after a caught error, so callers must also check
            // Numero or Msg.
            return Correlativo;
        }

        private bool IntegradorDoctos(string TipoDocto, string Correlativo, string Numero, string Ctacte, 
            string RutaComercial, out string MsgIntegrador, out string Msg)
        {
            bool flag = false;
            Msg = "";
            MsgIntegrador = "";

            try
            {
                //Proceso que Integra la solicitud
                System.Diagnostics.ProcessStartInfo Integra = new System.Diagnostics.ProcessStartInfo();
                Integra.UseShellExecute = false;
                // Settings are passed as one semicolon-separated KEY=VALUE string that identifies
                // the company, document type and number.
                Integra.Arguments = "MARCA=;EMPRESA=" + sEmpresa + ";TIPODOCTO=" + TipoDocto + ";NUMERO=" + Numero +
                    ";VISIBLE=FALSE;CUADRACP=TRUE;EMITIR=FALSE;TABLELOG=TRUE";
                Integra.CreateNoWindow = true;
                Integra.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                Integra.FileName = RutaComercial;
                System.Diagnostics.Process Proc = System.Diagnostics.Process.Start(Integra);
                Proc.WaitForInputIdle();
                // The program must finish before its result row can be read below.
                Proc.WaitForExit();

                ComercialDC.DocumentoDC objDoctos = new ComercialDC.DocumentoDC(sConn, sEmpresa);
                System.Data.DataTable dtValor = objDoctos.SelectIntegraDoctosBat(TipoDocto, Numero, Correlativo.ToString(), out Msg);
                // A missing result row is treated as a failure, since the program left no outcome.
                if (dtValor.Rows.Count == 0)
                    throw new Exception("No se grabó registro de integración para el documento");

                if (dtValor.Rows[0]["ERROR"].ToString() == "N")
                {
                    MsgIntegrador = "   - INTEGRADO: TIPODOCTO: " + TipoDocto + " Numero: " + Numero + " CtaCte: " + Ctacte;
                    flag = true;
                }
                else
                {
                    MsgIntegrador = "   - " + dtValor.Rows[0]["MENSAJE"].ToString();
                    // On a reported error, the generated records for this correlative and type are
                    // removed. The program's MENSAJE is kept for the caller.
                    objDoctos.DeleteDocumentos_Gen(Correlativo, TipoDocto, out Msg);
                }
            }
            catch (Exception e)
            {
                Msg = e.Message;
            }
            return flag;
        }
    }
}
