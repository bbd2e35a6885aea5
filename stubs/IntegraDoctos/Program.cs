// Stand-in for IntegraDoctos.exe, the suite's document integrator (another program, not in this repository).
// It takes "MARCA=;EMPRESA=e;TIPODOCTO=t;NUMERO=n;...;TABLELOG=TRUE", moves the staged document
// GEN_DOCUMENTO/D/P/V that EMPRESA, TIPODOCTO and NUMERO point at into DOCUMENTO/D/P/V, and writes its
// answer (ERROR N/S, MENSAJE) to IntegracionDoctosBAT. With CUADRACP=TRUE the header's amounts are worked out
// from its lines first. The database is the one of the sign-in settings (Flex32.ini beside this program, or
// the file that FLEX32_INI names).
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Reflection;

namespace IntegraDoctos
{
    static class Program
    {
        static readonly string[] Tablas = { "DOCUMENTO", "DOCUMENTOD", "DOCUMENTOP", "DOCUMENTOV" };

        static int Main(string[] args)
        {
            Dictionary<string, string> oParam = Leer(string.Join(" ", args).Split(';'));
            string sEmpresa = Valor(oParam, "EMPRESA"), sTipoDocto = Valor(oParam, "TIPODOCTO"), sNumero = Valor(oParam, "NUMERO");
            Dictionary<string, string> oConf = Leer(File.ReadAllLines(Environment.GetEnvironmentVariable("FLEX32_INI") ??
                Path.Combine(Carpeta(), "Flex32.ini")));
            int iCorrelativo = 0;
            string sError = "N", sMensaje;

            using (SqlConnection oCn = new SqlConnection("Server=" + Valor(oConf, "Servidor") + ";Database=" + Valor(oConf, "BaseDatos") +
                                                         ";User ID=" + Valor(oConf, "UsuarioBD") + ";Password=" + Valor(oConf, "PasswordBD")))
            {
                oCn.Open();
                SqlTransaction oTr = oCn.BeginTransaction();
                try
                {
                    object oCorr = Comando(oCn, oTr, "SELECT Correlativo FROM GEN_DOCUMENTO WHERE Empresa = @e AND TipoDocto = @t AND Numero = @n",
                                           sEmpresa, sTipoDocto, sNumero, 0).ExecuteScalar();
                    if (oCorr == null)
                        throw new Exception("No existe el documento por integrar: " + sTipoDocto + " Numero: " + sNumero);
                    iCorrelativo = Convert.ToInt32(oCorr);
                    if (Convert.ToInt32(Comando(oCn, oTr, "SELECT COUNT(*) FROM DOCUMENTO WHERE Empresa = @e AND TipoDocto = @t AND (Correlativo = @c OR " +
                            "(Numero = @n AND CtaCte IN (SELECT CtaCte FROM GEN_DOCUMENTO WHERE Empresa = @e AND TipoDocto = @t AND Correlativo = @c)))",
                            sEmpresa, sTipoDocto, sNumero, iCorrelativo).ExecuteScalar()) > 0)
                        throw new Exception("El documento " + sTipoDocto + " Numero: " + sNumero + " ya existe, no se puede integrar");

                    if (Valor(oParam, "CUADRACP").ToUpper() == "TRUE")
                        Comando(oCn, oTr, "UPDATE GEN_DOCUMENTO SET " + Cuadrar("") + ", " + Cuadrar("Ingreso") + ", " + Cuadrar("Bimoneda") +
                                " WHERE Empresa = @e AND TipoDocto = @t AND Correlativo = @c", sEmpresa, sTipoDocto, sNumero, iCorrelativo).ExecuteNonQuery();

                    foreach (string sTabla in Tablas)
                    {
                        string sColumnas = Columnas(oCn, oTr, sTabla);
                        Comando(oCn, oTr, "INSERT INTO " + sTabla + " (" + sColumnas + ") SELECT " + sColumnas + " FROM GEN_" + sTabla +
                                " WHERE Empresa = @e AND TipoDocto = @t AND Correlativo = @c", sEmpresa, sTipoDocto, sNumero, iCorrelativo).ExecuteNonQuery();
                        Comando(oCn, oTr, "DELETE FROM GEN_" + sTabla + " WHERE Empresa = @e AND TipoDocto = @t AND Correlativo = @c",
                                sEmpresa, sTipoDocto, sNumero, iCorrelativo).ExecuteNonQuery();
                    }
                    oTr.Commit();
                    sMensaje = "Documento integrado: " + sTipoDocto + " Numero: " + sNumero + " Correlativo: " + iCorrelativo;
                }
                catch (Exception ex)
                {
                    oTr.Rollback();
                    sError = "S";
                    sMensaje = ex.Message;
                }

                if (Valor(oParam, "TABLELOG").ToUpper() == "TRUE")
                {
                    SqlCommand oCmd = Comando(oCn, null, "INSERT INTO IntegracionDoctosBAT (Empresa, TipoDocto, Correlativo, Numero, Estado, Error, Mensaje, Fecha) " +
                                              "VALUES (@e, @t, @c, @n, @s, @r, @m, @f)", sEmpresa, sTipoDocto, sNumero, iCorrelativo);
                    oCmd.Parameters.AddWithValue("@s", sError == "N" ? "INTEGRADO" : "ERROR");
                    oCmd.Parameters.AddWithValue("@r", sError);
                    oCmd.Parameters.AddWithValue("@m", sMensaje);
                    oCmd.Parameters.AddWithValue("@f", DateTime.Now);
                    oCmd.ExecuteNonQuery();
                }
            }
            Console.WriteLine(sMensaje);
            return sError == "N" ? 0 : 1;
        }

