/*
 * TiposDocto reads document-type names through the framework data service. getList stores a system
 * and a document class in two fields, then calls getData. getData builds the "TipoDocumento" query
 * parameters from the session's CodEmpresa and those fields, and fills a DataSet. getList then
 * returns the second column of every row in the first table. Init must run first so that getData
 * has a session.
 */
using System;
using System.Collections.Generic;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.Data.DA;
using System.Data;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Productos.DA;
using ELVAVEL.Comunes.Data.DA;
using SYSADEX.Framework.ICommon.Metadata;
using SYSADEX.Framework.Common.Metadata;


namespace ELVAVEL.Comunes.BC
{
    public class TiposDocto : FilaVirtual
    {
        private ISession moSession;

        public TiposDocto() { }

        public void Init(ISession oSession)
        {
            this.moSession = oSession;
        }

        /// <summary>
        /// This method builds its own parameter list, which replaces the oParams argument before
        /// the query runs.
        /// </summary>
        public bool getData(string CodCmd, out DataSet oDataSet, string sFilter, IList<sysadexIDataParameter> oParams)
        {
            try
            {
                bool retorno = true;
                string queryName = "";

                oDataSet = new DataSet();
                sysadexFrwDAService oDaService = new sysadexFrwDAService();
                oDaService.setSession(this.moSession);

                queryName = "TipoDocumento";
                oParams = new List<sysadexIDataParameter>();

                // Each value is wrapped in single quotes, so a CodEmpresa of 01 is sent as '01'.
                sysadexDataParameter qldaParameter = new sysadexDataParameter("Empresa", "'" + moSession.CodEmpresa + "'");
                oParams.Add(qldaParameter);

                // Only an exact empty string skips this parameter. If getData runs without getList
                // first, _sistema is null, which differs from "", so Sistema is sent as ''.
                if (_sistema != "")
                {   
                    qldaParameter = new sysadexDataParameter("Sistema", "'" + _sistema + "'");
                    oParams.Add(qldaParameter);
                }

                // The same rule applies here: getList's default claseDocto of "" leaves Clase out.
                if (_claseDocto != "")
                {
                    qldaParameter = new sysadexDataParameter("Clase", "'" + _claseDocto + "'");
                    oParams.Add(qldaParameter);
                }

                retorno = oDaService.getData(queryName, ref oDataSet, "", oParams, false, 0);
                
                return retorno;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        private string _sistema;
        private string _claseDocto;
        public bool getList(string sistema, out IList<string> oList, string claseDocto = "")
        {
            bool retorno = true;
            _sistema = sistema;
            _claseDocto = claseDocto;
            oList = new List<string>();
            DataSet odataSet = new DataSet();

            // The two fields must be set before this call, because getData reads them to build its
            // parameters.
            retorno = getData("", out odataSet, "", null);
            // This assumes getData produced at least one table. Zero rows give false and an empty
            // list, while any rows keep getData's result.
            if (odataSet.Tables[0].Rows.Count == 0)
            {
                retorno = false;
            }
            else
            {
                for (int i = 0; i < odataSet.Tables[0].Rows.Count; i++)
                {
                    // Column index 1 of each row is added as text, so three rows give three
                    // strings and a database null becomes "".
                    oList.Add(odataSet.Tables[0].Rows[i].ItemArray[1].ToString());
                }
            }
            
            return retorno;
        }



    }
}
