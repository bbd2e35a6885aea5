/*
 * Reads company-scoped configuration rows from the GEN_TABCOD code table and returns them as
 * DataTables, a DataSet or a single string. Each public method builds a SQL text with $NAME$
 * placeholders, fills them with quote-doubled values from EscapeSql, opens a connection through
 * the SQL helper (or a plain SqlConnection in SelectAnalisis), reads and closes it. The connection
 * string and company code come from the constructor and are shared by every query. Errors are not
 * thrown to the caller: the exception message goes to the out parameter Msg, which stays "" on
 * success, and whatever was read so far is returned.
 */
using System;
using System.Text;
using System.Data.SqlClient;
using System.Data;
using syneNia;

namespace ComunesDC
{
    /// <summary>
    /// Holds no open connection between calls, so its methods can be called in any order after
    /// construction.
    /// </summary>
    public class Gen_TabCodDC
    {
        /// <summary>
        /// Connection string passed to the SQL helper or to SqlConnection on every call.
        /// </summary>
        private string sConn;
        /// <summary>
        /// Company code that fills every $EMPRESA$ placeholder, so each query only sees this
        /// company's rows.
        /// </summary>
        private string sEmpresa;

        public Gen_TabCodDC(string strConn, string strEmpresa)
        {
            sConn = strConn;
            sEmpresa = strEmpresa;
        }

        /// <summary>
        /// Doubles each single quote so a value stays inside its quoted SQL literal, for example
        /// A'B becomes A''B; null is returned as null.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? value : value.Replace("'", "''");
        }

        /// <summary>
        /// Returns up to three tables, each named after the TIPO it reads, so callers look them up
        /// with ds.Tables["IMP.COM.FACTURA"] and so on. If a query fails, the DataSet still holds
        /// the tables added before it and Msg carries the error.
        /// </summary>
        public DataSet SelectTipoDoctoFactura(out string Msg)
        {
            SQL sq = new SQL();
            DataSet ds = new DataSet();
            DataTable dt;
            StringBuilder sbSelect;
            Boolean bConn = false;
            Msg = "";
            try
            {
                sbSelect = new StringBuilder();
                // COALESCE makes a NULL TEXTO5 come back as 0.
                sbSelect.AppendLine("SELECT CODIGO, DESCRIPCION, TEXTO, TEXTO1, TEXTO2, TEXTO3, TEXTO4, COALESCE(TEXTO5, 0) TEXTO5, VALOR1 ");
                sbSelect.AppendLine("FROM GEN_TABCOD ");
                sbSelect.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPO = 'IMP.COM.FACTURA'");

                // StringBuilder.Replace swaps every occurrence, not just the first.
                sbSelect = sbSelect.Replace("$EMPRESA$", EscapeSql(sEmpresa));
                sq.ConnectionOpen(sConn);
                bConn = true;
                dt = new DataTable();
                sq.Read(sbSelect.ToString(), out dt);
                dt.TableName = "IMP.COM.FACTURA";
                ds.Tables.Add(dt);

                sbSelect = new StringBuilder();
                sbSelect.AppendLine("SELECT CODIGO, DESCRIPCION, TEXTO, TEXTO1, TEXTO2, TEXTO3, TEXTO4, COALESCE(TEXTO5, 0) TEXTO5, VALOR1 ");
                sbSelect.AppendLine("FROM GEN_TABCOD ");
                sbSelect.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPO = 'IMP.COM.SERVICIOS'");

                sbSelect = sbSelect.Replace("$EMPRESA$", EscapeSql(sEmpresa));
                dt = new DataTable();
                sq.Read(sbSelect.ToString(), out dt);
                dt.TableName = "IMP.COM.SERVICIOS";
                ds.Tables.Add(dt);

                sbSelect = new StringBuilder();
                sbSelect.AppendLine("SELECT g.CODIGO, t.TEXTO2 'TITULO' ");
                sbSelect.AppendLine("FROM GEN_TABCOD g ");
                // The LEFT JOIN keeps codes that have no CONFIG.TABDOC row; their TITULO is then
                // NULL.
                sbSelect.AppendLine("LEFT JOIN GEN_TABCOD t ON t.empresa=g.empresa AND t.tipo='CONFIG.TABDOC' AND t.codigo=g.codigo /*ANALISISEn*/ ");
                // Sorts by the number left after removing ANALISISE, so ANALISISE2 comes before
                // ANALISISE10. A code whose remainder is not an integer makes the CAST fail, and
                // the error ends up in Msg.
                sbSelect.AppendLine("WHERE g.EMPRESA = '$EMPRESA$' AND g.TIPO = 'IMP.COM.ANALISISE.OC' ORDER BY CAST(REPLACE(g.CODIGO,'ANALISISE','') AS INT) ");

                sbSelect = sbSelect.Replace("$EMPRESA$", EscapeSql(sEmpresa));
                sq.ConnectionOpen(sConn);
                bConn = true;
                dt = new DataTable();
                sq.Read(sbSelect.ToString(), out dt);
                dt.TableName = "IMP.COM.ANALISISE.OC";
                ds.Tables.Add(dt);
               
                sq.ConnectionClose();
                bConn = false;

            }
            catch (Exception ex)
            {
                if (bConn) sq.ConnectionClose();
                Msg = ex.Message;
            }
            return ds;
        }

