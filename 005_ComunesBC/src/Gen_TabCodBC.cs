/*
 * Wraps Gen_TabCodDC lookups for the connection string and company given at construction, and
 * turns any error into a message. Each method creates a new Gen_TabCodDC, calls one Select method
 * and catches every exception, copying its text into Msg. Callers treat a non-empty Msg, or a
 * false result from the bool methods, as failure. BuscaMoneda and GetPeriodosComercial also copy
 * the returned rows into out values and report an empty result as an error.
 */
using System;
using System.Collections.Generic;
using ComunesDC;
using System.Data;

namespace ComunesBC
{
    public class Gen_TabCodBC
    {
        /// <summary>
        /// Set once by the constructor and passed unchanged, together with sEmpresa, to every
        /// Gen_TabCodDC this class creates.
        /// </summary>
        private string sConn;
        private string sEmpresa;

        public Gen_TabCodBC(string strConn, string strEmpresa)
        {
            sConn = strConn;
            sEmpresa = strEmpresa;
        }

        public DataSet TipoDoctoFactura(out string Msg)
        {
            DataSet ds = new DataSet();
            Gen_TabCodDC GTD;
            Msg = "";

            try
            {
                GTD = new Gen_TabCodDC(sConn, sEmpresa);
                ds = GTD.SelectTipoDoctoFactura(out Msg);
                // Throwing sends the data-layer message through the catch, which stores the same
                // text. ds keeps whatever SelectTipoDoctoFactura had already returned.
                if (Msg != "")
                    throw new Exception(Msg);
            }
            catch (Exception e)
            {
                Msg = e.Message;
            }
            return ds;
        }

        public DataTable Rutexentos(out string Msg)
        {
            Gen_TabCodDC GTD;
            DataTable dt = new DataTable();
            Msg = "";

            try
            {
                dt = new DataTable();
                GTD = new Gen_TabCodDC(sConn, sEmpresa);
                // Msg is not checked here, so a message set by SelectRutexentos reaches the caller
                // directly, along with the returned table.
                dt = GTD.SelectRutexentos(out Msg);
            }
            catch (Exception e)
            {
                Msg = e.Message;
            }
            return dt;
        }

        public string ConfigAnalisis(string Analisis, out string Msg)
        {
            Gen_TabCodDC GTD;
            string Resp = "";
            Msg = "";
            try
            {
                GTD = new Gen_TabCodDC(sConn, sEmpresa);
                // On failure Resp keeps any value already returned, and Msg holds the error.
                Resp = GTD.SelectAnalisis(Analisis, out Msg);
                if (Msg != "")
                    throw new Exception(Msg);
            }
            catch (Exception e)
            {
                Msg = e.Message;
            }
            return Resp;
        }

        public DataTable TipoPago(string Pago, string TipoPago, out string Msg)
        {
            Gen_TabCodDC GTD;
            DataTable dt = new DataTable();
            Msg = "";

            try
            {
                GTD = new Gen_TabCodDC(sConn, sEmpresa);
                dt = GTD.SelectPagos(Pago, TipoPago, out Msg);
                if (Msg != "")
                    throw new Exception(Msg);
            }
            catch (Exception e)
            {
                Msg = e.Message;
            }
            return dt;
        }

        public bool BuscaMoneda(out string Moneda, out int CantDecimales, out double DiferenciaIngresoAjuste, out double DiferenciaIngresoParidad, out string Msg)
        {
            DataTable dt;
            Gen_TabCodDC GTD;
            bool Resp = false;
            // All out values get defaults before the try, so they are set even when the query
            // fails. A failure partway through the row can still leave earlier values, such as
            // Moneda, already filled in.
            Moneda = "";
            CantDecimales = 0;
            DiferenciaIngresoAjuste = 0.0;
            DiferenciaIngresoParidad = 0.0;
            Msg = "";

            try
            {
                GTD = new Gen_TabCodDC(sConn, sEmpresa);
                dt = GTD.SelectMoneda(out Msg);
                if (Msg != "")
                    throw new Exception(Msg);
                // Only the first row is read. An empty table is turned into an exception, so Resp
                // stays false and Msg carries the configuration hint.
                if (dt.Rows.Count > 0)
                {
                    Moneda = dt.Rows[0]["MONEDA"].ToString();
                    // A DBNull here makes Convert.ToInt32 throw, which the catch turns into Msg
                    // with Resp false.
                    CantDecimales = Convert.ToInt32(dt.Rows[0]["DECIMALES"]);
                    if (dt.Rows[0]["DIF.INGRESO.PARIDAD"].ToString() != "")
                        DiferenciaIngresoParidad = Convert.ToDouble(dt.Rows[0]["DIF.INGRESO.PARIDAD"]);
                    if (dt.Rows[0]["DIF.INGRESO.AJUSTE"].ToString() != "")
                        DiferenciaIngresoAjuste = Convert.ToDouble(dt.Rows[0]["DIF.INGRESO.AJUSTE"]);
                    Resp = true;
                }
                else
                {
                    throw new Exception("No se ha podido identificar la Moneda Local, por favor revisar la configuración del Mantenedor de Parámetros y vuelva a intentar");
                }
            }
            catch (Exception e)
            {
                Msg = e.Message;
            }
            return Resp;
        }

        public bool GetPeriodosComercial(bool bOrderByDesc, out List<string> listPeriodos, out string Msg)
        {
            DataTable dt;
            Gen_TabCodDC GTD;
            bool Resp = false;
            // Created before the try, so callers always receive a non-null list, which is empty on
            // failure.
            listPeriodos = new List<string>();
            Msg = "";

            try
            {
                GTD = new Gen_TabCodDC(sConn, sEmpresa);
                dt = GTD.SelectPeriodosComercial(bOrderByDesc, out Msg);

                if (Msg != "")
                    throw new Exception(Msg);

                // No rows is treated as an error, so Resp is true only when at least one period
                // was found.
                if (dt.Rows.Count > 0)
                {
                    for (int i = 0; i < dt.Rows.Count; i++)
                        listPeriodos.Add(dt.Rows[i][0].ToString());
                    Resp = true;
                }
                else
                    throw new Exception("No hay períodos abiertos en Comercial");
            }
            catch (Exception e)
            {
                Msg = e.Message;
            }

            return Resp;

        }

    }
}
