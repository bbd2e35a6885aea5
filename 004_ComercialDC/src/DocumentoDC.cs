/*
 * Reads and writes commercial documents in a SQL Server database for one company. Header rows live
 * in DOCUMENTO, lines in DOCUMENTOD, payments in DOCUMENTOP, value rows in DOCUMENTOV, type
 * settings in TIPODOCUMENTO, and staging copies in the GEN_ tables. Each query method starts from
 * SQL text with $NAME$ placeholders and fills them with text values passed through EscapaTexto. It
 * then runs the statement through its own syneNia.SQL object or through a SqlConnection and
 * SqlCommand. The company code given to the constructor is shared by all methods and fills every
 * EMPRESA filter. Exceptions raised inside the query methods are caught and their message is
 * returned in the out parameter Msg, while the return value keeps whatever it held at that point.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using static ralvoTec.ComercialObj;
using syneNia;

namespace ComercialDC
{
    /// <summary>
    /// Instances keep no open connection between calls: each method opens and closes its own. The
    /// only state is the two strings set once in the constructor, so one instance can serve any
    /// number of consecutive calls.
    /// </summary>
    public class DocumentoDC
    {
        /// <summary>
        /// Connection string, passed unchanged either to syneNia.SQL.ConnectionOpen or to new
        /// SqlConnection by every query method. It is never changed after construction.
        /// </summary>
        private String sConn;
        /// <summary>
        /// Company code, already apostrophe-doubled by the constructor. Methods paste it straight
        /// into '$EMPRESA$' without calling EscapaTexto again. Escaping it a second time would
        /// double each apostrophe twice and the filter would no longer match the stored code.
        /// </summary>
        private string sEmpresa;

        /// <summary>
        /// Takes the connection string and the company code that every later query is restricted
        /// to.
        /// </summary>
        public DocumentoDC(string strConn, string strEmpresa)
        {
            sConn = strConn;
            // Escaping happens here once. For example, A'B is stored as A''B, which reads back as
            // A'B inside the templates' quotes.
            sEmpresa = EscapaTexto(strEmpresa);
        }

        /// <summary>
        /// Doubles every apostrophe so the value can sit between the single quotes of a T-SQL
        /// string literal: 12'3 becomes 12''3. A null input returns null. StringBuilder.Replace
        /// treats a null replacement as empty, and string concatenation does the same, so a null
        /// value ends up as an empty literal ''.
        /// </summary>
        private static string EscapaTexto(string sValor)
        {
            return (sValor == null) ? null : sValor.Replace("'", "''");
        }

        /// <summary>
        /// Lists current (VIGENCIA 'S') and approved (APROBACION 'S') documents of one type for a
        /// set of accounts, plus extra header columns chosen at run time. Each row also carries two
        /// derived columns. SALDO says whether the document's TOTAL equals Monto. CANTASIG says
        /// whether any of its lines already has an assigned quantity.
        /// </summary>
        public DataTable SelectDocumento(string TipoDocto, string Monto, List<string> ListCtaCte, string TipoCtaCte, 
                                            out string Msg, DataTable oDtColsAnalisisE)
        {
            // A fresh syneNia.SQL object per call, so no connection or transaction state carries
            // over from another method.
            syneNia.SQL oSql = new SQL();
            DataTable dtDocto = new DataTable();
            StringBuilder strSql;
            String ListString = "";
            Boolean bCxconexion = false;
            // Msg starts empty, so an empty Msg after the call means no exception was caught.
            // Callers can test it alongside the returned table.
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT d.TIPODOCTO, d.NUMERO, d.CORRELATIVO, d.PROVEEDOR, d.CLIENTE, d.TIPOCTACTE, d.TOTAL, d.FECHA, ");
                // TOTAL is compared with the normalized Monto text: equality yields 'TOTAL' and
                // anything else 'PARCIAL'.
                strSql.AppendLine("	    CASE WHEN d.TOTAL = '$MONTO$' THEN 'TOTAL' ELSE 'PARCIAL' END AS SALDO, ");
                strSql.AppendLine("       CASE WHEN EXISTS (SELECT CORRELATIVO ");
                strSql.AppendLine("		                  FROM DOCUMENTOD ");
                // The subquery is correlated on D.CORRELATIVO. Only detail lines above 0 with
                // CANTIDADASIGNADA > 0 count, so a document whose lines are all at zero reports
                // 'N'.
                strSql.AppendLine("		                  WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = D.CORRELATIVO AND LINEA > 0 AND CANTIDADASIGNADA > 0) ");
                strSql.AppendLine("            THEN 'S' ELSE 'N' END AS CANTASIG, d.MONEDA, d.PARIDAD, d.REFTIPODOCTO, d.REFCORRELATIVO ");

                // Each row of oDtColsAnalisisE contributes its first cell as one more header
                // column, prefixed with ', D.' so it continues the select list. A row holding
                // ANALISISE7 adds ', D.ANALISISE7'. An empty table adds nothing, and the select
                // list then ends at REFCORRELATIVO.
                foreach (DataRow dr in oDtColsAnalisisE.Rows)
                    strSql.AppendLine(", D." + dr[0]);

                strSql.AppendLine("FROM DOCUMENTO D ");
                // LEFT JOIN keeps documents whose type has no TipoDocumento row. For them
                // T.Emision is NULL, the CASE below falls to its ELSE branch 'S', and the emission
                // test passes.
                strSql.AppendLine("LEFT JOIN TipoDocumento T ON t.empresa=d.empresa AND t.tipodocto=d.tipodocto ");
                strSql.AppendLine("WHERE d.EMPRESA = '$EMPRESA$' AND d.TIPODOCTO = '$TIPODOCTO$' AND $CTACTE$ AND d.VIGENCIA = 'S' AND d.APROBACION = 'S' ");
                // Types with Emision = 'S' only return documents whose EMITIDO is 'S'. Every other
                // type passes this test unconditionally.
                strSql.AppendLine("AND (CASE WHEN T.Emision = 'S' THEN EMITIDO ELSE 'S' END) = 'S' ");
                // $EMPRESA$ and $TIPODOCTO$ appear both in the CANTASIG subquery and in the outer
                // WHERE. StringBuilder.Replace changes every occurrence, so one call fills both
                // places.
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                // Monto is expected with dot grouping and a comma decimal. The first Replace drops
                // the dots and the second turns the comma into the decimal point: '1.234,50'
                // becomes '1234,50' and then '1234.50'. If Monto is null, the Replace call throws
                // before any connection is opened and the message lands in Msg.
                strSql = strSql.Replace("$MONTO$", EscapaTexto(Monto.Replace(".", "").Replace(",", ".")));
                
                // Builds a quoted, comma-separated IN list: accounts A and B give 'A', 'B'. An
                // empty list leaves the string empty and the filter becomes IN (), which SQL
                // Server rejects, so its error text comes back in Msg.
                foreach (String sCtacte in ListCtaCte)
                {
                    if (ListString == "")
                        ListString = "'" + EscapaTexto(sCtacte) + "'";
                    else
                        ListString = ListString + ", " + "'" + EscapaTexto(sCtacte) + "'";
                }
                // Only the exact, case-sensitive text 'PROVEEDOR' filters on d.PROVEEDOR. Any
                // other value, null included, filters on d.CLIENTE.
                strSql = strSql.Replace("$CTACTE$", ((TipoCtaCte == "PROVEEDOR") ? " d.PROVEEDOR IN (" + ListString + ")" : "d.CLIENTE IN (" + ListString + ")"));

                // bCxconexion is raised only after ConnectionOpen returns and lowered right after
                // ConnectionClose. The catch block therefore closes the connection only when the
                // error happened while it was open, for example during Read.
                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                // Read receives the finished SQL text and hands back its result through the out
                // table, replacing the empty one created at the start.
                oSql.Read(strSql.ToString(), out dtDocto);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();
                
                Msg = ex.Message;
            }
            // A failed query and a query with no matches can both leave an empty table here.
            // Callers tell them apart through Msg, not through the row count.
            return dtDocto;
        }

        /// <summary>
        /// Returns the settings of one current (VIGENTE 'S') document type only when the user has a
        /// TipoDocumentoSeg permission string starting with 'R' then 'W', either directly or
        /// through the '*' wildcard entry. TIPOCTACTE is derived as 'CLIENTE' when the type's
        /// CLIENTE flag is 'S' and as 'PROVEEDOR' in every other case, NULL included.
        /// </summary>
        public DataTable ExistTipoDocto(string sTipoDocto, string sUsuario, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtTipoDocto = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT t.TIPODOCTO, CASE WHEN t.CLIENTE = 'S' THEN 'CLIENTE' ELSE 'PROVEEDOR' END TIPOCTACTE, t.SISTEMA, ");
                strSql.AppendLine("t.FACTORMONTO, t.FACTORMONTOPROYECTADO, t.ZONA, t.DETALLESIMPLE, t.FOLIOCLASE, t.CLASE ");
                strSql.AppendLine("FROM TIPODOCUMENTO t ");
                // Although written as a LEFT JOIN, the WHERE conditions on s.permisos discard rows
                // without a matching permission, so the join behaves as an inner join. When both a
                // '*' row and the user's own row qualify, the type comes back twice.
                strSql.AppendLine("LEFT JOIN TipoDocumentoSeg s ON s.Empresa=t.Empresa AND s.TipoDocto=t.TipoDocto AND (s.Usr = '*' OR s.Usr = '$USR$') ");
                strSql.AppendLine("WHERE t.EMPRESA = '$EMPRESA$' AND t.TIPODOCTO = '$TIPODOCTO$' AND t.VIGENTE = 'S' ");
                // LEFT(...,1) and SUBSTRING(...,2,1) test the first two characters. 'RW' and 'RWX'
                // pass, while 'R' alone, 'WR' and 'R-' do not.
                strSql.AppendLine("AND LEFT(s.permisos, 1) = 'R' AND SUBSTRING(s.permisos, 2, 1) = 'W' ");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(sTipoDocto));
                strSql = strSql.Replace("$USR$", EscapaTexto(sUsuario));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtTipoDocto);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtTipoDocto;
        }

        /// <summary>
        /// Looks up account codes of one type whose CTACTE, or CODLEGAL when FiltroCodLegal is
        /// true, equals Cuenta once dots are removed from the stored value. Only the column side is
        /// stripped, so Cuenta must come without dots. A stored CODLEGAL '1.234-5' matches Cuenta
        /// '1234-5' but not '1.234-5'.
        /// </summary>
        public DataTable SelectCtaCte(string Cuenta, String TipoCtaCte, Boolean FiltroCodLegal, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtCtaCte = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT CTACTE ");
                strSql.AppendLine("FROM CTACTE ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPOCTACTE = '$TIPOCTACTE$' $CODLEGAL$");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                // $CODLEGAL$ always receives a leading AND clause, with the column chosen by
                // FiltroCodLegal. The template ends right after it, so nothing else follows in the
                // WHERE.
                strSql = strSql.Replace("$CODLEGAL$", ((FiltroCodLegal) ? " AND replace(CODLEGAL,'.','') = '" + EscapaTexto(Cuenta) + "'" : " AND replace(CTACTE,'.','') = '" + EscapaTexto(Cuenta) + "'"));
                // A null TipoCtaCte defaults to 'PROVEEDOR' before escaping, so the type filter is
                // never left without a value.
                strSql = strSql.Replace("$TIPOCTACTE$", EscapaTexto(TipoCtaCte ?? "PROVEEDOR"));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtCtaCte);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtCtaCte;
        }

        /// <summary>
        /// Finds documents derived from the given one. Their detail lines name it in
        /// TipoDoctoOrigen and CorrelativoOrigen, and at least one of those lines (above 0) still
        /// has CantidadAsignada below Cantidad. DISTINCT keeps a single row per header even when
        /// several of its lines point back.
        /// </summary>
        public DataTable SelectDoctoRef(string TipoDocto, String Correlativo, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtDoctoRef = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                // CTACTE falls back to PROVEEDOR when CTACTE is empty. A NULL CTACTE also falls
                // back, because NULL <> '' is not true and the CASE takes its ELSE branch.
                strSql.AppendLine("SELECT DISTINCT h.Correlativo, h.TipoDocto, h.Numero, h.fecha, CASE WHEN CTACTE <> '' THEN CTACTE ELSE PROVEEDOR END AS CTACTE ");
                // Comma join of headers and lines. The empresa, type and correlativo equalities in
                // the WHERE turn it into an inner join that pairs each matching line with its own
                // header.
                strSql.AppendLine(" FROM Documento h, DocumentoD d ");
                strSql.AppendLine("WHERE d.Empresa = '$EMPRESA$' AND d.TipoDoctoOrigen = '$TIPODOCTO$' AND d.CorrelativoOrigen = '$CORRELATIVO$' AND d.Empresa = h.Empresa ");
                strSql.AppendLine("      AND d.TipoDocto = h.TipoDocto AND d.Correlativo = h.Correlativo AND d.linea > 0 AND d.CantidadAsignada < Cantidad ");
                // ORDER BY 1, 2, 3 refers to select-list positions: Correlativo, TipoDocto,
                // Numero. Reordering the selected columns changes the sort.
                strSql.AppendLine("ORDER BY 1, 2, 3");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtDoctoRef);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtDoctoRef;
        }

        /// <summary>
        /// Reads the full header row of one document, keyed by type and correlativo, from
        /// Documento. An empty table means no such document exists. The list includes columns such
        /// as idDocto and AnalisisE31 to AnalisisE60, which InyectaDocumento does not write to
        /// GEN_DOCUMENTO.
        /// </summary>
        public DataTable SelectEncabezadoDocto(string TipoDocto, String Correlativo, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtEncDocto = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();

                // Columns are listed one per AppendLine, each ending in a comma except
                // AnalisisE60. A column added after AnalisisE60 must also give that line a comma,
                // or the FROM clause would follow a dangling name.
                strSql.AppendLine("SELECT Empresa, ");
                strSql.AppendLine("   TipoDocto, ");
                strSql.AppendLine("   Correlativo, ");
                strSql.AppendLine("   CtaCte, ");
                strSql.AppendLine("   Numero, ");
                strSql.AppendLine("   Fecha, ");
                strSql.AppendLine("   Proveedor, ");
                strSql.AppendLine("   Cliente, ");
                strSql.AppendLine("   Bodega, ");
                strSql.AppendLine("   Bodega2, ");
                strSql.AppendLine("   Local, ");
                strSql.AppendLine("   Comprador, ");
                strSql.AppendLine("   Vendedor, ");
                strSql.AppendLine("   CentroCosto, ");
                strSql.AppendLine("   FechaVcto, ");
                strSql.AppendLine("   ListaPrecio, ");
                strSql.AppendLine("   Analisis, ");
                strSql.AppendLine("   Zona, ");
                strSql.AppendLine("   TipoCta, ");
                strSql.AppendLine("   Moneda, ");
                strSql.AppendLine("   Paridad, ");
                strSql.AppendLine("   RefTipoDocto, ");
                strSql.AppendLine("   RefCorrelativo, ");
                strSql.AppendLine("   ReferenciaExterna, ");
                strSql.AppendLine("   Neto, ");
                strSql.AppendLine("   SubTotal, ");
                strSql.AppendLine("   Total, ");
                strSql.AppendLine("   NetoIngreso, ");
                strSql.AppendLine("   SubTotalIngreso, ");
                strSql.AppendLine("   TotalIngreso, ");
                strSql.AppendLine("   Centraliza, ");
                strSql.AppendLine("   Valoriza, ");
                strSql.AppendLine("   Costeo, ");
                strSql.AppendLine("   Aprobacion, ");
                strSql.AppendLine("   TipoComprobante, ");
                strSql.AppendLine("   NroComprobante, ");
                strSql.AppendLine("   FechaComprobante, ");
                strSql.AppendLine("   PeriodoLibro, ");
                strSql.AppendLine("   FactorMonto, ");
                strSql.AppendLine("   FactorMontoProyectado, ");
                strSql.AppendLine("   TipoCtaCte, ");
                strSql.AppendLine("   IdCtaCte, ");
                strSql.AppendLine("   Glosa, ");
                strSql.AppendLine("   Comentario1, ");
                strSql.AppendLine("   Comentario2, ");
                strSql.AppendLine("   Comentario3, ");
                strSql.AppendLine("   Comentario4, ");
                strSql.AppendLine("   Estado, ");
                strSql.AppendLine("   FechaEstado, ");
                strSql.AppendLine("   NroMensaje, ");
                strSql.AppendLine("   Vigencia, ");
                strSql.AppendLine("   Emitido, ");
                strSql.AppendLine("   PorcentajeAsignado, ");
                strSql.AppendLine("   Adjuntos, ");
                strSql.AppendLine("   Direccion, ");
                strSql.AppendLine("   Ciudad, ");
                strSql.AppendLine("   Comuna, ");
                strSql.AppendLine("   EstadoDir, ");
                strSql.AppendLine("   Pais, ");
                strSql.AppendLine("   Contacto, ");
                strSql.AppendLine("   FechaModif, ");
                strSql.AppendLine("   FechaUModif, ");
                strSql.AppendLine("   UsuarioModif, ");
                strSql.AppendLine("   ComisionCantidad, ");
                strSql.AppendLine("   ComisionLPrecio, ");
                strSql.AppendLine("   ComisionMonto, ");
                strSql.AppendLine("   Hora, ");
                strSql.AppendLine("   Caja, ");
                strSql.AppendLine("   Pago, ");
                strSql.AppendLine("   Donacion, ");
                strSql.AppendLine("   IdApertura, ");
                strSql.AppendLine("   DrCondPago, ");
                strSql.AppendLine("   PorcDr1, ");
                strSql.AppendLine("   PorcDr2, ");
                strSql.AppendLine("   PorcDr3, ");
                strSql.AppendLine("   PorcDr4, ");
                strSql.AppendLine("   Multipagina, ");
                strSql.AppendLine("   NetoBimoneda, ");
                strSql.AppendLine("   SubtotalBimoneda, ");
                strSql.AppendLine("   TotalBimoneda, ");
                strSql.AppendLine("   ParidadBimoneda, ");
                strSql.AppendLine("   ParidadAdic, ");
                strSql.AppendLine("   AnalisisE1, ");
                strSql.AppendLine("   AnalisisE2, ");
                strSql.AppendLine("   AnalisisE3, ");
                strSql.AppendLine("   AnalisisE4, ");
                strSql.AppendLine("   UsuarioAprueba, ");
                strSql.AppendLine("   ANALISISE5, ");
                strSql.AppendLine("   ANALISISE6, ");
                strSql.AppendLine("   ANALISISE7, ");
                strSql.AppendLine("   ANALISISE8, ");
                strSql.AppendLine("   ANALISISE9, ");
                strSql.AppendLine("   ANALISISE10, ");
                strSql.AppendLine("   ANALISISE11, ");
                strSql.AppendLine("   ANALISISE12, ");
                strSql.AppendLine("   ANALISISE13, ");
                strSql.AppendLine("   ANALISISE14, ");
                strSql.AppendLine("   ANALISISE15, ");
                strSql.AppendLine("   ANALISISE16, ");
                strSql.AppendLine("   ANALISISE17, ");
                strSql.AppendLine("   ANALISISE18, ");
                strSql.AppendLine("   ANALISISE19, ");
                strSql.AppendLine("   ANALISISE20, ");
                strSql.AppendLine("   IdFolioSucursal, ");
                strSql.AppendLine("   SUPER_DR, ");
                strSql.AppendLine("   usuariocierre, ");
                strSql.AppendLine("   FechaCierre, ");
                strSql.AppendLine("   AnalisisE21, ");
                strSql.AppendLine("   AnalisisE22, ");
                strSql.AppendLine("   AnalisisE23, ");
                strSql.AppendLine("   AnalisisE24, ");
                strSql.AppendLine("   AnalisisE25, ");
                strSql.AppendLine("   AnalisisE26, ");
                strSql.AppendLine("   AnalisisE27, ");
                strSql.AppendLine("   AnalisisE28, ");
                strSql.AppendLine("   AnalisisE29, ");
                strSql.AppendLine("   AnalisisE30, ");
                strSql.AppendLine("   FechaAprueba, ");
                strSql.AppendLine("   idDocto, ");
                strSql.AppendLine("   NroImprimir, ");
                strSql.AppendLine("   Telefono, ");
                strSql.AppendLine("   Fax, ");
                strSql.AppendLine("   Emailc, ");
                strSql.AppendLine("   BoletaIni, ");
                strSql.AppendLine("   BoletaFin, ");
                strSql.AppendLine("   CantAnulados, ");
                strSql.AppendLine("   Clasificacion, ");
                strSql.AppendLine("   AjusteRedondeo, ");
                strSql.AppendLine("   AjusteCondPagoEfectivo, ");
                strSql.AppendLine("   FolioReserva, ");
                strSql.AppendLine("   FechaAceptacion, ");
                strSql.AppendLine("   AnalisisEJSON1, ");
                strSql.AppendLine("   AnalisisE31, ");
                strSql.AppendLine("   AnalisisE32, ");
                strSql.AppendLine("   AnalisisE33, ");
                strSql.AppendLine("   AnalisisE34, ");
                strSql.AppendLine("   AnalisisE35, ");
                strSql.AppendLine("   AnalisisE36, ");
                strSql.AppendLine("   AnalisisE37, ");
                strSql.AppendLine("   AnalisisE38, ");
                strSql.AppendLine("   AnalisisE39, ");
                strSql.AppendLine("   AnalisisE40, ");
                strSql.AppendLine("   AnalisisE41, ");
                strSql.AppendLine("   AnalisisE42, ");
                strSql.AppendLine("   AnalisisE43, ");
                strSql.AppendLine("   AnalisisE44, ");
                strSql.AppendLine("   AnalisisE45, ");
                strSql.AppendLine("   AnalisisE46, ");
                strSql.AppendLine("   AnalisisE47, ");
                strSql.AppendLine("   AnalisisE48, ");
                strSql.AppendLine("   AnalisisE49, ");
                strSql.AppendLine("   AnalisisE50, ");
                strSql.AppendLine("   AnalisisE51, ");
                strSql.AppendLine("   AnalisisE52, ");
                strSql.AppendLine("   AnalisisE53, ");
                strSql.AppendLine("   AnalisisE54, ");
                strSql.AppendLine("   AnalisisE55, ");
                strSql.AppendLine("   AnalisisE56, ");
                strSql.AppendLine("   AnalisisE57, ");
                strSql.AppendLine("   AnalisisE58, ");
                strSql.AppendLine("   AnalisisE59, ");
                strSql.AppendLine("   AnalisisE60 ");
                strSql.AppendLine("FROM Documento ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtEncDocto);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtEncDocto;
        }

        public DataTable SelectDetalleDocto(string TipoDocto, String Correlativo, out string Msg)
        {

            syneNia.SQL oSql = new SQL();
            DataTable dtDetDocto = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";
            try
            {
                strSql = new StringBuilder();

                // Besides the columns InyectaDocumento writes to GEN_DOCUMENTOD, this list also
                // reads CuotaContrato, SecuenciaKit, MontoAsignadoIngreso, OrigenIngreso,
                // OrigenCodigo, TOTALRECAR, DESCPRORRA, IdTIPODOCUMENTO and IdPRODUCTO.
                strSql.AppendLine("SELECT Empresa, ");
                strSql.AppendLine("       TipoDocto, ");
                strSql.AppendLine("       Correlativo, ");
                strSql.AppendLine("       Secuencia, ");
                strSql.AppendLine("       Linea, ");
                strSql.AppendLine("       Producto, ");
                strSql.AppendLine("       Cantidad, ");
                strSql.AppendLine("       Precio, ");
                strSql.AppendLine("       PorcentajeDR, ");
                strSql.AppendLine("       SubTotal, ");
                strSql.AppendLine("       Impuesto, ");
                strSql.AppendLine("       Neto, ");
                strSql.AppendLine("       DRGlobal, ");
                strSql.AppendLine("       Costo, ");
                strSql.AppendLine("       Total, ");
                strSql.AppendLine("       PrecioAjustado, ");
                strSql.AppendLine("       UnidadIngreso, ");
                strSql.AppendLine("       CantidadIngreso, ");
                strSql.AppendLine("       PrecioIngreso, ");
                strSql.AppendLine("       SubTotalIngreso, ");
                strSql.AppendLine("       ImpuestoIngreso, ");
                strSql.AppendLine("       NetoIngreso, ");
                strSql.AppendLine("       DRGlobalIngreso, ");
                strSql.AppendLine("       TotalIngreso, ");
                strSql.AppendLine("       Serie, ");
                strSql.AppendLine("       Lote, ");
                strSql.AppendLine("       FechaVcto, ");
                strSql.AppendLine("       TipoDoctoOrigen, ");
                strSql.AppendLine("       CorrelativoOrigen, ");
                strSql.AppendLine("       SecuenciaOrigen, ");
                strSql.AppendLine("       Bodega, ");
                strSql.AppendLine("       CentroCosto, ");
                strSql.AppendLine("       Proceso, ");
                strSql.AppendLine("       FactorInventario, ");
                strSql.AppendLine("       FactorInvProyectado, ");
                strSql.AppendLine("       FechaEntrega, ");
                strSql.AppendLine("       CantidadAsignada, ");
                strSql.AppendLine("       Fecha, ");
                strSql.AppendLine("       Nivel, ");
                strSql.AppendLine("       SecciaProceso, ");
                strSql.AppendLine("       Comentario, ");
                strSql.AppendLine("       Vigente, ");
                strSql.AppendLine("       FechaModif, ");
                strSql.AppendLine("       AUX_VALOR1, ");
                strSql.AppendLine("       AUX_VALOR2, ");
                strSql.AppendLine("       AUX_VALOR3, ");
                strSql.AppendLine("       AUX_VALOR4, ");
                strSql.AppendLine("       AUX_VALOR5, ");
                strSql.AppendLine("       AUX_VALOR6, ");
                strSql.AppendLine("       AUX_VALOR7, ");
                strSql.AppendLine("       AUX_VALOR8, ");
                strSql.AppendLine("       AUX_VALOR9, ");
                strSql.AppendLine("       AUX_VALOR10, ");
                strSql.AppendLine("       AUX_VALOR11, ");
                strSql.AppendLine("       AUX_VALOR12, ");
                strSql.AppendLine("       AUX_VALOR13, ");
                strSql.AppendLine("       AUX_VALOR14, ");
                strSql.AppendLine("       AUX_VALOR15, ");
                strSql.AppendLine("       AUX_VALOR16, ");
                strSql.AppendLine("       AUX_VALOR17, ");
                strSql.AppendLine("       AUX_VALOR18, ");
                strSql.AppendLine("       AUX_VALOR19, ");
                strSql.AppendLine("       AUX_VALOR20, ");
                strSql.AppendLine("       VALOR1, ");
                strSql.AppendLine("       VALOR2, ");
                strSql.AppendLine("       VALOR3, ");
                strSql.AppendLine("       VALOR4, ");
                strSql.AppendLine("       VALOR5, ");
                strSql.AppendLine("       VALOR6, ");
                strSql.AppendLine("       VALOR7, ");
                strSql.AppendLine("       VALOR8, ");
                strSql.AppendLine("       VALOR9, ");
                strSql.AppendLine("       VALOR10, ");
                strSql.AppendLine("       VALOR11, ");
                strSql.AppendLine("       VALOR12, ");
                strSql.AppendLine("       VALOR13, ");
                strSql.AppendLine("       VALOR14, ");
                strSql.AppendLine("       VALOR15, ");
                strSql.AppendLine("       VALOR16, ");
                strSql.AppendLine("       VALOR17, ");
                strSql.AppendLine("       VALOR18, ");
                strSql.AppendLine("       VALOR19, ");
                strSql.AppendLine("       VALOR20, ");
                strSql.AppendLine("       CUP, ");
                strSql.AppendLine("       Ubicacion, ");
                strSql.AppendLine("       Ubicacion2, ");
                strSql.AppendLine("       Cuenta, ");
                strSql.AppendLine("       RFGrupo1, ");
                strSql.AppendLine("       RFGrupo2, ");
                strSql.AppendLine("       RFGrupo3, ");
                strSql.AppendLine("       Estado_Prod, ");
                strSql.AppendLine("       Placa, ");
                strSql.AppendLine("       Transportista, ");
                strSql.AppendLine("       TipoPallet, ");
                strSql.AppendLine("       TipoCaja, ");
                strSql.AppendLine("       FactorImpto, ");
                strSql.AppendLine("       SeriePrint, ");
                strSql.AppendLine("       PrecioBimoneda, ");
                strSql.AppendLine("       SubtotalBimoneda, ");
                strSql.AppendLine("       ImpuestoBimoneda, ");
                strSql.AppendLine("       NetoBimoneda, ");
                strSql.AppendLine("       DrGlobalBimoneda, ");
                strSql.AppendLine("       TotalBimoneda, ");
                strSql.AppendLine("       PrecioListaP, ");
                strSql.AppendLine("       Analisis1, ");
                strSql.AppendLine("       Analisis2, ");
                strSql.AppendLine("       Analisis3, ");
                strSql.AppendLine("       Analisis4, ");
                strSql.AppendLine("       Analisis5, ");
                strSql.AppendLine("       Analisis6, ");
                strSql.AppendLine("       Analisis7, ");
                strSql.AppendLine("       Analisis8, ");
                strSql.AppendLine("       Analisis9, ");
                strSql.AppendLine("       Analisis10, ");
                strSql.AppendLine("       Analisis11, ");
                strSql.AppendLine("       Analisis12, ");
                strSql.AppendLine("       Analisis13, ");
                strSql.AppendLine("       Analisis14, ");
                strSql.AppendLine("       Analisis15, ");
                strSql.AppendLine("       Analisis16, ");
                strSql.AppendLine("       Analisis17, ");
                strSql.AppendLine("       Analisis18, ");
                strSql.AppendLine("       Analisis19, ");
                strSql.AppendLine("       Analisis20, ");
                strSql.AppendLine("       UniMedDynamic, ");
                strSql.AppendLine("       ProdAlias, ");
                strSql.AppendLine("       FechaVigenciaLp, ");
                strSql.AppendLine("       LoteDestino, ");
                strSql.AppendLine("       SerieDestino, ");
                strSql.AppendLine("       DoctoOrigenVal, ");
                strSql.AppendLine("       DRGlobal1, ");
                strSql.AppendLine("       DRGlobal2, ");
                strSql.AppendLine("       DRGlobal3, ");
                strSql.AppendLine("       DRGlobal4, ");
                strSql.AppendLine("       DRGlobal5, ");
                strSql.AppendLine("       DRGlobal1Ingreso, ");
                strSql.AppendLine("       DRGlobal2Ingreso, ");
                strSql.AppendLine("       DRGlobal3Ingreso, ");
                strSql.AppendLine("       DRGlobal4Ingreso, ");
                strSql.AppendLine("       DRGlobal5Ingreso, ");
                strSql.AppendLine("       DRGlobal1Bimoneda, ");
                strSql.AppendLine("       DRGlobal2Bimoneda, ");
                strSql.AppendLine("       DRGlobal3Bimoneda, ");
                strSql.AppendLine("       DRGlobal4Bimoneda, ");
                strSql.AppendLine("       DRGlobal5Bimoneda, ");
                strSql.AppendLine("       PorcentajeDr2, ");
                strSql.AppendLine("       PorcentajeDr3, ");
                strSql.AppendLine("       PorcentajeDr4, ");
                strSql.AppendLine("       PorcentajeDr5, ");
                strSql.AppendLine("       ValPorcentajeDr1, ");
                strSql.AppendLine("       ValPorcentajeDr2, ");
                strSql.AppendLine("       ValPorcentajeDr3, ");
                strSql.AppendLine("       ValPorcentajeDr4, ");
                strSql.AppendLine("       ValPorcentajeDr5, ");
                strSql.AppendLine("       ValPorcentajeDr1Ingreso, ");
                strSql.AppendLine("       ValPorcentajeDr2Ingreso, ");
                strSql.AppendLine("       ValPorcentajeDr3Ingreso, ");
                strSql.AppendLine("       ValPorcentajeDr4Ingreso, ");
                strSql.AppendLine("       ValPorcentajeDr5Ingreso, ");
                strSql.AppendLine("       ValPorcentajeDr1Bimoneda, ");
                strSql.AppendLine("       ValPorcentajeDr2Bimoneda, ");
                strSql.AppendLine("       ValPorcentajeDr3Bimoneda, ");
                strSql.AppendLine("       ValPorcentajeDr4Bimoneda, ");
                strSql.AppendLine("       ValPorcentajeDr5Bimoneda, ");
                strSql.AppendLine("       CostoBimoneda, ");
                strSql.AppendLine("       CupBimoneda, ");
                strSql.AppendLine("       MontoAsignado, ");
                strSql.AppendLine("       Analisis21, ");
                strSql.AppendLine("       Analisis22, ");
                strSql.AppendLine("       Analisis23, ");
                strSql.AppendLine("       Analisis24, ");
                strSql.AppendLine("       Analisis25, ");
                strSql.AppendLine("       Analisis26, ");
                strSql.AppendLine("       Analisis27, ");
                strSql.AppendLine("       Analisis28, ");
                strSql.AppendLine("       Analisis29, ");
                strSql.AppendLine("       Analisis30, ");
                strSql.AppendLine("       Receta, ");
                strSql.AppendLine("       CuotaContrato, ");
                strSql.AppendLine("       SecuenciaKit, ");
                strSql.AppendLine("       MontoAsignadoIngreso, ");
                strSql.AppendLine("       OrigenIngreso, ");
                strSql.AppendLine("       OrigenCodigo, ");
                strSql.AppendLine("       TOTALRECAR, ");
                strSql.AppendLine("       DESCPRORRA, ");
                strSql.AppendLine("       IdTIPODOCUMENTO, ");
                strSql.AppendLine("       IdPRODUCTO ");
                strSql.AppendLine("FROM DocumentoD ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtDetDocto);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtDetDocto;
        }

        /// <summary>
        /// Reads the payment rows of one document from DocumentoP. idDoctoPag and idDocto are read
        /// here but are not among the columns InyectaDocumento inserts into GEN_DOCUMENTOP.
        /// </summary>
        public DataTable SelectPagosDocto(string TipoDocto, String Correlativo, out string Msg)
        {

            syneNia.SQL oSql = new SQL();
            DataTable dtPagosDocto = new DataTable();
            Msg = "";
            StringBuilder strSql;
            Boolean bCxconexion = false;

            try
            {

                strSql = new StringBuilder();
                strSql.AppendLine("SELECT Empresa, ");
                strSql.AppendLine("   TipoDocto, ");
                strSql.AppendLine("   Correlativo, ");
                strSql.AppendLine("   Linea, ");
                strSql.AppendLine("   CodigoPago, ");
                strSql.AppendLine("   TipoPago, ");
                strSql.AppendLine("   FechaVcto, ");
                strSql.AppendLine("   Monto, ");
                strSql.AppendLine("   MontoIngreso, ");
                strSql.AppendLine("   TipoDoctoPago, ");
                strSql.AppendLine("   NroDoctoPago, ");
                strSql.AppendLine("   Cuenta, ");
                strSql.AppendLine("   MontoBimoneda, ");
                strSql.AppendLine("   AjusteBimoneda, ");
                strSql.AppendLine("   Entidad, ");
                strSql.AppendLine("   NumAutoriza, ");
                strSql.AppendLine("   CuentaPago, ");
                strSql.AppendLine("   FechaVctoTarjeta, ");
                strSql.AppendLine("   PropietarioTarjeta, ");
                strSql.AppendLine("   FechaVctoDocto, ");
                strSql.AppendLine("   RutComprador, ");
                strSql.AppendLine("   RutGirador, ");
                strSql.AppendLine("   MonedaPago, ");
                strSql.AppendLine("   MontoPago, ");
                strSql.AppendLine("   ParidadPago, ");
                strSql.AppendLine("   ValorGenerico, ");
                strSql.AppendLine("   LineaTipo, ");
                strSql.AppendLine("   idDoctoPag, ");
                strSql.AppendLine("   idDocto ");
                strSql.AppendLine("FROM DocumentoP ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtPagosDocto);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtPagosDocto;
        }

        /// <summary>
        /// Returns the products listed for one account in gen_tabcod under tipo
        /// 'IMP.COM.RUT_EXCEP'. Each entry whose codigo equals ctacte names a product in its texto
        /// column. The join then adds that product's unit and its AUX_VALOR1-20 and VALOR1-20
        /// columns. The result column holding the product code is named 'producto'.
        /// </summary>
        public DataTable SelectProductoServicio(string ctacte, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtProducto = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT g.texto 'producto', p.unidad, ");
                strSql.AppendLine("p.AUX_VALOR1, p.AUX_VALOR2, p.AUX_VALOR3, p.AUX_VALOR4, p.AUX_VALOR5, ");
                strSql.AppendLine("p.AUX_VALOR6, p.AUX_VALOR7, p.AUX_VALOR8, p.AUX_VALOR9, p.AUX_VALOR10, ");
                strSql.AppendLine("p.AUX_VALOR11, p.AUX_VALOR12, p.AUX_VALOR13, p.AUX_VALOR14, p.AUX_VALOR15, ");
                strSql.AppendLine("p.AUX_VALOR16, p.AUX_VALOR17, p.AUX_VALOR18, p.AUX_VALOR19, p.AUX_VALOR20, ");
                strSql.AppendLine("p.VALOR1, p.VALOR2, p.VALOR3, p.VALOR4, p.VALOR5, ");
                strSql.AppendLine("p.VALOR6, p.VALOR7, p.VALOR8, p.VALOR9, p.VALOR10, ");
                strSql.AppendLine("p.VALOR11, p.VALOR12, p.VALOR13, p.VALOR14, p.VALOR15, ");
                strSql.AppendLine("p.VALOR16, p.VALOR17, p.VALOR18, p.VALOR19, p.VALOR20 ");
                strSql.AppendLine("FROM gen_tabcod g ");
                // The inner join requires the same empresa on both sides and a producto row whose
                // code equals texto. Entries naming a product that does not exist for this company
                // are left out.
                strSql.AppendLine("INNER JOIN producto p ON g.empresa=p.empresa AND g.texto = p.producto ");
                strSql.AppendLine("WHERE g.EMPRESA = '$EMPRESA$' AND g.tipo = 'IMP.COM.RUT_EXCEP' AND g.codigo = '$CTACTE$' ");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$CTACTE$", EscapaTexto(ctacte));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtProducto);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtProducto;
        }

        /// <summary>
        /// Reads the configuration row of one document type, empty when the type does not exist. It
        /// includes the Analisis1-30, AnalisisE1-60, ProdAux1-20 and ProdValor1-20 columns, which
        /// InyectaDocumento compares between origin and destination types.
        /// </summary>
        public DataTable SelectTipoDocumento(string TipoDocto, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtTipoDocto = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();

                strSql.AppendLine("SELECT TipoDocto, TipoDoctoDte, LargoNumero, DoctoPropio, AsignaNumero, LargoSerie, SerieDocto, Local, Zona, CentroCosto, Comprador, ");
                strSql.AppendLine("FactorMonto, FactorMontoProyectado, FactorInventario, FactorInvProyectado, Analisis, ProdCentroCosto, ");
                strSql.AppendLine("ProdAux1, ProdAux2, ProdAux3, ProdAux4, ProdAux5, ProdAux6, ProdAux7, ProdAux8, ProdAux9, ProdAux10, ");
                strSql.AppendLine("ProdAux11, ProdAux12, ProdAux13, ProdAux14, ProdAux15, ProdAux16, ProdAux17, ProdAux18, ProdAux19, ProdAux20, ");
                strSql.AppendLine("ProdValor1, ProdValor2, ProdValor3, ProdValor4, ProdValor5, ProdValor6, ProdValor7, ProdValor8, ProdValor9, ProdValor10, ");
                strSql.AppendLine("ProdValor11, ProdValor12, ProdValor13, ProdValor14, ProdValor15, ProdValor16, ProdValor17, ProdValor18, ProdValor19, ProdValor20, ");
                strSql.AppendLine("Analisis1, Analisis2, Analisis3, Analisis4, Analisis5, Analisis6, Analisis7, Analisis8, Analisis9, Analisis10, ");
                strSql.AppendLine("Analisis11, Analisis12, Analisis13, Analisis14, Analisis15, Analisis16, Analisis17, Analisis18, Analisis19, Analisis20, ");
                strSql.AppendLine("Analisis21, Analisis22, Analisis23, Analisis24, Analisis25, Analisis26, Analisis27, Analisis28, Analisis29, Analisis30, ");
                strSql.AppendLine("AnalisisE1, AnalisisE2, AnalisisE3, AnalisisE4, AnalisisE5, AnalisisE6, AnalisisE7, AnalisisE8, AnalisisE9, AnalisisE10, ");
                strSql.AppendLine("AnalisisE11, AnalisisE12, AnalisisE13, AnalisisE14, AnalisisE15, AnalisisE16, AnalisisE17, AnalisisE18, AnalisisE19, AnalisisE20, ");
                strSql.AppendLine("AnalisisE21, AnalisisE22, AnalisisE23, AnalisisE24, AnalisisE25, AnalisisE26, AnalisisE27, AnalisisE28, AnalisisE29, AnalisisE30, ");
                strSql.AppendLine("AnalisisE31, AnalisisE32, AnalisisE33, AnalisisE34, AnalisisE35, AnalisisE36, AnalisisE37, AnalisisE38, AnalisisE39, AnalisisE40, ");
                strSql.AppendLine("AnalisisE41, AnalisisE42, AnalisisE43, AnalisisE44, AnalisisE45, AnalisisE46, AnalisisE47, AnalisisE48, AnalisisE49, AnalisisE50, ");
                strSql.AppendLine("AnalisisE51, AnalisisE52, AnalisisE53, AnalisisE54, AnalisisE55, AnalisisE56, AnalisisE57, AnalisisE58, AnalisisE59, AnalisisE60 ");
                strSql.AppendLine("FROM TipoDocumento ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TipoDocto = '$TIPODOCTO$' ");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtTipoDocto);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtTipoDocto;
        }

        /// <summary>
        /// Returns at most one IntegracionDoctosBAT row for the type and number. Among rows whose
        /// Correlativo equals the given one or is 0, the highest correlativo wins. With rows at 0
        /// and 57, asking for 57 returns the 57 row, while asking for 60 returns the 0 row.
        /// </summary>
        public DataTable SelectIntegraDoctosBat(String TipoDocto, String Numero, String Correlativo, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtIntegraDoctosBAT = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT TOP 1 TIPODOCTO, CORRELATIVO, NUMERO, ESTADO, ERROR, MENSAJE ");
                strSql.AppendLine("FROM IntegracionDoctosBAT ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TipoDocto = '$TIPODOCTO$' AND Numero = '$NUMERO$' ");
                // The OR lets a row stored with Correlativo 0 match whatever correlativo is
                // passed. The ORDER BY then ranks an exact positive match above it.
                strSql.AppendLine("AND (Correlativo = '$CORRELATIVO$' OR Correlativo = 0) ");
                strSql.AppendLine("ORDER BY correlativo DESC");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                strSql = strSql.Replace("$NUMERO$", EscapaTexto(Numero));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtIntegraDoctosBAT);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtIntegraDoctosBAT;
        }

        /// <summary>
        /// Reports whether a document of the given type exists, searched by correlativo, by number
        /// plus account, or by all three. It uses a direct SqlConnection and ExecuteScalar instead
        /// of syneNia.SQL. At least one of Correlativo and Numero must be non-empty; otherwise it
        /// stops before any database call, returns false and puts a fixed message in Msg.
        /// </summary>
        public bool SelectExisteDocto(String TipoDocto, String Correlativo, String CtaCte, out string Msg, String Numero = "")
        {
            StringBuilder strSql;
            Boolean bSelect = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT 1 ");
                strSql.AppendLine("FROM DOCUMENTO ");
                // $CORRELATIVO$, $NUMERO$ and $CTACTE$ are slots for whole AND clauses, not for
                // values. Each is filled below with a clause or with nothing, and an empty slot
                // leaves only harmless spaces.
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' $CORRELATIVO$ $NUMERO$ $CTACTE$");

                // The test compares with "" only, so a null argument counts as given. A null
                // Correlativo then produces the clause CORRELATIVO = ''.
                if (Correlativo == "" && Numero == "")
                    throw new Exception("Se debe indicar Correlativo o Numero obligatoriamente");

                // With a correlativo the search uses it. If Numero is also given, the number and
                // account clauses are added as well and the match is narrowed further.
                if (Correlativo != "")
                    strSql = strSql.Replace("$CORRELATIVO$", " AND CORRELATIVO = '" + EscapaTexto(Correlativo) + "' ");
                else
                    strSql = strSql.Replace("$CORRELATIVO$", "");

                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));

                // The account filter is added only together with the number. Example: Correlativo
                // "", Numero "100" and CtaCte "X" give AND NUMERO = '100' AND CTACTE = 'X'. A
                // search by correlativo alone ignores CtaCte.
                if (Numero != "")
                {
                    strSql = strSql.Replace("$CTACTE$", " AND CTACTE = '" + EscapaTexto(CtaCte) + "' ");
                    strSql = strSql.Replace("$NUMERO$", " AND NUMERO = '" + EscapaTexto(Numero) + "' ");
                }
                else
                {
                    strSql = strSql.Replace("$CTACTE$", "");
                    strSql = strSql.Replace("$NUMERO$", "");
                }


                // The using blocks dispose the command and the connection even when Open or
                // ExecuteScalar throws, which is why this method needs no open-connection flag.
                using (SqlConnection Conn = new SqlConnection(sConn))
                {
                    using (SqlCommand cmd = new SqlCommand(strSql.ToString(), Conn))
                    {
                        try
                        {
                            Conn.Open();
                            // ExecuteScalar returns the first column of the first row, here the
                            // constant 1, or null when no row matches. Existence therefore maps
                            // directly to true or false.
                            bSelect = (cmd.ExecuteScalar() != null) ? true : false;
                        }
                        catch (Exception ex)
                        {
                            throw ex;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Msg = ex.Message;
            }
            return bSelect;
        }


        /// <summary>
        /// Same search as the bool overload but run through syneNia.SQL, returning the matching
        /// rows (each a single 1) instead of a flag. An empty table means not found. bDummy only
        /// tells this overload apart from the bool one; passing it explicitly selects this version.
        /// </summary>
        public DataTable SelectExisteDocto(String TipoDocto, String Correlativo, String CtaCte, out string Msg, String Numero = "", bool bDummy = false)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtExisteDocto = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT 1 ");
                strSql.AppendLine("FROM DOCUMENTO ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' $CORRELATIVO$ $NUMERO$ $CTACTE$");

                if (Correlativo == "" && Numero == "")
                    throw new Exception("Se debe indicar Correlativo o Numero obligatoriamente");

                if (Correlativo != "")
                    strSql = strSql.Replace("$CORRELATIVO$", " AND CORRELATIVO = '" + EscapaTexto(Correlativo) + "' ");
                else
                    strSql = strSql.Replace("$CORRELATIVO$", "");

                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));

                if (Numero != "")
                {
                    strSql = strSql.Replace("$CTACTE$", " AND CTACTE = '" + EscapaTexto(CtaCte) + "' ");
                    strSql = strSql.Replace("$NUMERO$", " AND NUMERO = '" + EscapaTexto(Numero) + "' ");
                }
                else
                {
                    strSql = strSql.Replace("$CTACTE$", "");
                    strSql = strSql.Replace("$NUMERO$", "");
                }

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtExisteDocto);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtExisteDocto;
        }

        /// <summary>
        /// Decides in two steps whether a received document was already recorded. First it looks
        /// for a document of TipoDocto with the ORIGEN 'IMPORTACION COMPRAS' that
        /// ActualizaFechaAceptacion writes, and an ORIGEN_GLOSA exactly equal to 'DTE: &lt;DTE&gt;,
        /// Folio: &lt;Folio&gt;, RUT: &lt;Rut&gt;'. Only when none is found does it search
        /// documents of any 'Compras' type for the same account and folio.
        /// </summary>
        public bool SelectDocumentoProcesado(String TipoDocto, String DTE, String Rut, String Folio, String Total, out string Msg)
        {
            StringBuilder strSql;
            Boolean bSelect = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT COUNT(CORRELATIVO) ");
                strSql.AppendLine("FROM DOCUMENTO ");
                // RIGHT(NUMERO, LEN(folio)) compares only the last characters of NUMERO, as many
                // as the folio has. With Folio '123', a NUMERO of '000123' matches.
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND RIGHT(NUMERO,LEN('$FOLIO$')) = '$FOLIO$' AND CTACTE = '$RUT$' ");
                strSql.AppendLine("AND ORIGEN = 'IMPORTACION COMPRAS' AND ORIGEN_GLOSA = 'DTE: $DTE$, Folio: $FOLIO$, RUT: $RUT$' ");

                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$DTE$", EscapaTexto(DTE));
                strSql = strSql.Replace("$RUT$", EscapaTexto(Rut));
                strSql = strSql.Replace("$FOLIO$", EscapaTexto(Folio));
                strSql = strSql.Replace("$TOTAL$", Total.Replace(".", ""));

                using (SqlConnection Conn = new SqlConnection(sConn))
                {
                    using (SqlCommand cmd = new SqlCommand(strSql.ToString(), Conn))
                    {
                        try
                        {
                            Conn.Open();
                            // COUNT always yields exactly one row, so the scalar is never null and
                            // the cast to int applies directly.
                            bSelect = ((int)cmd.ExecuteScalar() > 0) ? true : false;
                        }
                        catch (Exception ex)
                        {
                            throw ex;
                        }
                    }
                }

                //Se valida tambian si el documento ya fue ingresado via manual

                if (bSelect)
                    Msg = "Documento ya procesado por Importación de Compras";
                else
                {
                    // Reached only when the first count was zero. This query ignores TipoDocto and
                    // ORIGEN. It matches documents whose type belongs to system 'Compras' and
                    // whose type code carries the DTE in its first three characters.
                    strSql = new StringBuilder();
                    strSql.AppendLine("SELECT COUNT(d.CORRELATIVO) ");
                    strSql.AppendLine("FROM DOCUMENTO d ");
                    strSql.AppendLine("INNER JOIN TIPODOCUMENTO t ON t.empresa=d.empresa AND t.tipodocto=d.tipodocto AND t.sistema = 'Compras' ");
                    // The first three characters of tipodoctodte are matched against the DTE as
                    // given and with a leading zero. For DTE '33', a tipodoctodte of '33' or '033'
                    // qualifies, and so does '0331', because only '033' is compared.
                    strSql.AppendLine("WHERE d.EMPRESA = '$EMPRESA$' AND LEFT(t.tipodoctodte,3) IN ('$DTE$', '0$DTE$') ");
                    // Both idCtacte and Ctacte must equal Rut, so a document whose two account
                    // columns differ is not found here.
                    strSql.AppendLine("AND d.idCtacte = '$RUT$' AND d.Ctacte = '$RUT$' ");
                    // Both sides are cut to the type's LargoNumero characters, the folio after
                    // left-padding with zeros. With LargoNumero 8 and Folio '123', the right side
                    // is RIGHT('00000000123', 8) = '00000123'. A stored numero ending in those
                    // eight characters matches.
                    strSql.AppendLine("AND RIGHT(d.numero, t.largoNumero) = RIGHT(REPLICATE('0',t.LargoNumero)+'$FOLIO$', t.LargoNumero) ");

                    strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                    strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                    strSql = strSql.Replace("$DTE$", EscapaTexto(DTE));
                    strSql = strSql.Replace("$RUT$", EscapaTexto(Rut));
                    strSql = strSql.Replace("$FOLIO$", EscapaTexto(Folio));
                    strSql = strSql.Replace("$TOTAL$", Total.Replace(".", ""));

                    using (SqlConnection Conn = new SqlConnection(sConn))
                    {
                        using (SqlCommand cmd = new SqlCommand(strSql.ToString(), Conn))
                        {
                            try
                            {
                                Conn.Open();
                                bSelect = ((int)cmd.ExecuteScalar() > 0) ? true : false;
                            }
                            catch (Exception ex)
                            {
                                throw ex;
                            }
                        }
                    }
                    // A true result always carries one of the two fixed messages, which tell which
                    // lookup found the document. False with a non-empty Msg means an exception was
                    // caught.
                    if (bSelect)
                        Msg = "Documento está ingresado en Raltaren";
                }
            }
            catch (Exception ex)
            {
                Msg = ex.Message;
            }
            return bSelect;
        }
        /// <summary>
        /// Runs the same two lookups on one syneNia.SQL object and returns the CORRELATIVO values
        /// found instead of a flag. The table holds the first lookup's rows when it has any,
        /// otherwise the second's. Msg tells which lookup matched, and an empty table with an empty
        /// Msg means neither did.
        /// </summary>
        public DataTable SelectDocumentoProcesado(String TipoDocto, String DTE, String Rut, String Folio, String Total, out string Msg, bool bDummy = false)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtDocProcesado = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT CORRELATIVO ");
                strSql.AppendLine("FROM DOCUMENTO ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND RIGHT(NUMERO,LEN('$FOLIO$')) = '$FOLIO$' AND CTACTE = '$RUT$' ");
                strSql.AppendLine("AND ORIGEN = 'IMPORTACION COMPRAS' AND ORIGEN_GLOSA = 'DTE: $DTE$, Folio: $FOLIO$, RUT: $RUT$' ");

                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$DTE$", EscapaTexto(DTE));
                strSql = strSql.Replace("$RUT$", EscapaTexto(Rut));
                strSql = strSql.Replace("$FOLIO$", EscapaTexto(Folio));
                strSql = strSql.Replace("$TOTAL$", Total.Replace(".", ""));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                // The connection is left open after this read so the second lookup can reuse the
                // same SQL object. The close happens once, after the if/else.
                oSql.Read(strSql.ToString(), out dtDocProcesado);

                //Se valida tambian si el documento ya fue ingresado via manual
                if (dtDocProcesado.Rows.Count > 0)
                    Msg = "Documento ya procesado por Importación de Compras";
                else
                {
                    strSql = new StringBuilder();
                    strSql.AppendLine("SELECT d.CORRELATIVO ");
                    strSql.AppendLine("FROM DOCUMENTO d ");
                    strSql.AppendLine("INNER JOIN TIPODOCUMENTO t ON t.empresa=d.empresa AND t.tipodocto=d.tipodocto AND t.sistema = 'Compras' ");
                    strSql.AppendLine("WHERE d.EMPRESA = '$EMPRESA$' AND LEFT(t.tipodoctodte,3) IN ('$DTE$', '0$DTE$') ");
                    strSql.AppendLine("AND d.idCtacte = '$RUT$' AND d.Ctacte = '$RUT$' ");
                    strSql.AppendLine("AND RIGHT(d.numero, t.largoNumero) = RIGHT(REPLICATE('0',t.LargoNumero)+'$FOLIO$', t.LargoNumero) ");

                    strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                    strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                    strSql = strSql.Replace("$DTE$", EscapaTexto(DTE));
                    strSql = strSql.Replace("$RUT$", EscapaTexto(Rut));
                    strSql = strSql.Replace("$FOLIO$", EscapaTexto(Folio));
                    strSql = strSql.Replace("$TOTAL$", Total.Replace(".", ""));

                    oSql.ConnectionOpen(sConn);
                    bCxconexion = true;
                    // Overwrites dtDocProcesado, so the empty first result is replaced by the
                    // second lookup's rows.
                    oSql.Read(strSql.ToString(), out dtDocProcesado);

                    if (dtDocProcesado.Rows.Count > 0)
                        Msg = "Documento está ingresado en Raltaren";
                }
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtDocProcesado;
        }

        /// <summary>
        /// Lists current, approved documents of one type whose PROVEEDOR is in ListCtaCte and that
        /// have at least one line above 0 with MontoAsignado below Total. The account column
        /// returned is CtaCte, or Proveedor when CtaCte is empty or NULL.
        /// </summary>
        public DataTable SelectOrdenxFactura(String TipoDocto, List<String> ListCtaCte, String TipoCtaCte, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtOrdenCompra = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT TipoDocto, Correlativo, (CASE WHEN CtaCte <> '' THEN CtaCte ELSE Proveedor END) CtaCte ");
                strSql.AppendLine("FROM DOCUMENTO ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TipoDocto = '$TIPODOCTO$' AND Proveedor IN ($PROVEEDOR$) AND Vigencia = 'S' AND Aprobacion = 'S' AND ");
                // TOP 1 does not change the EXISTS result, which is true as soon as one qualifying
                // line exists.
                strSql.AppendLine("	   EXISTS (SELECT TOP 1 '1' FROM DOCUMENTOD DD WHERE DD.EMPRESA = DOCUMENTO.EMPRESA AND DD.TipoDocto = DOCUMENTO.TipoDocto AND DD.Correlativo = DOCUMENTO.Correlativo AND DD.MontoAsignado < DD.Total AND DD.LINEA > 0) ");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                // ConvertAll escapes each account, and Join plus the outer quotes yields 'A', 'B'
                // for A and B. An empty list gives '' and the filter becomes Proveedor IN (''), so
                // only documents with an empty Proveedor can match.
                strSql = strSql.Replace("$PROVEEDOR$", "'" + String.Join("', '", ListCtaCte.ConvertAll(EscapaTexto)) + "'");

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtOrdenCompra);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtOrdenCompra;
        }

        /// <summary>
        /// Takes the next correlativo for a document type by bumping
        /// TipoDocumento.CorrelativoActual and returns the new value. It returns 0 when the first
        /// step fails.
        /// </summary>
        public int SelectNewCorrelativo(String TipoDocto, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtTipoDocto = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            double iRet = 0;
            int iCorrelativo = 0;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("Update TipoDocumento Set CorrelativoActual = CorrelativoActual + 1 ");
                // OUTPUT deleted returns the counter as it was before the increment, within the
                // same statement. If CorrelativoActual was 41, the row becomes 42 and the output
                // row holds 41.
                strSql.AppendLine("Output deleted.CorrelativoActual ");
                strSql.AppendLine("Where Empresa = '$EMPRESA$' and TipoDocto = '$TIPODOCTO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));


                oSql.ConnectionOpen(sConn);
                bCxconexion = true;

                dtTipoDocto = new DataTable();
                // Read is used for this UPDATE because the OUTPUT clause makes the statement
                // return a result set. This first statement runs outside any explicit transaction.
                oSql.Read(strSql.ToString(), out dtTipoDocto);

                oSql.ConnectionClose();
                bCxconexion = false;

                // The old value plus one equals what the row now holds: 41 read back gives 42. No
                // output row means the type does not exist for this company, and that is reported
                // through the exception message.
                if (dtTipoDocto.Rows.Count > 0)
                    iCorrelativo = Convert.ToInt32(dtTipoDocto.Rows[0][0].ToString()) + 1;
                else
                    throw new Exception("No se ha podido definir el nuevo correlativo para el documento");


                // A fresh SQL object and a new connection are used for the second statement.
                oSql = new SQL();
                strSql = new StringBuilder();
                strSql.AppendLine("Update TipoDocumento ");
                strSql.AppendLine("Set  CorrelativoActual = '$CORRELATIVO$' ");
                // This UPDATE writes iCorrelativo only where CorrelativoActual already equals it.
                // With the numbers above, the row holds 42 and is set to 42 again. A row that
                // another increment has moved past is left as it is.
                strSql.AppendLine("Where Empresa = '$EMPRESA$' And TipoDocto = '$TIPODOCTO$' And CorrelativoActual = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$CORRELATIVO$", iCorrelativo.ToString());
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));

                oSql.ConnectionOpen(sConn);
                oSql.BeginTransaction();
                oSql.Write(strSql.ToString(), out iRet);
                oSql.Commit();
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                {
                    oSql.ConnectionClose();
                    oSql.Rollback();
                }

                Msg = ex.Message;
            }
            // If the failure happens during the second statement, iCorrelativo already holds the
            // new value and is returned together with a non-empty Msg.
            return iCorrelativo;
        }

        /// <summary>
        /// Returns true when the document exists and at least one of its lines above 0 has
        /// CANTIDADASIGNADA &gt; 0. It returns false both when nothing is assigned and when the
        /// query fails; only the failure sets Msg.
        /// </summary>
        public bool SelectCantAsignada(String TipoDocto, String Correlativo, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtDocto = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Boolean bSelect = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT '1' ");
                strSql.AppendLine("FROM DOCUMENTO ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = '$CORRELATIVO$' AND ");
                // The EXISTS subquery repeats the document key instead of correlating with the
                // outer row. Both are filled by the same Replace calls, so they always refer to
                // the same document.
                strSql.AppendLine("	  EXISTS (SELECT CORRELATIVO ");
                strSql.AppendLine("			  FROM DOCUMENTOD ");
                strSql.AppendLine("			  WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = '$CORRELATIVO$' AND LINEA > 0 AND CANTIDADASIGNADA > 0) ");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtDocto);
                oSql.ConnectionClose();
                bCxconexion = false;

                if (dtDocto.Rows.Count > 0)
                    bSelect = true;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return bSelect;
        }

        /// <summary>
        /// Removes one document from the four staging tables: header, lines, payments and values.
        /// The four deletes run between BeginTransaction and Commit on one connection, and if any
        /// of them throws, the catch calls Rollback before closing. A DELETE that matches no rows
        /// is not an error, so a missing document still yields true.
        /// </summary>
        public bool DeleteDocumentos_Gen(String Correlativo, string TipoDocto, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            StringBuilder strSql;
            Boolean bTran = false;
            Boolean bSelect = false;
            double iRet = 0;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("Delete Gen_Documento ");
                strSql.AppendLine("Where Empresa = '$EMPRESA$' And TipoDocto = '$TIPODOCTO$' And Correlativo = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));

                oSql.ConnectionOpen(sConn);
                // bTran is set before BeginTransaction, so a failure in BeginTransaction itself
                // also makes the catch call Rollback and close.
                bTran = true;
                oSql.BeginTransaction();

                oSql.Write(strSql.ToString(), out iRet);

                strSql = new StringBuilder();
                strSql.AppendLine("DELETE Gen_DocumentoD ");
                strSql.AppendLine("Where Empresa = '$EMPRESA$' And TipoDocto = '$TIPODOCTO$' And Correlativo = '$CORRELATIVO$'");

                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                oSql.Write(strSql.ToString(), out iRet);

                strSql = new StringBuilder();
                strSql.AppendLine("DELETE Gen_DocumentoP ");
                strSql.AppendLine("Where Empresa = '$EMPRESA$' And TipoDocto = '$TIPODOCTO$' And Correlativo = '$CORRELATIVO$'");

                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                oSql.Write(strSql.ToString(), out iRet);

                strSql = new StringBuilder();
                strSql.AppendLine("DELETE Gen_DocumentoV ");
                strSql.AppendLine("Where Empresa = '$EMPRESA$' And TipoDocto = '$TIPODOCTO$' And Correlativo = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                oSql.Write(strSql.ToString(), out iRet);

                oSql.Commit();
                oSql.ConnectionClose();
                bTran = false;
                // The success flag is set only after Commit and ConnectionClose have returned.
                bSelect = true;
            }
            catch (Exception ex)
            {
                if (bTran)
                {
                    oSql.Rollback();
                    oSql.ConnectionClose();
                }
                Msg = ex.Message;
            }
            return bSelect;
        }

        /// <summary>
        /// Copies a Documento object with its lines, payments and values into GEN_DOCUMENTO,
        /// GEN_DOCUMENTOD, GEN_DOCUMENTOP and GEN_DOCUMENTOV. First, for each distinct
        /// origin/destination type pair among the lines, it checks that the destination type
        /// requires no analysis flag the origin lacks, and throws before writing if it does. Then
        /// all inserts run on one connection inside one transaction, and true is returned only
        /// after Commit.
        /// </summary>
        public bool InyectaDocumento(Documento oDocumento, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            StringBuilder strSqlDocto, strSqlDetalle, strSqlPago, strSqlValores, strSql, strSqlAnalisis;
            DataTable dtDtaSql;
            Boolean bInserta = false;
            Boolean bCxconexion = false;
            double iRet = 0;
            Msg = "";

            try
            {
                // The connection opened here serves both the validation reads and the later
                // transaction, so the whole method uses a single session.
                oSql.ConnectionOpen(sConn);
                bCxconexion = true;

                strSqlAnalisis = new StringBuilder();
                // The template selects from the destination and origin type rows with WHERE 1=2,
                // which by itself returns nothing. The loop below appends OR conditions, so a row
                // comes back only if one of them holds. If either type row is missing, the cross
                // product is empty and the pair passes.
                strSqlAnalisis.AppendLine("SELECT 'problema con análisis' FROM (SELECT * FROM TipoDocumento WHERE empresa = '$EMPRESA$' and tipodocto = '$DESTINO$') d, (SELECT * FROM TipoDocumento WHERE empresa = '$EMPRESA$' and tipodocto = '$ORIGEN$') o WHERE 1=2 ");
                strSqlAnalisis = strSqlAnalisis.Replace("$EMPRESA$", this.sEmpresa);
                strSqlAnalisis = strSqlAnalisis.Replace("$TipoDocto$", EscapaTexto(oDocumento.TipoDocto));

                // Pairs are keyed as 'origin#destination', so each pair is queried once however
                // many lines share it. Lines A→B, A→B and C→B produce two queries.
                List<String> ListTipoDocto = new List<String>();

                foreach (Documento_D oDetalle in oDocumento.ListDetalle)
                {
                    if (!ListTipoDocto.Contains(oDetalle.TipoDoctoOrigen + "#" + oDetalle.TipoDocto))
                    {
                        ListTipoDocto.Add(oDetalle.TipoDoctoOrigen + "#" + oDetalle.TipoDocto);

                        strSql = new StringBuilder();
                        strSql.AppendLine(strSqlAnalisis.ToString());
                        strSql = strSql.Replace("$DESTINO$", EscapaTexto(oDetalle.TipoDocto));
                        strSql = strSql.Replace("$ORIGEN$", EscapaTexto(oDetalle.TipoDoctoOrigen));

                        // For these flags, 'S' in the destination needs 'S' in the origin.
                        // COALESCE reads NULL as '', so d.ANALISISE3 = 'S' with o.ANALISISE3 NULL
                        // returns a row and stops the copy.
                        for (int i = 1; i <= 60; i++)
                            strSql.AppendLine("OR (COALESCE(d.ANALISISE" + i + ",'') = 'S' AND COALESCE(o.ANALISISE" + i + ",'') <> 'S') ");

                        for (int i = 1; i <= 20; i++)
                            strSql.AppendLine("OR (COALESCE(d.ANALISIS" + i + ",'') = 'S' AND COALESCE(o.ANALISIS" + i + ",'') <> 'S') ");

                        // ProdAux and ProdValor are compared as numbers instead of 'S' flags, with
                        // NULL read as 0. A destination value of 2 requires the origin to hold 2
                        // as well.
                        for (int i = 1; i <= 20; i++)
                            strSql.AppendLine("OR (COALESCE(d.ProdAux" + i + ",0) = 2 AND COALESCE(o.ProdAux" + i + ",0) <> 2) ");

                        for (int i = 1; i <= 20; i++)
                            strSql.AppendLine("OR (COALESCE(d.ProdValor" + i + ",0) = 2 AND COALESCE(o.ProdValor" + i + ",0) <> 2) ");

                        dtDtaSql = null;
                        oSql.Read(strSql.ToString(), out dtDtaSql);
                        // Any returned row means at least one flag mismatch. The exception message
                        // names both types, and no transaction has begun yet, so nothing has been
                        // written.
                        if (dtDtaSql.Rows.Count > 0)
                            throw new Exception("El Tipo de documento Destino " + oDetalle.TipoDocto + " tiene algunos análisis definidos que el Tipo Origen " + oDetalle.TipoDoctoOrigen + " no tiene, no podrá integrar entre ambos.");
                    }
                }

                //Inyecciona Full Documento
                strSqlDocto = new StringBuilder();
                // Placeholders are delimited by $ on both sides, so replacing $Total$ cannot touch
                // $TotalIngreso$ and $Bodega$ cannot touch $Bodega2$; new placeholders must keep
                // that form. Every value is quoted in the template, so numbers travel as string
                // literals that the server converts to the column types.
                strSqlDocto.AppendLine("Insert Into GEN_DOCUMENTO ");
                strSqlDocto.AppendLine("(Empresa, TipoDocto, Correlativo, CtaCte, Numero, Fecha, Proveedor, Cliente, Bodega, Bodega2, Local, Comprador, ");
                strSqlDocto.AppendLine("Vendedor, CentroCosto, FechaVcto, ListaPrecio, Analisis, Zona, TipoCta, Moneda, Paridad, RefTipoDocto, RefCorrelativo, ");
                strSqlDocto.AppendLine("ReferenciaExterna, Neto, SubTotal, Total, NetoIngreso, SubTotalIngreso, TotalIngreso, Centraliza, Valoriza, Costeo, Aprobacion, ");
                strSqlDocto.AppendLine("TipoComprobante, NroComprobante, FechaComprobante, PeriodoLibro, FactorMonto, FactorMontoProyectado, TipoCtaCte, IdCtaCte, Glosa, ");
                strSqlDocto.AppendLine("Comentario1, Comentario2, Comentario3, Comentario4, Estado, FechaEstado, NroMensaje, Vigencia, Emitido, PorcentajeAsignado, Adjuntos, ");
                strSqlDocto.AppendLine("Direccion, Ciudad, Comuna, EstadoDir, Pais, Contacto, FechaModif, FechaUModif, UsuarioModif, ComisionCantidad, ComisionLPrecio, ");
                strSqlDocto.AppendLine("ComisionMonto, Hora, Caja, Pago, Donacion, IdApertura, DrCondPago, PorcDr1, PorcDr2, PorcDr3, PorcDr4, Multipagina, NetoBimoneda, ");
                strSqlDocto.AppendLine("SubtotalBimoneda, TotalBimoneda, ParidadBimoneda, ParidadAdic, ");
                strSqlDocto.AppendLine("AnalisisE1, AnalisisE2, AnalisisE3, AnalisisE4, UsuarioAprueba, ANALISISE5, ANALISISE6, ANALISISE7, ANALISISE8, ANALISISE9, ANALISISE10, ");
                strSqlDocto.AppendLine("ANALISISE11, ANALISISE12, ANALISISE13, ANALISISE14, ANALISISE15,ANALISISE16,ANALISISE17,ANALISISE18,ANALISISE19,ANALISISE20, ");
                strSqlDocto.AppendLine("IdFolioSucursal, SUPER_DR, usuariocierre, FechaCierre, AnalisisE21, AnalisisE22,");
                strSqlDocto.AppendLine("AnalisisE23, AnalisisE24, AnalisisE25, AnalisisE26, AnalisisE27, AnalisisE28, AnalisisE29, AnalisisE30, FechaAprueba)");
                strSqlDocto.AppendLine("VALUES ");
                // Each VALUES placeholder lines up by position with the column list above. Adding
                // a column means adding its placeholder at the same position and a matching
                // Replace call further down.
                strSqlDocto.AppendLine("('$Empresa$', '$TipoDocto$', '$Correlativo$', '$CtaCte$', '$Numero$', '$Fecha$', '$Proveedor$', '$Cliente$', '$Bodega$', '$Bodega2$', '$Local$', '$Comprador$', ");
                strSqlDocto.AppendLine("'$Vendedor$', '$CentroCosto$', '$FechaVcto$', '$ListaPrecio$', '$Analisis$', '$Zona$', '$TipoCta$', '$Moneda$', '$Paridad$', '$RefTipoDocto$', '$RefCorrelativo$', ");
                strSqlDocto.AppendLine("'$ReferenciaExterna$', '$Neto$', '$SubTotal$', '$Total$', '$NetoIngreso$', '$SubTotalIngreso$', '$TotalIngreso$', '$Centraliza$', '$Valoriza$', ");
                strSqlDocto.AppendLine("'$Costeo$', '$Aprobacion$', '$TipoComprobante$', '$NroComprobante$', '$FechaComprobante$', '$PeriodoLibro$', '$FactorMonto$', '$FactorMontoProyectado$', ");
                strSqlDocto.AppendLine("'$TipoCtaCte$', '$IdCtaCte$', '$Glosa$', '$Comentario1$', '$Comentario2$', '$Comentario3$', '$Comentario4$', '$Estado$', '$FechaEstado$', '$NroMensaje$', ");
                strSqlDocto.AppendLine("'$Vigencia$', '$Emitido$', '$PorcentajeAsignado$', '$Adjuntos$', '$Direccion$', '$Ciudad$', '$Comuna$', '$EstadoDir$', '$Pais$', '$Contacto$', '$FechaModif$', ");
                strSqlDocto.AppendLine("'$FechaUModif$', '$UsuarioModif$', '$ComisionCantidad$', '$ComisionLPrecio$', '$ComisionMonto$', '$Hora$', '$Caja$', '$Pago$', '$Donacion$', '$IdApertura$', ");
                strSqlDocto.AppendLine("'$DrCondPago$', '$PorcDr1$', '$PorcDr2$', '$PorcDr3$', '$PorcDr4$', '$Multipagina$', '$NetoBimoneda$', '$SubtotalBimoneda$', '$TotalBimoneda$', '$ParidadBimoneda$', ");
                strSqlDocto.AppendLine("'$ParidadAdic$', '$AnalisisE1$', '$AnalisisE2$', '$AnalisisE3$', '$AnalisisE4$', '$UsuarioAprueba$', '$ANALISISE5$', '$ANALISISE6$', '$ANALISISE7$', '$ANALISISE8$', '$ANALISISE9$', ");
                strSqlDocto.AppendLine("'$ANALISISE10$', '$ANALISISE11$', '$ANALISISE12$', '$ANALISISE13$', '$ANALISISE14$', '$ANALISISE15$', '$ANALISISE16$', '$ANALISISE17$', '$ANALISISE18$', '$ANALISISE19$', ");
                strSqlDocto.AppendLine("'$ANALISISE20$', '$IdFolioSucursal$', '$SUPER_DR$', '$usuariocierre$', '$FechaCierre$', '$AnalisisE21$', '$AnalisisE22$', '$AnalisisE23$', '$AnalisisE24$', ");
                strSqlDocto.AppendLine("'$AnalisisE25$', '$AnalisisE26$', '$AnalisisE27$', '$AnalisisE28$', '$AnalisisE29$', '$AnalisisE30$', '$FechaAprueba$') ");

                //Detalle
                strSqlDetalle = new StringBuilder();
                strSqlDetalle.AppendLine("Insert Into GEN_DOCUMENTOD ");
                strSqlDetalle.AppendLine("(Empresa, TipoDocto, Correlativo, Secuencia, Linea, Producto, Cantidad, Precio, PorcentajeDR, SubTotal, Impuesto, Neto, DRGlobal, Costo, ");
                strSqlDetalle.AppendLine("Total, PrecioAjustado, UnidadIngreso, CantidadIngreso, PrecioIngreso, SubTotalIngreso, ImpuestoIngreso, NetoIngreso, DRGlobalIngreso, ");
                strSqlDetalle.AppendLine("TotalIngreso, Serie, Lote, FechaVcto, TipoDoctoOrigen, CorrelativoOrigen, SecuenciaOrigen, Bodega, CentroCosto, Proceso, FactorInventario, ");
                strSqlDetalle.AppendLine("FactorInvProyectado, FechaEntrega, CantidadAsignada, Fecha, Nivel, SecciaProceso, Comentario, Vigente, FechaModif, ");
                strSqlDetalle.AppendLine("AUX_VALOR1,  AUX_VALOR2,  AUX_VALOR3,  AUX_VALOR4,  AUX_VALOR5,  AUX_VALOR6,  AUX_VALOR7,  AUX_VALOR8,  AUX_VALOR9,  AUX_VALOR10, ");
                strSqlDetalle.AppendLine("AUX_VALOR11, AUX_VALOR12, AUX_VALOR13, AUX_VALOR14, AUX_VALOR15, AUX_VALOR16, AUX_VALOR17, AUX_VALOR18, AUX_VALOR19, AUX_VALOR20, ");
                strSqlDetalle.AppendLine("VALOR1,  VALOR2,  VALOR3,  VALOR4,  VALOR5,  VALOR6,  VALOR7,  VALOR8,  VALOR9,  VALOR10, ");
                strSqlDetalle.AppendLine("VALOR11, VALOR12, VALOR13, VALOR14, VALOR15, VALOR16, VALOR17, VALOR18, VALOR19, VALOR20, ");
                strSqlDetalle.AppendLine("Analisis1,  Analisis2,  Analisis3,  Analisis4,  Analisis5,  Analisis6,  Analisis7,  Analisis8,  Analisis9,  Analisis10, ");
                strSqlDetalle.AppendLine("Analisis11, Analisis12, Analisis13, Analisis14, Analisis15, Analisis16, Analisis17, Analisis18, Analisis19, Analisis20, ");
                strSqlDetalle.AppendLine("Analisis21, Analisis22, Analisis23, Analisis24, Analisis25, Analisis26, Analisis27, Analisis28, Analisis29, Analisis30,");
                strSqlDetalle.AppendLine("CUP, Ubicacion, Ubicacion2, Cuenta, RFGrupo1, RFGrupo2, RFGrupo3, Estado_Prod, Placa, Transportista, TipoPallet, TipoCaja, ");
                strSqlDetalle.AppendLine("FactorImpto, SeriePrint, PrecioBimoneda, SubtotalBimoneda, ImpuestoBimoneda, NetoBimoneda, DrGlobalBimoneda, TotalBimoneda, PrecioListaP, ");
                strSqlDetalle.AppendLine("UniMedDynamic, ProdAlias, FechaVigenciaLp, LoteDestino, SerieDestino, DoctoOrigenVal, ");
                strSqlDetalle.AppendLine("DRGlobal1, DRGlobal2, DRGlobal3, DRGlobal4, DRGlobal5, DRGlobal1Ingreso, DRGlobal2Ingreso, DRGlobal3Ingreso, DRGlobal4Ingreso, DRGlobal5Ingreso, ");
                strSqlDetalle.AppendLine("DRGlobal1Bimoneda, DRGlobal2Bimoneda, DRGlobal3Bimoneda, DRGlobal4Bimoneda, DRGlobal5Bimoneda, ");
                strSqlDetalle.AppendLine("PorcentajeDr2, PorcentajeDr3, PorcentajeDr4, PorcentajeDr5, ValPorcentajeDr1, ValPorcentajeDr2, ValPorcentajeDr3, ValPorcentajeDr4, ValPorcentajeDr5, ");
                strSqlDetalle.AppendLine("ValPorcentajeDr1Ingreso, ValPorcentajeDr2Ingreso, ValPorcentajeDr3Ingreso, ValPorcentajeDr4Ingreso, ValPorcentajeDr5Ingreso, ");
                strSqlDetalle.AppendLine("ValPorcentajeDr1Bimoneda, ValPorcentajeDr2Bimoneda, ValPorcentajeDr3Bimoneda, ValPorcentajeDr4Bimoneda, ValPorcentajeDr5Bimoneda, ");
                strSqlDetalle.AppendLine("CostoBimoneda, CupBimoneda, MontoAsignado, Receta)");
                strSqlDetalle.AppendLine("values ");
                strSqlDetalle.AppendLine("('$Empresa$', '$TipoDocto$', '$Correlativo$', '$Secuencia$', '$Linea$', '$Producto$', '$Cantidad$', '$Precio$', '$PorcentajeDR$', '$SubTotal$', '$Impuesto$', '$Neto$', '$DRGlobal$', '$Costo$', ");
                strSqlDetalle.AppendLine("'$Total$', '$PrecioAjustado$', '$UnidadIngreso$', '$CantidadIngreso$', '$PrecioIngreso$', '$SubTotalIngreso$', '$ImpuestoIngreso$', '$NetoIngreso$', '$DRGlobalIngreso$', ");
                strSqlDetalle.AppendLine("'$TotalIngreso$', '$Serie$', '$Lote$', '$FechaVcto$', '$TipoDoctoOrigen$', '$CorrelativoOrigen$', '$SecuenciaOrigen$', '$Bodega$', '$CentroCosto$', '$Proceso$', '$FactorInventario$', ");
                strSqlDetalle.AppendLine("'$FactorInvProyectado$', '$FechaEntrega$', '$CantidadAsignada$', '$Fecha$', '$Nivel$', '$SecciaProceso$', '$Comentario$', '$Vigente$', '$FechaModif$', ");
                strSqlDetalle.AppendLine("'$AUX_VALOR1$',  '$AUX_VALOR2$',  '$AUX_VALOR3$',  '$AUX_VALOR4$',  '$AUX_VALOR5$',  '$AUX_VALOR6$',  '$AUX_VALOR7$',  '$AUX_VALOR8$',  '$AUX_VALOR9$',  '$AUX_VALOR10$', ");
                strSqlDetalle.AppendLine("'$AUX_VALOR11$', '$AUX_VALOR12$', '$AUX_VALOR13$', '$AUX_VALOR14$', '$AUX_VALOR15$', '$AUX_VALOR16$', '$AUX_VALOR17$', '$AUX_VALOR18$', '$AUX_VALOR19$', '$AUX_VALOR20$', ");
                strSqlDetalle.AppendLine("'$VALOR1$',  '$VALOR2$',  '$VALOR3$',  '$VALOR4$',  '$VALOR5$',  '$VALOR6$',  '$VALOR7$',  '$VALOR8$',  '$VALOR9$',  '$VALOR10$', ");
                strSqlDetalle.AppendLine("'$VALOR11$', '$VALOR12$', '$VALOR13$', '$VALOR14$', '$VALOR15$', '$VALOR16$', '$VALOR17$', '$VALOR18$', '$VALOR19$', '$VALOR20$', ");
                strSqlDetalle.AppendLine("'$Analisis1$',  '$Analisis2$',  '$Analisis3$',  '$Analisis4$',  '$Analisis5$',  '$Analisis6$',  '$Analisis7$',  '$Analisis8$',  '$Analisis9$',  '$Analisis10$', ");
                strSqlDetalle.AppendLine("'$Analisis11$', '$Analisis12$', '$Analisis13$', '$Analisis14$', '$Analisis15$', '$Analisis16$', '$Analisis17$', '$Analisis18$', '$Analisis19$', '$Analisis20$', ");
                strSqlDetalle.AppendLine("'$Analisis21$', '$Analisis22$', '$Analisis23$', '$Analisis24$', '$Analisis25$', '$Analisis26$', '$Analisis27$', '$Analisis28$', '$Analisis29$', '$Analisis30$',");
                strSqlDetalle.AppendLine("'$CUP$', '$Ubicacion$', '$Ubicacion2$', '$Cuenta$', '$RFGrupo1$', '$RFGrupo2$', '$RFGrupo3$', '$Estado_Prod$', '$Placa$', '$Transportista$', '$TipoPallet$', '$TipoCaja$', ");
                strSqlDetalle.AppendLine("'$FactorImpto$', '$SeriePrint$', '$PrecioBimoneda$', '$SubtotalBimoneda$', '$ImpuestoBimoneda$', '$NetoBimoneda$', '$DrGlobalBimoneda$', '$TotalBimoneda$', '$PrecioListaP$', ");
                strSqlDetalle.AppendLine("'$UniMedDynamic$', '$ProdAlias$', '$FechaVigenciaLp$', '$LoteDestino$', '$SerieDestino$', '$DoctoOrigenVal$', ");
                strSqlDetalle.AppendLine("'$DRGlobal1$', '$DRGlobal2$', '$DRGlobal3$', '$DRGlobal4$', '$DRGlobal5$', '$DRGlobal1Ingreso$', '$DRGlobal2Ingreso$', '$DRGlobal3Ingreso$', '$DRGlobal4Ingreso$', '$DRGlobal5Ingreso$', ");
                strSqlDetalle.AppendLine("'$DRGlobal1Bimoneda$', '$DRGlobal2Bimoneda$', '$DRGlobal3Bimoneda$', '$DRGlobal4Bimoneda$', '$DRGlobal5Bimoneda$', ");
                strSqlDetalle.AppendLine("'$PorcentajeDr2$', '$PorcentajeDr3$', '$PorcentajeDr4$', '$PorcentajeDr5$', '$ValPorcentajeDr1$', '$ValPorcentajeDr2$', '$ValPorcentajeDr3$', '$ValPorcentajeDr4$', '$ValPorcentajeDr5$', ");
                strSqlDetalle.AppendLine("'$ValPorcentajeDr1Ingreso$', '$ValPorcentajeDr2Ingreso$', '$ValPorcentajeDr3Ingreso$', '$ValPorcentajeDr4Ingreso$', '$ValPorcentajeDr5Ingreso$', ");
                strSqlDetalle.AppendLine("'$ValPorcentajeDr1Bimoneda$', '$ValPorcentajeDr2Bimoneda$', '$ValPorcentajeDr3Bimoneda$', '$ValPorcentajeDr4Bimoneda$', '$ValPorcentajeDr5Bimoneda$', ");
                strSqlDetalle.AppendLine("'$CostoBimoneda$', '$CupBimoneda$', '$MontoAsignado$', '$Receta$')");

                //pagos
                strSqlPago = new StringBuilder();
                strSqlPago.AppendLine("Insert Into GEN_DOCUMENTOP ");
                strSqlPago.AppendLine("(Empresa, TipoDocto, Correlativo, Linea, CodigoPago, TipoPago, FechaVcto, Monto, MontoIngreso, TipoDoctoPago, NroDoctoPago, ");
                strSqlPago.AppendLine("Cuenta, MontoBimoneda, AjusteBimoneda, Entidad, NumAutoriza, CuentaPago, FechaVctoTarjeta, PropietarioTarjeta, FechaVctoDocto, RutComprador, RutGirador,");
                strSqlPago.AppendLine("MonedaPago, MontoPago, ParidadPago, ValorGenerico, LineaTipo)");
                strSqlPago.AppendLine("values ");
                strSqlPago.AppendLine("('$Empresa$', '$TipoDocto$', '$Correlativo$', '$Linea$', '$CodigoPago$', '$TipoPago$', '$FechaVcto$', '$Monto$', '$MontoIngreso$', '$TipoDoctoPago$', '$NroDoctoPago$',");
                strSqlPago.AppendLine("'$Cuenta$', '$MontoBimoneda$', '$AjusteBimoneda$', '$Entidad$', '$NumAutoriza$', '$CuentaPago$', '$FechaVctoTarjeta$', '$PropietarioTarjeta$', '$FechaVctoDocto$',");
                strSqlPago.AppendLine("'$RutComprador$', '$RutGirador$', '$MonedaPago$', '$MontoPago$', '$ParidadPago$', '$ValorGenerico$', '$LineaTipo$')");

                //Valores
                strSqlValores = new StringBuilder();
                strSqlValores.AppendLine("Insert Into GEN_DOCUMENTOV ");
                strSqlValores.AppendLine("(Empresa, TipoDocto, Correlativo, Nombre, Orden, Factor, Monto, MontoIngreso, Ajuste, AjusteIngreso, Texto, ");
                strSqlValores.AppendLine("Porcentaje, MontoBimoneda, AjusteBimoneda)");
                strSqlValores.AppendLine("values ");
                strSqlValores.AppendLine("('$Empresa$', '$TipoDocto$', '$Correlativo$', '$Nombre$', '$Orden$', '$Factor$', '$Monto$', '$MontoIngreso$', '$Ajuste$', '$AjusteIngreso$', '$Texto$', ");
                strSqlValores.AppendLine("'$Porcentaje$', '$MontoBimoneda$', '$AjusteBimoneda$')");

                //************************* CONSTRUYE ************************** 
                oSql.BeginTransaction();

                // ********* ENCABEZADO DE DOCUMENTOS
                strSql = new StringBuilder();
                // The transaction begins only after all four templates are built and every type
                // pair has passed validation. From here on, any exception makes the catch roll
                // back every insert already run.
                strSql.AppendLine(strSqlDocto.ToString());
                // The header takes the company from this instance. Lines, payments and values
                // below take it from each item's own Empresa property.
                strSql = strSql.Replace("$Empresa$", this.sEmpresa);
                strSql = strSql.Replace("$TipoDocto$", EscapaTexto(oDocumento.TipoDocto));
                strSql = strSql.Replace("$Correlativo$", oDocumento.Correlativo.ToString());
                strSql = strSql.Replace("$CtaCte$", EscapaTexto(oDocumento.CtaCte));
                strSql = strSql.Replace("$Numero$", EscapaTexto(oDocumento.Numero));
                // Dates are sent as the current culture's short date text, without time, and the
                // server parses that text. The stored date therefore depends on the client culture
                // and the server's date settings reading the format the same way.
                strSql = strSql.Replace("$Fecha$", oDocumento.Fecha.ToShortDateString());
                strSql = strSql.Replace("$Proveedor$", EscapaTexto(oDocumento.Proveedor));
                strSql = strSql.Replace("$Cliente$", EscapaTexto(oDocumento.Cliente));
                strSql = strSql.Replace("$Bodega$", EscapaTexto(oDocumento.Bodega));
                strSql = strSql.Replace("$Bodega2$", EscapaTexto(oDocumento.Bodega2));
                strSql = strSql.Replace("$Local$", EscapaTexto(oDocumento.Local));
                strSql = strSql.Replace("$Comprador$", EscapaTexto(oDocumento.Comprador));
                strSql = strSql.Replace("$Vendedor$", EscapaTexto(oDocumento.Vendedor));
                strSql = strSql.Replace("$CentroCosto$", EscapaTexto(oDocumento.CentroCosto));
                strSql = strSql.Replace("$FechaVcto$", oDocumento.FechaVcto.ToShortDateString());
                strSql = strSql.Replace("$ListaPrecio$", EscapaTexto(oDocumento.ListaPrecio));
                strSql = strSql.Replace("$Analisis$", EscapaTexto(oDocumento.Analisis));
                strSql = strSql.Replace("$Zona$", EscapaTexto(oDocumento.Zona));
                strSql = strSql.Replace("$TipoCta$", EscapaTexto(oDocumento.TipoCta));
                strSql = strSql.Replace("$Moneda$", EscapaTexto(oDocumento.Moneda));
                // Numbers go through ToString() in the current culture with any comma turned into
                // a dot. Under a comma-decimal culture, 1234,5 becomes 1234.5 as SQL expects,
                // because the default format adds no group separators.
                strSql = strSql.Replace("$Paridad$", oDocumento.Paridad.ToString().Replace(",", "."));
                strSql = strSql.Replace("$RefTipoDocto$", EscapaTexto(oDocumento.RefTipoDocto));
                strSql = strSql.Replace("$RefCorrelativo$", oDocumento.RefCorrelativo.ToString());
                strSql = strSql.Replace("$ReferenciaExterna$", EscapaTexto(oDocumento.ReferenciaExterna));
                strSql = strSql.Replace("$Neto$", oDocumento.Neto.ToString().Replace(",", "."));
                strSql = strSql.Replace("$SubTotal$", oDocumento.SubTotal.ToString().Replace(",", "."));
                strSql = strSql.Replace("$Total$", oDocumento.Total.ToString().Replace(",", "."));
                strSql = strSql.Replace("$NetoIngreso$", oDocumento.NetoIngreso.ToString().Replace(",", "."));
                strSql = strSql.Replace("$SubTotalIngreso$", oDocumento.SubTotalIngreso.ToString().Replace(",", "."));
                strSql = strSql.Replace("$TotalIngreso$", oDocumento.TotalIngreso.ToString().Replace(",", "."));
                strSql = strSql.Replace("$Centraliza$", EscapaTexto(oDocumento.Centraliza));
                strSql = strSql.Replace("$Valoriza$", EscapaTexto(oDocumento.Valoriza));
                strSql = strSql.Replace("$Costeo$", EscapaTexto(oDocumento.Costeo));
                strSql = strSql.Replace("$Aprobacion$", EscapaTexto(oDocumento.Aprobacion));
                strSql = strSql.Replace("$TipoComprobante$", EscapaTexto(oDocumento.TipoComprobante));
                strSql = strSql.Replace("$NroComprobante$", oDocumento.NroComprobante.ToString());
                // FechaComprobante, FechaEstado, FechaModif, FechaUModif, FechaAprueba and
                // FechaCierre are not taken from the object. Their placeholders are replaced by
                // nothing, which leaves empty literals in the insert.
                strSql = strSql.Replace("$FechaComprobante$", "");
                strSql = strSql.Replace("$PeriodoLibro$", oDocumento.PeriodoLibro.ToString());
                strSql = strSql.Replace("$FactorMonto$", oDocumento.FactorMonto.ToString());
                strSql = strSql.Replace("$FactorMontoProyectado$", oDocumento.FactorMontoProyectado.ToString().Replace(",", "."));
                strSql = strSql.Replace("$TipoCtaCte$", EscapaTexto(oDocumento.TipoCtaCte));
                strSql = strSql.Replace("$IdCtaCte$", EscapaTexto(oDocumento.IdCtaCte));
                strSql = strSql.Replace("$Glosa$", EscapaTexto(oDocumento.Glosa));
                strSql = strSql.Replace("$Comentario1$", EscapaTexto(oDocumento.Comentario1));
                strSql = strSql.Replace("$Comentario2$", EscapaTexto(oDocumento.Comentario2));
                strSql = strSql.Replace("$Comentario3$", EscapaTexto(oDocumento.Comentario3));
                strSql = strSql.Replace("$Comentario4$", EscapaTexto(oDocumento.Comentario4));
                strSql = strSql.Replace("$Estado$", EscapaTexto(oDocumento.Estado));
                strSql = strSql.Replace("$FechaEstado$", "");
                strSql = strSql.Replace("$NroMensaje$", oDocumento.NroMensaje.ToString());
                strSql = strSql.Replace("$Vigencia$", EscapaTexto(oDocumento.Vigencia));
                strSql = strSql.Replace("$Emitido$", EscapaTexto(oDocumento.Emitido));
                strSql = strSql.Replace("$PorcentajeAsignado$", oDocumento.PorcentajeAsignado.ToString().Replace(",", "."));
                strSql = strSql.Replace("$Adjuntos$", EscapaTexto(oDocumento.Adjuntos));
                strSql = strSql.Replace("$Direccion$", EscapaTexto(oDocumento.Direccion));
                strSql = strSql.Replace("$Ciudad$", EscapaTexto(oDocumento.Ciudad));
                strSql = strSql.Replace("$Comuna$", EscapaTexto(oDocumento.Comuna));
                strSql = strSql.Replace("$EstadoDir$", EscapaTexto(oDocumento.EstadoDir));
                strSql = strSql.Replace("$Pais$", EscapaTexto(oDocumento.Pais));
                strSql = strSql.Replace("$Contacto$", EscapaTexto(oDocumento.Contacto));
                strSql = strSql.Replace("$FechaModif$", "");
                strSql = strSql.Replace("$FechaUModif$", "");
                strSql = strSql.Replace("$UsuarioModif$", EscapaTexto(oDocumento.UsuarioModif));
                strSql = strSql.Replace("$ComisionCantidad$", oDocumento.ComisionCantidad.ToString().Replace(",", "."));
                strSql = strSql.Replace("$ComisionLPrecio$", oDocumento.ComisionLPrecio.ToString().Replace(",", "."));
                strSql = strSql.Replace("$ComisionMonto$", oDocumento.ComisionMonto.ToString().Replace(",", "."));
                strSql = strSql.Replace("$Hora$", EscapaTexto(oDocumento.Hora));
                strSql = strSql.Replace("$Caja$", EscapaTexto(oDocumento.Caja));
                strSql = strSql.Replace("$Pago$", oDocumento.Pago.ToString().Replace(",", "."));
                strSql = strSql.Replace("$Donacion$", oDocumento.Donacion.ToString().Replace(",", "."));
                strSql = strSql.Replace("$IdApertura$", oDocumento.IdApertura.ToString());
                strSql = strSql.Replace("$DrCondPago$", oDocumento.DrCondPago.ToString().Replace(",", "."));
                strSql = strSql.Replace("$PorcDr1$", oDocumento.PorcDr1.ToString().Replace(",", "."));
                strSql = strSql.Replace("$PorcDr2$", oDocumento.PorcDr2.ToString().Replace(",", "."));
                strSql = strSql.Replace("$PorcDr3$", oDocumento.PorcDr3.ToString().Replace(",", "."));
                strSql = strSql.Replace("$PorcDr4$", oDocumento.PorcDr4.ToString().Replace(",", "."));
                strSql = strSql.Replace("$Multipagina$", EscapaTexto(oDocumento.Multipagina));
                strSql = strSql.Replace("$NetoBimoneda$", oDocumento.NetoBimoneda.ToString().Replace(",", "."));
                strSql = strSql.Replace("$SubtotalBimoneda$", oDocumento.SubtotalBimoneda.ToString().Replace(",", "."));
                strSql = strSql.Replace("$TotalBimoneda$", oDocumento.TotalBimoneda.ToString().Replace(",", "."));
                strSql = strSql.Replace("$ParidadBimoneda$", oDocumento.ParidadBimoneda.ToString().Replace(",", "."));
                strSql = strSql.Replace("$ParidadAdic$", oDocumento.ParidadAdic.ToString().Replace(",", "."));
                strSql = strSql.Replace("$AnalisisE1$", EscapaTexto(oDocumento.AnalisisE1));
                strSql = strSql.Replace("$AnalisisE2$", EscapaTexto(oDocumento.AnalisisE2));
                strSql = strSql.Replace("$AnalisisE3$", EscapaTexto(oDocumento.AnalisisE3));
                strSql = strSql.Replace("$AnalisisE4$", EscapaTexto(oDocumento.AnalisisE4));
                strSql = strSql.Replace("$ANALISISE5$", EscapaTexto(oDocumento.AnalisisE5));
                strSql = strSql.Replace("$ANALISISE6$", EscapaTexto(oDocumento.AnalisisE6));
                strSql = strSql.Replace("$ANALISISE7$", EscapaTexto(oDocumento.AnalisisE7));
                strSql = strSql.Replace("$ANALISISE8$", EscapaTexto(oDocumento.AnalisisE8));
                strSql = strSql.Replace("$ANALISISE9$", EscapaTexto(oDocumento.AnalisisE9));
                strSql = strSql.Replace("$ANALISISE10$", EscapaTexto(oDocumento.AnalisisE10));
                strSql = strSql.Replace("$ANALISISE11$", EscapaTexto(oDocumento.AnalisisE11));
                strSql = strSql.Replace("$ANALISISE12$", EscapaTexto(oDocumento.AnalisisE12));
                strSql = strSql.Replace("$ANALISISE13$", EscapaTexto(oDocumento.AnalisisE13));
                strSql = strSql.Replace("$ANALISISE14$", EscapaTexto(oDocumento.AnalisisE14));
                strSql = strSql.Replace("$ANALISISE15$", EscapaTexto(oDocumento.AnalisisE15));
                strSql = strSql.Replace("$ANALISISE16$", EscapaTexto(oDocumento.AnalisisE16));
                strSql = strSql.Replace("$ANALISISE17$", EscapaTexto(oDocumento.AnalisisE17));
                strSql = strSql.Replace("$ANALISISE18$", EscapaTexto(oDocumento.AnalisisE18));
                strSql = strSql.Replace("$ANALISISE19$", EscapaTexto(oDocumento.AnalisisE19));
                strSql = strSql.Replace("$ANALISISE20$", EscapaTexto(oDocumento.AnalisisE20));
                strSql = strSql.Replace("$AnalisisE21$", EscapaTexto(oDocumento.AnalisisE21));
                strSql = strSql.Replace("$AnalisisE22$", EscapaTexto(oDocumento.AnalisisE22));
                strSql = strSql.Replace("$AnalisisE23$", EscapaTexto(oDocumento.AnalisisE23));
                strSql = strSql.Replace("$AnalisisE24$", EscapaTexto(oDocumento.AnalisisE24));
                strSql = strSql.Replace("$AnalisisE25$", EscapaTexto(oDocumento.AnalisisE25));
                strSql = strSql.Replace("$AnalisisE26$", EscapaTexto(oDocumento.AnalisisE26));
                strSql = strSql.Replace("$AnalisisE27$", EscapaTexto(oDocumento.AnalisisE27));
                strSql = strSql.Replace("$AnalisisE28$", EscapaTexto(oDocumento.AnalisisE28));
                strSql = strSql.Replace("$AnalisisE29$", EscapaTexto(oDocumento.AnalisisE29));
                strSql = strSql.Replace("$AnalisisE30$", EscapaTexto(oDocumento.AnalisisE30));
                strSql = strSql.Replace("$FechaAprueba$", "");
                strSql = strSql.Replace("$UsuarioAprueba$", EscapaTexto(oDocumento.UsuarioAprueba));
                // IdFolioSucursal is written as empty text when null and as its ToString()
                // otherwise.
                strSql = strSql.Replace("$IdFolioSucursal$", (oDocumento.IdFolioSucursal != null) ? oDocumento.IdFolioSucursal.ToString() : "");
                strSql = strSql.Replace("$SUPER_DR$", EscapaTexto(oDocumento.SUPER_DR));
                strSql = strSql.Replace("$usuariocierre$", EscapaTexto(oDocumento.UsuarioCierre));
                strSql = strSql.Replace("$FechaCierre$", "");
                strSql = strSql.Replace("$Vigencia$", EscapaTexto(oDocumento.Vigencia));

                //ejecuta encabezado
                oSql.Write(strSql.ToString(), out iRet);


                // ********* DETALLES DE DOCUMENTOS
                foreach (Documento_D oDetalle in oDocumento.ListDetalle)
                {
                    // A new builder per line starts from the untouched template, so one line's
                    // values never carry over into the next statement.
                    strSql = new StringBuilder();
                    strSql.AppendLine(strSqlDetalle.ToString());
                    // Each detail row is keyed by its own Empresa, TipoDocto and Correlativo
                    // properties, not by the header's values.
                    strSql = strSql.Replace("$Empresa$", EscapaTexto(oDetalle.Empresa));
                    strSql = strSql.Replace("$TipoDocto$", EscapaTexto(oDetalle.TipoDocto));
                    strSql = strSql.Replace("$Correlativo$", oDetalle.Correlativo.ToString());
                    strSql = strSql.Replace("$Secuencia$", oDetalle.Secuencia.ToString());
                    strSql = strSql.Replace("$Linea$", oDetalle.Linea.ToString());
                    strSql = strSql.Replace("$Producto$", EscapaTexto(oDetalle.Producto));
                    strSql = strSql.Replace("$Cantidad$", oDetalle.Cantidad.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Precio$", oDetalle.Precio.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$PorcentajeDR$", oDetalle.PorcentajeDR.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$SubTotal$", oDetalle.SubTotal.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Impuesto$", oDetalle.Impuesto.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Neto$", oDetalle.Neto.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal$", oDetalle.DRGlobal.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Costo$", oDetalle.Costo.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Total$", oDetalle.Total.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$PrecioAjustado$", oDetalle.PrecioAjustado.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$UnidadIngreso$", EscapaTexto(oDetalle.UnidadIngreso));
                    strSql = strSql.Replace("$CantidadIngreso$", oDetalle.CantidadIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$PrecioIngreso$", oDetalle.PrecioIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$SubTotalIngreso$", oDetalle.SubTotalIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ImpuestoIngreso$", oDetalle.ImpuestoIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$NetoIngreso$", oDetalle.NetoIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobalIngreso$", oDetalle.DRGlobalIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$TotalIngreso$", oDetalle.TotalIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Serie$", EscapaTexto(oDetalle.Serie));
                    strSql = strSql.Replace("$Lote$", EscapaTexto(oDetalle.Lote));
                    strSql = strSql.Replace("$FechaVcto$", oDetalle.FechaVcto.ToShortDateString());
                    strSql = strSql.Replace("$TipoDoctoOrigen$", EscapaTexto(oDetalle.TipoDoctoOrigen));
                    strSql = strSql.Replace("$CorrelativoOrigen$", oDetalle.CorrelativoOrigen.ToString());
                    strSql = strSql.Replace("$SecuenciaOrigen$", oDetalle.SecuenciaOrigen.ToString());
                    strSql = strSql.Replace("$Bodega$", EscapaTexto(oDetalle.Bodega));
                    strSql = strSql.Replace("$CentroCosto$", EscapaTexto(oDetalle.CentroCosto));
                    strSql = strSql.Replace("$Proceso$", EscapaTexto(oDetalle.Proceso));
                    strSql = strSql.Replace("$FactorInventario$", oDetalle.FactorInventario.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$FactorInvProyectado$", oDetalle.FactorInvProyectado.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$FechaEntrega$", oDetalle.FechaEntrega.ToShortDateString());
                    strSql = strSql.Replace("$CantidadAsignada$", oDetalle.CantidadAsignada.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Fecha$", oDetalle.Fecha.ToShortDateString());
                    strSql = strSql.Replace("$Nivel$", oDetalle.Nivel.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$SecciaProceso$", oDetalle.SecciaProceso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Comentario$", EscapaTexto(oDetalle.Comentario));
                    strSql = strSql.Replace("$Vigente$", EscapaTexto(oDetalle.Vigente));
                    // FechaModif, and FechaVigenciaLp further down, are written empty for every
                    // line whatever the object holds.
                    strSql = strSql.Replace("$FechaModif$", "");
                    strSql = strSql.Replace("$AUX_VALOR1$", EscapaTexto(oDetalle.AUX_VALOR1));
                    strSql = strSql.Replace("$AUX_VALOR2$", EscapaTexto(oDetalle.AUX_VALOR2));
                    strSql = strSql.Replace("$AUX_VALOR3$", EscapaTexto(oDetalle.AUX_VALOR3));
                    strSql = strSql.Replace("$AUX_VALOR4$", EscapaTexto(oDetalle.AUX_VALOR4));
                    strSql = strSql.Replace("$AUX_VALOR5$", EscapaTexto(oDetalle.AUX_VALOR5));
                    strSql = strSql.Replace("$AUX_VALOR6$", EscapaTexto(oDetalle.AUX_VALOR6));
                    strSql = strSql.Replace("$AUX_VALOR7$", EscapaTexto(oDetalle.AUX_VALOR7));
                    strSql = strSql.Replace("$AUX_VALOR8$", EscapaTexto(oDetalle.AUX_VALOR8));
                    strSql = strSql.Replace("$AUX_VALOR9$", EscapaTexto(oDetalle.AUX_VALOR9));
                    strSql = strSql.Replace("$AUX_VALOR10$", EscapaTexto(oDetalle.AUX_VALOR10));
                    strSql = strSql.Replace("$AUX_VALOR11$", EscapaTexto(oDetalle.AUX_VALOR11));
                    strSql = strSql.Replace("$AUX_VALOR12$", EscapaTexto(oDetalle.AUX_VALOR12));
                    strSql = strSql.Replace("$AUX_VALOR13$", EscapaTexto(oDetalle.AUX_VALOR13));
                    strSql = strSql.Replace("$AUX_VALOR14$", EscapaTexto(oDetalle.AUX_VALOR14));
                    strSql = strSql.Replace("$AUX_VALOR15$", EscapaTexto(oDetalle.AUX_VALOR15));
                    strSql = strSql.Replace("$AUX_VALOR16$", EscapaTexto(oDetalle.AUX_VALOR16));
                    strSql = strSql.Replace("$AUX_VALOR17$", EscapaTexto(oDetalle.AUX_VALOR17));
                    strSql = strSql.Replace("$AUX_VALOR18$", EscapaTexto(oDetalle.AUX_VALOR18));
                    strSql = strSql.Replace("$AUX_VALOR19$", EscapaTexto(oDetalle.AUX_VALOR19));
                    strSql = strSql.Replace("$AUX_VALOR20$", EscapaTexto(oDetalle.AUX_VALOR20));
                    strSql = strSql.Replace("$VALOR1$", EscapaTexto(oDetalle.VALOR1));
                    strSql = strSql.Replace("$VALOR2$", EscapaTexto(oDetalle.VALOR2));
                    strSql = strSql.Replace("$VALOR3$", EscapaTexto(oDetalle.VALOR3));
                    strSql = strSql.Replace("$VALOR4$", EscapaTexto(oDetalle.VALOR4));
                    strSql = strSql.Replace("$VALOR5$", EscapaTexto(oDetalle.VALOR5));
                    strSql = strSql.Replace("$VALOR6$", EscapaTexto(oDetalle.VALOR6));
                    strSql = strSql.Replace("$VALOR7$", EscapaTexto(oDetalle.VALOR7));
                    strSql = strSql.Replace("$VALOR8$", EscapaTexto(oDetalle.VALOR8));
                    strSql = strSql.Replace("$VALOR9$", EscapaTexto(oDetalle.VALOR9));
                    strSql = strSql.Replace("$VALOR10$", EscapaTexto(oDetalle.VALOR10));
                    strSql = strSql.Replace("$VALOR11$", EscapaTexto(oDetalle.VALOR11));
                    strSql = strSql.Replace("$VALOR12$", EscapaTexto(oDetalle.VALOR12));
                    strSql = strSql.Replace("$VALOR13$", EscapaTexto(oDetalle.VALOR13));
                    strSql = strSql.Replace("$VALOR14$", EscapaTexto(oDetalle.VALOR14));
                    strSql = strSql.Replace("$VALOR15$", EscapaTexto(oDetalle.VALOR15));
                    strSql = strSql.Replace("$VALOR16$", EscapaTexto(oDetalle.VALOR16));
                    strSql = strSql.Replace("$VALOR17$", EscapaTexto(oDetalle.VALOR17));
                    strSql = strSql.Replace("$VALOR18$", EscapaTexto(oDetalle.VALOR18));
                    strSql = strSql.Replace("$VALOR19$", EscapaTexto(oDetalle.VALOR19));
                    strSql = strSql.Replace("$VALOR20$", EscapaTexto(oDetalle.VALOR20));
                    strSql = strSql.Replace("$CUP$", oDetalle.CUP.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Ubicacion$", EscapaTexto(oDetalle.Ubicacion));
                    strSql = strSql.Replace("$Ubicacion2$", EscapaTexto(oDetalle.Ubicacion2));
                    strSql = strSql.Replace("$Cuenta$", EscapaTexto(oDetalle.Cuenta));
                    strSql = strSql.Replace("$RFGrupo1$", EscapaTexto(oDetalle.RFGrupo1));
                    strSql = strSql.Replace("$RFGrupo2$", EscapaTexto(oDetalle.RFGrupo2));
                    strSql = strSql.Replace("$RFGrupo3$", EscapaTexto(oDetalle.RFGrupo3));
                    strSql = strSql.Replace("$Estado_Prod$", EscapaTexto(oDetalle.Estado_Prod));
                    strSql = strSql.Replace("$Placa$", EscapaTexto(oDetalle.Placa));
                    strSql = strSql.Replace("$Transportista$", EscapaTexto(oDetalle.Transportista));
                    strSql = strSql.Replace("$TipoPallet$", EscapaTexto(oDetalle.TipoPallet));
                    strSql = strSql.Replace("$TipoCaja$", EscapaTexto(oDetalle.TipoCaja));
                    strSql = strSql.Replace("$FactorImpto$", oDetalle.FactorImpto.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$SeriePrint$", EscapaTexto(oDetalle.SeriePrint));
                    strSql = strSql.Replace("$PrecioBimoneda$", oDetalle.PrecioBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$SubtotalBimoneda$", oDetalle.SubtotalBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ImpuestoBimoneda$", oDetalle.ImpuestoBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$NetoBimoneda$", oDetalle.NetoBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DrGlobalBimoneda$", oDetalle.DrGlobalBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$TotalBimoneda$", oDetalle.TotalBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$PrecioListaP$", oDetalle.PrecioListaP.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Analisis1$", EscapaTexto(oDetalle.Analisis1));
                    strSql = strSql.Replace("$Analisis2$", EscapaTexto(oDetalle.Analisis2));
                    strSql = strSql.Replace("$Analisis3$", EscapaTexto(oDetalle.Analisis3));
                    strSql = strSql.Replace("$Analisis4$", EscapaTexto(oDetalle.Analisis4));
                    strSql = strSql.Replace("$Analisis5$", EscapaTexto(oDetalle.Analisis5));
                    strSql = strSql.Replace("$Analisis6$", EscapaTexto(oDetalle.Analisis6));
                    strSql = strSql.Replace("$Analisis7$", EscapaTexto(oDetalle.Analisis7));
                    strSql = strSql.Replace("$Analisis8$", EscapaTexto(oDetalle.Analisis8));
                    strSql = strSql.Replace("$Analisis9$", EscapaTexto(oDetalle.Analisis9));
                    strSql = strSql.Replace("$Analisis10$", EscapaTexto(oDetalle.Analisis10));
                    strSql = strSql.Replace("$Analisis11$", EscapaTexto(oDetalle.Analisis11));
                    strSql = strSql.Replace("$Analisis12$", EscapaTexto(oDetalle.Analisis12));
                    strSql = strSql.Replace("$Analisis13$", EscapaTexto(oDetalle.Analisis13));
                    strSql = strSql.Replace("$Analisis14$", EscapaTexto(oDetalle.Analisis14));
                    strSql = strSql.Replace("$Analisis15$", EscapaTexto(oDetalle.Analisis15));
                    strSql = strSql.Replace("$Analisis16$", EscapaTexto(oDetalle.Analisis16));
                    strSql = strSql.Replace("$Analisis17$", EscapaTexto(oDetalle.Analisis17));
                    strSql = strSql.Replace("$Analisis18$", EscapaTexto(oDetalle.Analisis18));
                    strSql = strSql.Replace("$Analisis19$", EscapaTexto(oDetalle.Analisis19));
                    strSql = strSql.Replace("$Analisis20$", EscapaTexto(oDetalle.Analisis20));
                    strSql = strSql.Replace("$Analisis21$", EscapaTexto(oDetalle.Analisis21));
                    strSql = strSql.Replace("$Analisis22$", EscapaTexto(oDetalle.Analisis22));
                    strSql = strSql.Replace("$Analisis23$", EscapaTexto(oDetalle.Analisis23));
                    strSql = strSql.Replace("$Analisis24$", EscapaTexto(oDetalle.Analisis24));
                    strSql = strSql.Replace("$Analisis25$", EscapaTexto(oDetalle.Analisis25));
                    strSql = strSql.Replace("$Analisis26$", EscapaTexto(oDetalle.Analisis26));
                    strSql = strSql.Replace("$Analisis27$", EscapaTexto(oDetalle.Analisis27));
                    strSql = strSql.Replace("$Analisis28$", EscapaTexto(oDetalle.Analisis28));
                    strSql = strSql.Replace("$Analisis29$", EscapaTexto(oDetalle.Analisis29));
                    strSql = strSql.Replace("$Analisis30$", EscapaTexto(oDetalle.Analisis30));
                    strSql = strSql.Replace("$UniMedDynamic$", oDetalle.UniMedDynamic.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ProdAlias$", EscapaTexto(oDetalle.ProdAlias));
                    strSql = strSql.Replace("$FechaVigenciaLp$", "");
                    strSql = strSql.Replace("$LoteDestino$", EscapaTexto(oDetalle.LoteDestino));
                    strSql = strSql.Replace("$SerieDestino$", EscapaTexto(oDetalle.SerieDestino));
                    strSql = strSql.Replace("$DoctoOrigenVal$", EscapaTexto(oDetalle.DoctoOrigenVal));
                    strSql = strSql.Replace("$DRGlobal1$", oDetalle.DRGlobal1.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal2$", oDetalle.DRGlobal2.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal3$", oDetalle.DRGlobal3.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal4$", oDetalle.DRGlobal4.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal5$", oDetalle.DRGlobal5.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal1Ingreso$", oDetalle.DRGlobal1Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal2Ingreso$", oDetalle.DRGlobal2Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal3Ingreso$", oDetalle.DRGlobal3Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal4Ingreso$", oDetalle.DRGlobal4Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal5Ingreso$", oDetalle.DRGlobal5Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal1Bimoneda$", oDetalle.DRGlobal1Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal2Bimoneda$", oDetalle.DRGlobal2Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal3Bimoneda$", oDetalle.DRGlobal3Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal4Bimoneda$", oDetalle.DRGlobal4Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$DRGlobal5Bimoneda$", oDetalle.DRGlobal5Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$PorcentajeDr2$", oDetalle.PorcentajeDr2.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$PorcentajeDr3$", oDetalle.PorcentajeDr3.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$PorcentajeDr4$", oDetalle.PorcentajeDr4.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$PorcentajeDr5$", oDetalle.PorcentajeDr5.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr1$", oDetalle.ValPorcentajeDr1.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr2$", oDetalle.ValPorcentajeDr2.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr3$", oDetalle.ValPorcentajeDr3.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr4$", oDetalle.ValPorcentajeDr4.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr5$", oDetalle.ValPorcentajeDr5.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr1Ingreso$", oDetalle.ValPorcentajeDr1Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr2Ingreso$", oDetalle.ValPorcentajeDr2Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr3Ingreso$", oDetalle.ValPorcentajeDr3Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr4Ingreso$", oDetalle.ValPorcentajeDr4Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr5Ingreso$", oDetalle.ValPorcentajeDr5Ingreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr1Bimoneda$", oDetalle.ValPorcentajeDr1Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr2Bimoneda$", oDetalle.ValPorcentajeDr2Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr3Bimoneda$", oDetalle.ValPorcentajeDr3Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr4Bimoneda$", oDetalle.ValPorcentajeDr4Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValPorcentajeDr5Bimoneda$", oDetalle.ValPorcentajeDr5Bimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$CostoBimoneda$", oDetalle.CostoBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$CupBimoneda$", oDetalle.CupBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$MontoAsignado$", oDetalle.MontoAsignado.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Receta$", EscapaTexto(oDetalle.Receta));

                    //ejecuta detalle
                    oSql.Write(strSql.ToString(), out iRet);
                }

                // ********* PAGOS 
                foreach (Documento_P oPags in oDocumento.ListPago)
                {
                    // Payments follow the same pattern: one INSERT per Documento_P, keyed by the
                    // payment's own Empresa, TipoDocto and Correlativo. FechaVctoTarjeta is always
                    // written empty.
                    strSql = new StringBuilder();
                    strSql.AppendLine(strSqlPago.ToString());
                    strSql = strSql.Replace("$Empresa$", EscapaTexto(oPags.Empresa));
                    strSql = strSql.Replace("$TipoDocto$", EscapaTexto(oPags.TipoDocto));
                    strSql = strSql.Replace("$Correlativo$", oPags.Correlativo.ToString());
                    strSql = strSql.Replace("$Linea$", oPags.Linea.ToString());
                    strSql = strSql.Replace("$CodigoPago$", EscapaTexto(oPags.CodigoPago));
                    strSql = strSql.Replace("$Entidad$", EscapaTexto(oPags.Entidad));
                    strSql = strSql.Replace("$TipoPago$", EscapaTexto(oPags.TipoPago));
                    strSql = strSql.Replace("$FechaVcto$", oPags.FechaVcto.ToShortDateString());
                    strSql = strSql.Replace("$Monto$", oPags.Monto.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$MontoIngreso$", oPags.MontoIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$TipoDoctoPago$", EscapaTexto(oPags.TipoDoctoPago));
                    strSql = strSql.Replace("$NroDoctoPago$", EscapaTexto(oPags.NroDoctoPago));
                    strSql = strSql.Replace("$Cuenta$", EscapaTexto(oPags.Cuenta));
                    strSql = strSql.Replace("$MontoBimoneda$", oPags.MontoBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$AjusteBimoneda$", oPags.AjusteBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$NumAutoriza$", EscapaTexto(oPags.NumAutoriza));
                    strSql = strSql.Replace("$CuentaPago$", EscapaTexto(oPags.CuentaPago));
                    strSql = strSql.Replace("$FechaVctoTarjeta$", "");
                    strSql = strSql.Replace("$PropietarioTarjeta$", EscapaTexto(oPags.PropietarioTarjeta));
                    strSql = strSql.Replace("$FechaVctoDocto$", oPags.FechaVctoDocto.ToShortDateString());
                    strSql = strSql.Replace("$RutComprador$", EscapaTexto(oPags.RutComprador));
                    strSql = strSql.Replace("$RutGirador$", EscapaTexto(oPags.RutGirador));
                    strSql = strSql.Replace("$MonedaPago$", EscapaTexto(oPags.MonedaPago));
                    strSql = strSql.Replace("$MontoPago$", oPags.MontoPago.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ParidadPago$", oPags.ParidadPago.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$ValorGenerico$", EscapaTexto(oPags.ValorGenerico));
                    strSql = strSql.Replace("$LineaTipo$", oPags.LineaTipo.ToString());

                    //ejecutar pagos
                    oSql.Write(strSql.ToString(), out iRet);
                }


                // ************* VALORES *********  
                foreach (Documento_V oValo in oDocumento.ListValores)
                {
                    // Value rows are inserted last, one INSERT per Documento_V, still inside the
                    // same transaction as the header.
                    strSql = new StringBuilder();
                    strSql.AppendLine(strSqlValores.ToString());
                    strSql = strSql.Replace("$Empresa$", EscapaTexto(oValo.Empresa));
                    strSql = strSql.Replace("$TipoDocto$", EscapaTexto(oValo.TipoDocto));
                    strSql = strSql.Replace("$Correlativo$", oValo.Correlativo.ToString());
                    strSql = strSql.Replace("$Nombre$", EscapaTexto(oValo.Nombre));
                    strSql = strSql.Replace("$Orden$", oValo.Orden.ToString());
                    strSql = strSql.Replace("$Factor$", oValo.Factor.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Monto$", oValo.Monto.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$MontoIngreso$", oValo.MontoIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Ajuste$", oValo.Ajuste.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$AjusteIngreso$", oValo.AjusteIngreso.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$Texto$", EscapaTexto(oValo.Texto));
                    strSql = strSql.Replace("$Porcentaje$", oValo.Porcentaje.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$MontoBimoneda$", oValo.MontoBimoneda.ToString().Replace(",", "."));
                    strSql = strSql.Replace("$AjusteBimoneda$", oValo.AjusteBimoneda.ToString().Replace(",", "."));

                    //ejecutar valores
                    oSql.Write(strSql.ToString(), out iRet);
                }

                // Commit runs only after the header and every line, payment and value insert have
                // succeeded. An empty list simply contributes no rows.
                oSql.Commit();
                oSql.ConnectionClose();
                bCxconexion = false;
                bInserta = true;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                {
                    // Rollback is called before the close, so the pending transaction is discarded
                    // on the connection that owns it.
                    oSql.Rollback();
                    oSql.ConnectionClose();
                }
                Msg = ex.Message;
            }
            return bInserta;
        }

        /// <summary>
        /// Proposes a number for a new document: the count of existing documents of that type for
        /// the supplier, plus one. With 7 such documents it returns "8". The number is computed,
        /// not stored, and an empty string is returned when the query fails.
        /// </summary>
        public String SelectNumeroPropio(String TipoDocto, String Proveedor, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtNumeroPropio;
            StringBuilder strSql;
            int NumeroPropio = 0;
            string sNumero = "";
            Boolean bCxconexion = false;
            Boolean bSelect = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT COUNT(*) ");
                strSql.AppendLine("FROM DOCUMENTO ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND PROVEEDOR = '$PROVEEDOR$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$PROVEEDOR$", EscapaTexto(Proveedor));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtNumeroPropio);
                // COUNT(*) always returns exactly one row, so Rows[0] exists even when the
                // supplier has no documents, which gives "1".
                NumeroPropio = Convert.ToInt32(dtNumeroPropio.Rows[0][0]) + 1;
                oSql.ConnectionClose();
                bCxconexion = false;

                sNumero = NumeroPropio.ToString();
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return sNumero;
        }

        /// <summary>
        /// Stamps one document with an acceptance date and the import origin. ORIGEN is set to the
        /// fixed text 'IMPORTACION COMPRAS' and ORIGEN_GLOSA to the text passed in. These are the
        /// two columns SelectDocumentoProcesado's first lookup matches, so the glosa text decides
        /// whether the document is recognised there later.
        /// </summary>
        public bool ActualizaFechaAceptacion(String TipoDocto, String Correlativo, String FechaAceptacion, String Origen_Glosa, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Boolean bTran = false;
            Boolean bSelect = false;
            double iRet = 0;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("UPDATE DOCUMENTO ");
                strSql.AppendLine("SET FECHAACEPTACION = '$FECHAACEPTACION$', ORIGEN = 'IMPORTACION COMPRAS', ORIGEN_GLOSA = '$ORIGENGLOSA$' ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                // FechaAceptacion is written as the caller's text in quotes, so its format must be
                // one the server can convert to the column's type.
                strSql = strSql.Replace("$FECHAACEPTACION$", EscapaTexto(FechaAceptacion));
                strSql = strSql.Replace("$ORIGENGLOSA$", EscapaTexto(Origen_Glosa));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.BeginTransaction();
                oSql.Write(strSql.ToString(), out iRet);
                oSql.Commit();
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                {
                    oSql.Rollback();
                    oSql.ConnectionClose();
                }
                Msg = ex.Message;
            }
            return bSelect;
        }

        /// <summary>
        /// Lists the untouched lines of current, approved documents of several types for a set of
        /// accounts, one row per line with header data. A line is untouched when MontoAsignado and
        /// CantidadAsignada are both 0, Vigente is 'S' and the line is above 0. With UsaTotal, only
        /// documents whose TOTAL equals Total are kept. Rows are ordered by type, account and
        /// correlativo, with lines descending.
        /// </summary>
        public DataTable SelectDetalleOrden(List<String> ListTipoDocto, double Total, List<String> ListCtaCte, String TipoCtaCte, bool UsaTotal,
                out string Msg, DataTable oDtColsAnalisisE)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtPagosDocto = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            String ListString = "", sTipoDoctoIn = "";
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT DD.TipoDocto, D.Numero, DD.Correlativo, (CASE WHEN D.CTACTE <> '' THEN D.CTACTE ELSE D.PROVEEDOR END) CTACTE, ");
                // TIPOCTACTE is 'CLIENTE' when the document has a non-empty CTACTE and 'PROVEEDOR'
                // otherwise, the same condition that picks the CTACTE column before it.
                strSql.AppendLine("	   (CASE WHEN D.CTACTE <> '' THEN 'CLIENTE' ELSE 'PROVEEDOR' END) TIPOCTACTE, DD.Total, D.Fecha, DD.LINEA, D.TOTAL AS TOTALDOCTO, ");
                // TOTALPRODUCTOS is the gap between assigned and total amounts over all the
                // document's lines, including those filtered out below. Lines totalling 100 and 50
                // with 30 assigned give |30 - 150| = 120.
                strSql.AppendLine("      (SELECT ABS(SUM(MONTOASIGNADO) - SUM(TOTAL)) FROM DOCUMENTOD WHERE EMPRESA = '$EMPRESA$' AND TipoDocto = D.TipoDocto AND Correlativo = D.Correlativo) TOTALPRODUCTOS, D.MONEDA, D.PARIDAD, D.REFTIPODOCTO, D.REFCORRELATIVO ");

                foreach (DataRow dr in oDtColsAnalisisE.Rows)
                    strSql.AppendLine(", D." + dr[0]);

                strSql.AppendLine("FROM DOCUMENTO D ");
                strSql.AppendLine("   INNER JOIN DOCUMENTOD DD ON DD.Empresa = D.Empresa AND DD.TipoDocto = D.TipoDocto AND DD.Correlativo = D.Correlativo ");
                strSql.AppendLine("   INNER JOIN TIPODOCUMENTO T ON T.Empresa = D.Empresa AND T.TipoDocto = D.TipoDocto ");
                strSql.AppendLine("WHERE D.EMPRESA = '$EMPRESA$' AND D.TipoDocto IN $TIPODOCTO$ $CTACTE$ AND D.Vigencia = 'S' AND D.Aprobacion = 'S' ");
                // Types flagged for emission need D.EMITIDO = 'S'. The INNER JOIN with
                // TIPODOCUMENTO drops documents whose type row is missing, unlike
                // SelectDocumento's LEFT JOIN.
                strSql.AppendLine("AND (CASE T.Emision WHEN 'S' THEN D.EMITIDO ELSE 'S' END) = 'S' ");
                strSql.AppendLine("      $TOTAL$ AND DD.MontoAsignado = 0 AND DD.CANTIDADASIGNADA = 0 AND DD.Vigente = 'S' AND DD.Linea > 0 ");
                strSql.AppendLine("ORDER BY D.TipoDocto, D.CtaCte, D.Correlativo, DD.Linea desc");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);

                // Builds the parenthesised type list: types A and B give ('A', 'B'). An empty list
                // gives () and the query fails, with the error message in Msg.
                foreach (String sTipoDocto in ListTipoDocto)
                {
                    if (sTipoDoctoIn == "")
                        sTipoDoctoIn = "'" + EscapaTexto(sTipoDocto) + "'";
                    else
                        sTipoDoctoIn = sTipoDoctoIn + ", '" + EscapaTexto(sTipoDocto) + "'";
                }

                strSql = strSql.Replace("$TIPODOCTO$", "(" + sTipoDoctoIn + ")");

                foreach (String sCtacte in ListCtaCte)
                {
                    if (ListString == "")
                        ListString = "'" + EscapaTexto(sCtacte) + "'";
                    else
                        ListString = ListString + ", " + "'" + EscapaTexto(sCtacte) + "'";
                }

                // Here the non-PROVEEDOR case filters D.CTACTE, whereas SelectDocumento filters
                // CLIENTE in the same case.
                if (TipoCtaCte == "PROVEEDOR")
                    strSql = strSql.Replace("$CTACTE$", "AND D.PROVEEDOR IN (" + ListString + ")");
                else
                    strSql = strSql.Replace("$CTACTE$", "AND D.CTACTE IN (" + ListString + ")");

                // Total goes in unquoted after the comma-to-dot change. Under a comma-decimal
                // culture, 1500,75 becomes AND D.TOTAL = 1500.75. Without UsaTotal the placeholder
                // is simply removed.
                if (UsaTotal)
                    strSql = strSql.Replace("$TOTAL$", "AND D.TOTAL = " + Total.ToString().Replace(",", "."));
                else
                    strSql = strSql.Replace("$TOTAL$", "");

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtPagosDocto);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtPagosDocto;
        }

        /// <summary>
        /// Same selection as SelectOrdenxFactura but over several document types, always filtering
        /// on Proveedor. Both lists are built as quoted, comma-separated values. An empty account
        /// list leaves Proveedor IN (), which the server rejects, rather than IN ('').
        /// </summary>
        public DataTable SelectOrdenesxTipoDocto(List<String> ListTipoDocto, List<String> ListCtaCte, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtOrdenCompra = new DataTable();
            StringBuilder strSql;
            String sTipoDocto = "";
            String ListString = "";
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT TipoDocto, Correlativo, (CASE WHEN CtaCte <> '' THEN CtaCte ELSE Proveedor END) CtaCte ");
                strSql.AppendLine("FROM DOCUMENTO ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TipoDocto IN ($TIPODOCTO$) AND Proveedor IN ($PROVEEDOR$) AND Vigencia = 'S' AND Aprobacion = 'S' AND ");
                strSql.AppendLine("	   EXISTS (SELECT TOP 1 '1' FROM DOCUMENTOD DD WHERE DD.EMPRESA = DOCUMENTO.EMPRESA AND DD.TipoDocto = DOCUMENTO.TipoDocto AND DD.Correlativo = DOCUMENTO.Correlativo AND DD.MontoAsignado < DD.Total AND DD.LINEA > 0) ");

                foreach (String sList in ListTipoDocto)
                {
                    if (sTipoDocto != "")
                        sTipoDocto = sTipoDocto + ", '" + EscapaTexto(sList) + "'";
                    else
                        sTipoDocto = "'" + EscapaTexto(sList) + "'";
                }

                foreach (String sCtacte in ListCtaCte)
                {
                    if (ListString != "")
                        ListString = ListString + ", '" + EscapaTexto(sCtacte) + "'";
                    else
                        ListString = "'" + EscapaTexto(sCtacte) + "'";
                }

                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", sTipoDocto);
                strSql = strSql.Replace("$PROVEEDOR$", ListString);

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtOrdenCompra);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtOrdenCompra;
        }

        /// <summary>
        /// Sets one detail line's MONTOASIGNADO to Monto and resets its CANTIDADASIGNADA to 0, in a
        /// short transaction on its own connection. Linea is matched as an unquoted number, and
        /// Monto is written unquoted with its comma turned into a dot.
        /// </summary>
        public bool UpdateMontoAsignadoCantAsignada(String TipoDocto, String Correlativo, double Monto, int Linea, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Boolean bTran = false;
            Boolean bSelect = false;
            double iRet = 0;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("UPDATE DOCUMENTOD ");
                strSql.AppendLine("SET CANTIDADASIGNADA = 0, MONTOASIGNADO = $MONTOASIGNADO$ ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = '$CORRELATIVO$' AND LINEA = $LINEA$");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                strSql = strSql.Replace("$MONTOASIGNADO$", Monto.ToString().Replace(",", "."));
                strSql = strSql.Replace("$LINEA$", Linea.ToString());

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.BeginTransaction();
                oSql.Write(strSql.ToString(), out iRet);
                oSql.Commit();
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                {
                    oSql.Rollback();
                    oSql.ConnectionClose();
                }
                Msg = ex.Message;
            }
            return bSelect;
        }

        /// <summary>
        /// Assigns the next free folio number (NroMensaje) to one document within a period. It
        /// reads the last value from TipoCorrelativo for Concepto, TipoFoliacion and Periodo. It
        /// then skips any number already used as NroMensaje in that period by a document whose type
        /// belongs to system Concepto. Finally it stores the chosen number in both TipoCorrelativo
        /// and the document in one transaction.
        /// </summary>
        public bool UpdateCorrelativoFoleacion(String TipoDocto, String Correlativo, String Concepto, String TipoFoliacion, String Periodo, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            StringBuilder strSql;
            DataTable dtCorrelativo;
            Boolean bCxconexion = false;
            int iCorrelativo;
            double iRet = 0;
            Boolean bBreak = false;
            Boolean bSelect = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT CORRELATIVO ");
                strSql.AppendLine("FROM TipoCorrelativo ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND Concepto = '$CONCEPTO$' AND Tipo_Foliacion = '$TIPOFOLIACION$' AND Periodo = '$PERIODO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$CONCEPTO$", EscapaTexto(Concepto));
                strSql = strSql.Replace("$TIPOFOLIACION$", EscapaTexto(TipoFoliacion));
                strSql = strSql.Replace("$PERIODO$", EscapaTexto(Periodo));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtCorrelativo);

                // Without a TipoCorrelativo row the method stops with a fixed message and writes
                // nothing.
                if (dtCorrelativo.Rows.Count <= 0) throw new Exception("No se ha podido obtener el correlativo foliacion");

                iCorrelativo = Convert.ToInt32(dtCorrelativo.Rows[0][0].ToString()) + 1;
                // A stored value of -1 would give 0, which is moved up to 1, so the smallest folio
                // handed out is 1.
                if (iCorrelativo == 0) iCorrelativo = 1;

                // Example: a stored 10 gives candidate 11. If 11 is taken it tries 12, and it
                // stops at the first unused number. The loop has no upper bound and ends only when
                // a free number is found.
                while (!bBreak)
                {
                    strSql = new StringBuilder();
                    // The IF/ELSE always returns exactly one row holding '1' or '0', so Rows[0]
                    // below always exists. $SISTEMA$ is filled with Concepto, so the same argument
                    // selects both the TipoCorrelativo row and the TIPODOCUMENTO.SISTEMA value.
                    strSql.AppendLine("IF EXISTS (SELECT '1' FROM Documento WHERE EMPRESA = '$EMPRESA$' AND PeriodoLibro = '$PERIODO$' AND TipoDocto IN (SELECT TIPODOCTO FROM TIPODOCUMENTO WHERE EMPRESA = '$EMPRESA$' AND SISTEMA = '$SISTEMA$') AND NroMensaje = '$CORRELATIVOFOLIACION$')  ");
                    strSql.AppendLine("BEGIN ");
                    strSql.AppendLine("	SELECT '1' ");
                    strSql.AppendLine("END ");
                    strSql.AppendLine("ELSE ");
                    strSql.AppendLine("BEGIN ");
                    strSql.AppendLine("	SELECT '0' ");
                    strSql.AppendLine("END");
                    strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                    strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                    strSql = strSql.Replace("$FOLIACION$", iCorrelativo.ToString());
                    strSql = strSql.Replace("$PERIODO$", EscapaTexto(Periodo));
                    strSql = strSql.Replace("$SISTEMA$", EscapaTexto(Concepto));
                    strSql = strSql.Replace("$CORRELATIVOFOLIACION$", iCorrelativo.ToString());

                    oSql.Read(strSql.ToString(), out dtCorrelativo);

                    if (dtCorrelativo.Rows[0][0].ToString() == "0")
                        bBreak = true;
                    else
                        iCorrelativo++;
                }
                // The read connection is closed before the writes, so the search for a free number
                // and the two updates do not share a transaction.
                oSql.ConnectionClose();
                bCxconexion = false;

                strSql = new StringBuilder();
                strSql.AppendLine("UPDATE TipoCorrelativo ");
                strSql.AppendLine("SET CORRELATIVO = '$CORRELATIVOFOLIACION$' ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND Concepto = '$CONCEPTO$' AND Tipo_Foliacion = '$TIPOFOLIACION$' AND Periodo = '$PERIODO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$CONCEPTO$", EscapaTexto(Concepto));
                strSql = strSql.Replace("$TIPOFOLIACION$", EscapaTexto(TipoFoliacion));
                strSql = strSql.Replace("$PERIODO$", EscapaTexto(Periodo));
                strSql = strSql.Replace("$CORRELATIVOFOLIACION$", iCorrelativo.ToString());

                // A new SQL object and connection carry the two updates, which run between
                // BeginTransaction and Commit. The counter and the document's NROMENSAJE are
                // therefore written together.
                oSql = new SQL();
                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.BeginTransaction();
                oSql.Write(strSql.ToString(), out iRet);

                strSql = new StringBuilder();
                strSql.AppendLine("UPDATE DOCUMENTO ");
                strSql.AppendLine("SET NROMENSAJE = '$CORRELATIVOFOLIACION$' ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                strSql = strSql.Replace("$CORRELATIVOFOLIACION$", iCorrelativo.ToString());
                oSql.Write(strSql.ToString(), out iRet);

                oSql.Commit();
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                {
                    oSql.Rollback();
                    oSql.ConnectionClose();
                }
                Msg = ex.Message;
            }
            return bSelect;
        }

        public DataTable SelectNumerosLineasDetallexDocto(String TipoDocto, String Correlativo, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtLineas = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                // @LINEA is VARCHAR(5), so each line number is converted to text when fetched.
                // @LINEASSTRING holds at most 150 characters, and assignments beyond that length
                // are cut off.
                strSql.AppendLine("DECLARE @LINEA VARCHAR(5) ");
                strSql.AppendLine("DECLARE @LINEASSTRING VARCHAR(150) = '' ");
                strSql.AppendLine("                                        ");
                strSql.AppendLine("DECLARE LINEASDETALLE CURSOR FOR  ");
                strSql.AppendLine("	SELECT LINEA ");
                strSql.AppendLine("	FROM DocumentoD ");
                strSql.AppendLine("	WHERE EMPRESA = '$EMPRESA$' AND TipoDocto = '$TIPODOCTO$' AND Correlativo = '$CORRELATIVO$' ");
                strSql.AppendLine("	ORDER BY LINEA ASC ");
                strSql.AppendLine("                                        ");
                strSql.AppendLine("OPEN LINEASDETALLE ");
                strSql.AppendLine("FETCH NEXT FROM LINEASDETALLE INTO @LINEA ");
                strSql.AppendLine("                                        ");
                strSql.AppendLine("WHILE @@FETCH_STATUS = 0 ");
                strSql.AppendLine("BEGIN ");
                strSql.AppendLine("                                        ");
                // The order of these two IFs matters. On the first fetch the string is still
                // empty, so only the second IF runs. Swapped, the first line would be set and then
                // appended again, giving '1,1,...'.
                strSql.AppendLine("	IF @LINEASSTRING <> '' ");
                strSql.AppendLine("	BEGIN ");
                strSql.AppendLine("		SET @LINEASSTRING = @LINEASSTRING + ',' + @LINEA ");
                strSql.AppendLine("	END ");
                strSql.AppendLine("                                        ");
                strSql.AppendLine("	IF @LINEASSTRING = '' ");
                strSql.AppendLine("	BEGIN ");
                strSql.AppendLine("		SET @LINEASSTRING = @LINEA ");
                strSql.AppendLine("	END	");
                strSql.AppendLine("                                        ");
                strSql.AppendLine("	FETCH NEXT FROM LINEASDETALLE INTO @LINEA ");
                strSql.AppendLine("END ");
                strSql.AppendLine("                                        ");
                strSql.AppendLine("CLOSE LINEASDETALLE ");
                strSql.AppendLine("DEALLOCATE LINEASDETALLE ");
                strSql.AppendLine("                                        ");
                strSql.AppendLine("SELECT @LINEASSTRING ");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtLineas);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtLineas;
        }

        /// <summary>
        /// Reads Vigente, CantidadAsignada and Total of one detail line. Linea arrives as text and
        /// is compared as a quoted literal. An empty table means the line does not exist.
        /// </summary>
        public DataTable SelectEstadoDetalle(String TipoDocto, String Correlativo, String Linea, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtEstado = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT Vigente, CantidadAsignada, Total ");
                strSql.AppendLine("FROM DocumentoD ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TipoDocto = '$TIPODOCTO$' AND Correlativo = '$CORRELATIVO$' AND LINEA = '$LINEA$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                strSql = strSql.Replace("$LINEA$", EscapaTexto(Linea));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtEstado);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtEstado;
        }

        /// <summary>
        /// Balances a document's value rows against its line total. It sums DOCUMENTOD.TOTAL and
        /// compares that with Total. The rounded absolute difference goes into the DOCUMENTOV row
        /// named 'Descto' when the lines exceed Total, or 'Recargo' otherwise. Only that row's
        /// Monto, MontoIngreso and MontoBimoneda change.
        /// </summary>
        public bool UpdateCuadraTotalesFactura(string TipoDocto, String Correlativo, String Total, Int32 Decimales, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtTotalLineas = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Boolean bSelect = false;
            Boolean bRecargo = false;
            double iRet = 0;
            double iTotalLineas;
            double iTotalDocto;
            double dMontoDif;

            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT SUM(TOTAL) ");
                strSql.AppendLine("FROM DOCUMENTOD ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TIPODOCTO = '$TIPODOCTO$' AND CORRELATIVO = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtTotalLineas);
                // The read connection is closed here; the update below opens a new one on the same
                // SQL object.
                oSql.ConnectionClose();
                bCxconexion = false;

                // SUM without GROUP BY always returns one row, so this check passes whenever the
                // query itself succeeded.
                if (dtTotalLineas.Rows.Count > 0)
                {
                    iTotalLineas = Convert.ToDouble(dtTotalLineas.Rows[0][0].ToString());
                    iTotalDocto = Convert.ToDouble(Total);

                    // Equal totals count as Recargo, so in that case the Recargo row is set to 0.
                    if (iTotalLineas > iTotalDocto) bRecargo = false;
                    else bRecargo = true;

                    // Lines summing 1050.456 with Total 1000 and Decimales 2 give
                    // Math.Round(50.456, 2) = 50.46, written to 'Descto'. Lines summing 950 give
                    // 50, written to 'Recargo'. Math.Round sends exact midpoints to the even
                    // neighbour.
                    dMontoDif = Math.Abs(Math.Round(iTotalLineas - iTotalDocto, Decimales));

                    strSql = new StringBuilder();
                    strSql.AppendLine("UPDATE DOCUMENTOV ");
                    strSql.AppendLine("SET Monto = '$MONTODIF$', MontoIngreso = '$MONTODIF$', MontoBimoneda = '$MONTODIF$' ");
                    strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TipoDocto = '$TIPODOCTO$' AND Correlativo = '$CORRELATIVO$' AND NOMBRE = '$NOMBRE$'");
                    strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                    strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                    strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                    // If the document has no DOCUMENTOV row with the chosen name, the UPDATE
                    // changes nothing and the method still returns true after Commit.
                    strSql = strSql.Replace("$NOMBRE$", (bRecargo ? "Recargo" : "Descto"));
                    strSql = strSql.Replace("$MONTODIF$", dMontoDif.ToString().Replace(",", "."));

                    oSql.ConnectionOpen(sConn);
                    bCxconexion = true;
                    oSql.BeginTransaction();
                    oSql.Write(strSql.ToString(), out iRet);
                    oSql.Commit();
                    oSql.ConnectionClose();
                    bCxconexion = false;
                    bSelect = true;
                }
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                {
                    oSql.Rollback();
                    oSql.ConnectionClose();
                }
                Msg = ex.Message;
            }
            return bSelect;
        }


        public DataTable SelectEstadoDetalle(String TipoDocto, String Correlativo, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtEstado = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT COUNT(*) ");
                strSql.AppendLine("FROM DocumentoD ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TipoDocto = '$TIPODOCTO$' AND Correlativo = '$CORRELATIVO$' AND CantidadAsignada > 0");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));

                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtEstado);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtEstado;
        }
        /// <summary>
        /// Reads only the VIGENCIA flag of one document header. An empty table means the document
        /// does not exist for this company.
        /// </summary>
        public DataTable SelectEstadoDocto(String TipoDocto, String Correlativo, out string Msg)
        {
            syneNia.SQL oSql = new SQL();
            DataTable dtEstado = new DataTable();
            StringBuilder strSql;
            Boolean bCxconexion = false;
            Msg = "";

            try
            {
                strSql = new StringBuilder();
                strSql.AppendLine("SELECT VIGENCIA ");
                strSql.AppendLine("FROM Documento ");
                strSql.AppendLine("WHERE EMPRESA = '$EMPRESA$' AND TipoDocto = '$TIPODOCTO$' AND Correlativo = '$CORRELATIVO$'");
                strSql = strSql.Replace("$EMPRESA$", this.sEmpresa);
                strSql = strSql.Replace("$TIPODOCTO$", EscapaTexto(TipoDocto));
                strSql = strSql.Replace("$CORRELATIVO$", EscapaTexto(Correlativo));
                oSql.ConnectionOpen(sConn);
                bCxconexion = true;
                oSql.Read(strSql.ToString(), out dtEstado);
                oSql.ConnectionClose();
                bCxconexion = false;
            }
            catch (Exception ex)
            {
                if (bCxconexion)
                    oSql.ConnectionClose();

                Msg = ex.Message;
            }
            return dtEstado;
        }
    }
}