        /// <summary>
        /// Returns the CODIGO and TEXTO (as producto) rows of type IMP.COM.RUT_EXCEP; an empty
        /// table means none are configured or the read failed, which Msg tells apart.
        /// </summary>
        public DataTable SelectRutexentos(out string Msg)
        {
            SQL sq = new SQL();
            DataTable dt = new DataTable();
            StringBuilder sbSelect;
            Boolean bConn = false;
            Msg = "";
            try
            {
                sbSelect = new StringBuilder();
                sbSelect.AppendLine("SELECT CODIGO, TEXTO 'producto' ");
                sbSelect.AppendLine("FROM GEN_TABCOD ");
                sbSelect.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPO = 'IMP.COM.RUT_EXCEP'");

                sbSelect = sbSelect.Replace("$EMPRESA$", EscapeSql(sEmpresa));
                sq.ConnectionOpen(sConn);
                bConn = true;
                sq.Read(sbSelect.ToString(), out dt);
                sq.ConnectionClose();
                bConn = false;

            }
            catch (Exception ex)
            {
                if (bConn) sq.ConnectionClose();
                Msg = ex.Message;
            }
            return dt;
        }

        /// <summary>
        /// Returns TEXTO2 of the CONFIG.TABDOC row whose CODIGO equals Analisis, or "" when there
        /// is no such row or the query fails.
        /// </summary>
        public String SelectAnalisis(String Analisis, out String Msg)
        {
            SQL sq = new SQL();
            StringBuilder sbSelect;
            String Texto1 = "";
            Boolean bConn = false;
            Msg = "";
            try
            {
                sbSelect = new StringBuilder();
                sbSelect.AppendLine("SELECT TEXTO2 ");
                sbSelect.AppendLine("FROM GEN_TABCOD ");
                sbSelect.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPO = 'CONFIG.TABDOC' AND CODIGO = '$ANALISIS$' ");
                sbSelect.AppendLine("ORDER BY CODIGO");

                sbSelect = sbSelect.Replace("$EMPRESA$", EscapeSql(sEmpresa));
                sbSelect = sbSelect.Replace("$ANALISIS$", EscapeSql(Analisis));
                // The using block disposes the connection even when ExecuteReader throws.
                using (SqlConnection cnn = new SqlConnection(sConn))
                {
                    bConn = true;
                    cnn.Open();
                    SqlCommand cmd;
                    cmd = new SqlCommand(sbSelect.ToString(), cnn);

                    SqlDataReader dr = cmd.ExecuteReader();
                    // Only the first row is read; a NULL TEXTO2 becomes "" through ToString on
                    // DBNull.
                    if (dr.Read())
                    {
                        Texto1 = dr[0].ToString();
                    }

                    dr.Close();
                }
                bConn = false;
            }
            catch (Exception ex)
            {
                if (bConn) sq.ConnectionClose();
                Msg = ex.Message;
            }
            return Texto1;
        }

        /// <summary>
        /// Looks up one payment code in the table whose TIPO is GEN_PAGO followed by TipoPago.
        /// </summary>
        public DataTable SelectPagos(String Pago, String TipoPago, out string Msg)
        {
            SQL sq = new SQL();
            DataTable dt = new DataTable();
            StringBuilder sbSelect;
            Boolean bConn = false;
            Msg = "";
            try
            {
                sbSelect = new StringBuilder();
                sbSelect.AppendLine("SELECT CODIGO, VALOR1, VALOR4 ");
                sbSelect.AppendLine("FROM GEN_TABCOD ");
                // With TipoPago "X" and Pago "01" the filter becomes TIPO = 'GEN_PAGOX' AND CODIGO
                // = '01'.
                sbSelect.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPO = 'GEN_PAGO$TIPOPAGO$' AND CODIGO = '$PAGO$'");

                sbSelect = sbSelect.Replace("$EMPRESA$", EscapeSql(sEmpresa));
                sbSelect = sbSelect.Replace("$TIPOPAGO$", EscapeSql(TipoPago));
                sbSelect = sbSelect.Replace("$PAGO$", EscapeSql(Pago));
                sq.ConnectionOpen(sConn);
                bConn = true;
                sq.Read(sbSelect.ToString(), out dt);
                sq.ConnectionClose();
                bConn = false;

            }
            catch (Exception ex)
            {
                if (bConn) sq.ConnectionClose();
                Msg = ex.Message;
            }
            return dt;
        }