        // This program's folder, also where a caller wrote its path with \ (044 adds "\IntegraDoctos.exe"), which is
        // no separator on Unix.
        static string Carpeta()
        {
            return Path.GetDirectoryName(Assembly.GetEntryAssembly().Location.Replace('\\', Path.DirectorySeparatorChar));
        }

        // The header's net, subtotal and total in one currency ("", "Ingreso", "Bimoneda") as the sums of its lines':
        // the total is their net and tax.
        static string Cuadrar(string sMoneda)
        {
            return "Neto" + sMoneda + " = " + Suma("Neto" + sMoneda) + ", SubTotal" + sMoneda + " = " + Suma("SubTotal" + sMoneda) +
                   ", Total" + sMoneda + " = " + Suma("Neto" + sMoneda, "Impuesto" + sMoneda);
        }

        static string Suma(params string[] arrColumnas)
        {
            return "(SELECT COALESCE(SUM(CAST(" + string.Join(" AS decimal(18,4)) + CAST(", arrColumnas) + " AS decimal(18,4))), 0) " +
                   "FROM GEN_DOCUMENTOD WHERE Empresa = @e AND TipoDocto = @t AND Correlativo = @c)";
        }

        // The columns that a table and its staging table GEN_<table> share.
        static string Columnas(SqlConnection oCn, SqlTransaction oTr, string sTabla)
        {
            List<string> lstDestino = new List<string>(), lstComunes = new List<string>();
            foreach (string sTablaLeida in new[] { sTabla, "GEN_" + sTabla })
                using (SqlDataReader oRd = Comando(oCn, oTr, "SELECT * FROM " + sTablaLeida + " WHERE 1 = 0", "", "", "", 0).ExecuteReader())
                    for (int i = 0; i < oRd.FieldCount; i++)
                        if (sTablaLeida == sTabla) lstDestino.Add(oRd.GetName(i).ToUpper());
                        else if (lstDestino.Contains(oRd.GetName(i).ToUpper())) lstComunes.Add(oRd.GetName(i));
            return string.Join(", ", lstComunes);
        }

        static SqlCommand Comando(SqlConnection oCn, SqlTransaction oTr, string sSql, string sEmpresa, string sTipoDocto, string sNumero, int iCorrelativo)
        {
            SqlCommand oCmd = new SqlCommand(sSql, oCn, oTr);
            oCmd.Parameters.AddWithValue("@e", sEmpresa);
            oCmd.Parameters.AddWithValue("@t", sTipoDocto);
            oCmd.Parameters.AddWithValue("@n", sNumero);
            oCmd.Parameters.AddWithValue("@c", iCorrelativo);
            return oCmd;
        }

        static Dictionary<string, string> Leer(string[] arrLineas)
        {
            Dictionary<string, string> oValores = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string sLinea in arrLineas)
                if (sLinea.IndexOf('=') > 0 && !sLinea.TrimStart().StartsWith(";"))
                    oValores[sLinea.Substring(0, sLinea.IndexOf('=')).Trim()] = sLinea.Substring(sLinea.IndexOf('=') + 1).Trim();
            return oValores;
        }

        static string Valor(Dictionary<string, string> oValores, string sClave)
        {
            return oValores.ContainsKey(sClave) ? oValores[sClave] : "";
        }
    }
}
