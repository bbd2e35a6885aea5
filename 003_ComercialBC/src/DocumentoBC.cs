/*
 * Checks whether a document type exists for the company and user given at construction by querying
 * DocumentoDC and treating any returned row as a match. The connection, company and user are
 * stored once and reused on each call.
 */
using System;
using System.Data;

using ComercialDC;

using ralvoTec;
using static ralvoTec.ComercialObj;
using static ralvoTec.ComunesObj;

namespace ComercialBC
{
    public partial class DocumentoBC
    {
        private string sConn;
        private string sEmpresa;
        private string sUsuario;
        private String m_PeriodoLibro;

        public String PeriodoLibro
        {
            get { return m_PeriodoLibro; }
            set { m_PeriodoLibro = value; }
        }
        public DocumentoBC(string strConn, string strEmpresa, string strUsuario)
        {
            this.sConn = strConn;
            this.sEmpresa = strEmpresa;
            this.sUsuario = strUsuario;
        }

        /// <summary>
        /// Returns false with Msg set when the lookup reports an error or throws, so callers must
        /// check Msg to tell "not found" from a failure.
        /// </summary>
        public bool ExisteDocumento(string TipoDocto, out string Msg)
        {
            DataTable dt;
            DocumentoDC oDocumentoDC;
            bool Existe = false;
            Msg = "";
            try
            {
                dt = new DataTable();
                oDocumentoDC = new DocumentoDC(sConn, sEmpresa);
                dt = oDocumentoDC.ExistTipoDocto(TipoDocto, sUsuario, out Msg);

                // A non-empty message from the data layer is rethrown so the catch block handles
                // it like any other exception.
                if (Msg != "") throw new Exception(Msg);

                if (dt.Rows.Count > 0)
                    Existe = true;

            }
            catch (Exception ex)
            {
                Msg = ex.Message;
            }

            return Existe;
        }
    }
}
