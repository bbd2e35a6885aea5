/*
 * Loads the period configuration codes for the session's company through the framework data
 * service. The constructor stores the session and fetches its object context and repository.
 * getData always runs the gen_tabcod command, filtered by company and by type CONFIG.PERIODO.
 * getList calls getData and returns each row's code.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.ICommon;
using sysadexFrwCommon;
using ELVAVEL.Comunes.BC.Auxiliares;
using SYSADEX.Framework.Data.DA;
using ELVAVEL.Comunes.Common.DTO;
using System.Data;
using System.Collections.Generic;
using SYSADEX.Framework.ICommon.Data;
using SYSADEX.Framework.ICommon.Metadata;
using SYSADEX.Framework.Common.Metadata;
using SYSADEX.Framework.ICommon.Metadata.Constraint;
using SYSADEX.Framework.Common.Metadata.Constraint;

namespace ELVAVEL.Comunes.BC
{
    public class PeriodosSistema : SYSADEX.Framework.BC.Common.bObjectBase
    {
        private IObjectContext oContext = null;
        private SYSADEX.Framework.ICommon.IRepository oRep = null;
        #region Constructores

        public PeriodosSistema() { }

        /// <summary>
        /// Any exception from fetching the context or repository is swallowed, which leaves
        /// oContext or oRep null.
        /// </summary>
        public PeriodosSistema(SYSADEX.Framework.ICommon.ISession oSession)
            : base(oSession)
        {
            this.moSession = oSession;
            try
            {
                this.oContext = this.moSession.GetCurObjectContext();
                this.oRep = this.moSession.GetCurRepository();
            }
            catch (Exception)
            {
            }
        }
        #endregion
        /// <summary>
        /// CodCmd and sFilter are never read, and the incoming oParams is replaced. The command and
        /// parameters are fixed, so every caller gets the same result set.
        /// </summary>
        public bool getData(string CodCmd
            , out DataSet oDataSet
            , string sFilter
            , IList<sysadexIDataParameter> oParams
            )
        {
            try
            {
                bool Resultado = true;
                string strCmd = "";
                oDataSet = new DataSet();
                sysadexFrwDAService oServicios = new sysadexFrwDAService();
                oServicios.setSession(this.moSession);

                strCmd = "gen_tabcod";
                // The Empresa parameter, taken from the session's company code, and the Tipo
                // parameter together select the rows.
                oParams = new List<sysadexIDataParameter>();
                sysadexDataParameter oPar =
                                new sysadexDataParameter("Empresa", moSession.CodEmpresa);
                oParams.Add(oPar);
                oPar =
                     new sysadexDataParameter("Tipo", "CONFIG.PERIODO");
                oParams.Add(oPar);
                // The data service fills oDataSet by reference, and its boolean result is returned
                // unchanged.
                Resultado = oServicios.getData(strCmd, ref oDataSet, "", oParams, false, 0, null);
                return Resultado;

            }
            catch (System.Exception sEx)
            {
                throw sEx;
            }



        }

        public bool getList(out IList<string> oList)
        {
            bool result = true;
            oList = new List<string>();
            DataSet oDs = new DataSet();

            // Placeholder arguments are enough here because getData supplies its own command and
            // parameters.
            result = getData(
                    ""
                    , out oDs
                    , ""
                    , null
                );
            // Columns are read by position from the first table: index 2 is the code and index 3
            // the mnemonic. Only the code is added, so a row whose third column holds "P1" adds
            // "P1".
            for (int i = 0; i < oDs.Tables[0].Rows.Count; i++)
            {
                GEN_TABCOD_DTO odto = new GEN_TABCOD_DTO();
                odto.CODIGO = oDs.Tables[0].Rows[i].ItemArray[2].ToString(); //CODIGO
                odto.NEMOTECNICO = oDs.Tables[0].Rows[i].ItemArray[3].ToString(); //NEMOTECNICO
                oList.Add(odto.CODIGO.ToString());
            }
            return result;
        }
    }
}