        /// <summary>
        /// Lists the period codes flagged as commercial; bOrderByDesc gives newest-first order when
        /// codes sort that way as strings.
        /// </summary>
        public DataTable SelectPeriodosComercial(Boolean bOrderByDesc, out string Msg)
        {
            SQL sq = new SQL();
            DataTable dt = new DataTable();
            StringBuilder sbSelect;
            Boolean bConn = false;
            Msg = "";
            try
            {
                sbSelect = new StringBuilder();
                sbSelect.AppendLine("SELECT codigo FROM gen_tabcod ");
                // RIGHT(LEFT(texto1,2),1) is the second character of TEXTO1, so a TEXTO1 of "NS"
                // matches and "SN" does not.
                sbSelect.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND tipo = 'CONFIG.PERIODO' AND RIGHT(LEFT(texto1,2),1) = 'S' /*Comercial 2do. char*/ ");
                // Without this clause no ORDER BY is sent and SQL Server returns rows in no
                // guaranteed order.
                if (bOrderByDesc) sbSelect.AppendLine("ORDER BY codigo DESC");

                sbSelect = sbSelect.Replace("$EMPRESA$", EscapeSql(sEmpresa));
                sq.ConnectionOpen(sConn);
                bConn = true;
                sq.Read(sbSelect.ToString(), out dt);
                sq.ConnectionClose();
                bConn = false;

            }
            catch (Exception ex)
            {
                if (bConn) sq.ConnectionClose();
                Msg = ex.Message;
            }
            return dt;
        }

        //- Obtiene las tipologias de moneda manejados en la empresa (y sus caracteristicas)
        public DataTable SelectMoneda(out string Msg)
        {
            SQL sq = new SQL();
            DataTable dt = new DataTable();
            StringBuilder sbSelect;
            Boolean bConn = false;
            Msg = "";
            try
            {
                sbSelect = new StringBuilder();
                // The TEXTO of the CONFIG.EMPRESA/MONEDA row is the currency code; the correlated
                // subquery uses it to fetch VALOR2 of the matching GEN_MONEDA row as DECIMALES,
                // with TOP 1 taking a single row if the code is repeated.
                sbSelect.AppendLine("SELECT TEXTO MONEDA, ");
                sbSelect.AppendLine("(SELECT TOP 1 VALOR2 FROM GEN_TABCOD WHERE EMPRESA = '$EMPRESA$' AND TIPO = 'GEN_MONEDA' AND CODIGO = G.TEXTO) AS DECIMALES,");
                // These two scalar subqueries are not tied to the outer row, so every currency row
                // carries the same parity and adjustment thresholds. A non-numeric TEXTO makes the
                // NUMERIC(12) cast fail, and a missing parameter row yields NULL.
                sbSelect.AppendLine("(SELECT CAST(texto AS NUMERIC(12)) FROM gen_tabcod WHERE empresa ='$EMPRESA$' AND tipo='IMP.COM.PARAMETROS' AND codigo='DIFERENCIA.PARIDAD') AS 'DIF.INGRESO.PARIDAD', ");
                sbSelect.AppendLine("(SELECT CAST(texto AS NUMERIC(12)) FROM gen_tabcod WHERE empresa ='$EMPRESA$' AND tipo='IMP.COM.PARAMETROS' AND codigo='DIFERENCIA.AJUSTE') AS 'DIF.INGRESO.AJUSTE' ");
                sbSelect.AppendLine("FROM GEN_TABCOD G ");
                sbSelect.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPO = 'CONFIG.EMPRESA' AND CODIGO = 'MONEDA'");
                // One Replace fills all four $EMPRESA$ placeholders, in the outer query and in
                // each subquery.
                sbSelect = sbSelect.Replace("$EMPRESA$", EscapeSql(sEmpresa));

                sq.ConnectionOpen(sConn);
                bConn = true;
                sq.Read(sbSelect.ToString(), out dt);
                sq.ConnectionClose();
                bConn = false;
            }
            catch (Exception ex)
            {
                if (bConn) sq.ConnectionClose();
                Msg = ex.Message;
            }
            return dt;
        }
    }
}
