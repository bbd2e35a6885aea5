/*
 * Reads classification catalogs (product type, subtype, account type, units of measure,
 * salesperson, zone, cost center, family) that are stored as rows of virtual tables. For most
 * catalogs the table name is found indirectly: the row keyed by the catalog code under
 * "CONFIG.TABDOC" holds the real table name in its Texto. List methods load that table's detail
 * rows and wrap each GEN_TABCOD_DTO in a typed object bound to the session. Load methods fetch one
 * row, either by numeric id or, when the id is 0, by code within the configured table. Most
 * methods catch exceptions into oStatus instead of rethrowing, so callers get an empty list or an
 * unpopulated object and must read oStatus to tell failure from an empty result.
 */
#region Using
using System;
using System.Collections.Generic;
using System.Linq;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.DataAccessService;
using SYSADEX.Framework.DataAccessService.Linq;
using SYSADEX.Framework.ICommon.Metadata;
#endregion

namespace ELVAVEL.Comunes.BC.Repositories
{
    public partial class TablasVirtuales : bRepositoryBase, IDisposable
    {
        #region TIPOPRODUCTO
        /// <summary>
        /// Builds the product type list from the virtual table named in the Texto of config row
        /// "CONFIG.TABDOC"/"TIPOPRODUCTO". It does not call oStatus.Init, so any earlier status
        /// context stays in place. An error is recorded in oStatus and Ret keeps whatever was added
        /// before the failure.
        /// </summary>
        public void getListTipoProducto(out IList<TipoProducto> Ret)
        {
            // Ret is assigned before the try so the out parameter is always set, even when the
            // config lookup throws.
            Ret = new List<TipoProducto>();

            try
            {
                FilaVirtual oRow = new FilaVirtual();
                oRow = getRow("CONFIG.TABDOC", "TIPOPRODUCTO"); //ALMACENA ID Y NOMBRE DE LA TABLA
                TablaVirtual oTable = new TablaVirtual();
                // Stops before getVirtualTable when the config row has no table name, turning a
                // missing configuration into an oStatus error instead of a lookup on a blank name.
                if (oRow.Texto == "") throw new Exception("No se ha configurado tabla para TipoProducto");
                oTable = getVirtualTable(oRow.Texto, true);
                TipoProducto auxDTO;
                foreach (FilaVirtual oRowTabCod in oTable.oListDetails)
                {
                    auxDTO = new TipoProducto(moSession);
                    // The cast to GEN_TABCOD_DTO throws InvalidCastException for a row holding
                    // another DTO type. The catch records it, and the rows already added stay in
                    // Ret, so the result can be partial.
                    auxDTO.SetDTO((GEN_TABCOD_DTO)oRowTabCod.getDTOPrimitive());
                    Ret.Add(auxDTO);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }

        /// <summary>
        /// Takes a different path from the out overload: it reads DTOs through
        /// getListDTO("GEN_TIPOPRODUCTO") instead of the CONFIG.TABDOC indirection, and returns the
        /// list directly. oStatus.Init sets the status context before any work, so a later
        /// SetException is reported under that message.
        /// </summary>
        public IList<TipoProducto> getListTipoProducto()
        {
            oStatus.Init("Al intentar obtener lista de periodos");
            IList<TipoProducto> Ret = new List<TipoProducto>();
            try
            {
                // A null session is rejected before any DTO is built, so the caller gets an empty
                // list with the error recorded in oStatus.
                if (moSession == null) 
                {
                    throw new Exception("Sesión no puede ser nula");
                }
                foreach (GEN_TABCOD_DTO dto in getListDTO("GEN_TIPOPRODUCTO"))
                {
                    TipoProducto auxDTO = new TipoProducto(moSession);
                    // The object is bound to the session twice, once through the constructor and
                    // once through Init, before SetDTO fills it.
                    auxDTO.Init(moSession);
                    auxDTO.SetDTO(dto);
                    Ret.Add(auxDTO);
                }
            }
            catch (Exception Ex) { oStatus.SetException(Ex); }
            return Ret;
        }

        /// <summary>
        /// Projects only Codigo from the out overload of getListTipoProducto. If that call fails it
        /// records the error itself and returns what it gathered, so this method's own catch does
        /// not fire and Ret may be empty or partial.
        /// </summary>
        public void getListCodTipoProducto(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<TipoProducto> Lst = new List<TipoProducto>();
                getListTipoProducto(out Lst);
                List<string> auxRet = new List<string>();
                foreach (TipoProducto oDTO in Lst)
                {
                    Ret.Add(oDTO.Codigo);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }
        #endregion



        #region SUBTIPO
        /// <summary>
        /// Shared loader. A nonzero id reads the row directly and ignores sSubTipo. An id of 0
        /// first resolves the configured subtype table and then searches it for sSubTipo. Example:
        /// (0, "X") calls getRow("CONFIG.TABDOC","SUBTIPO"), which yields Texto T, then getRow(T,
        /// "X"). oRet is created before the try so the caller always receives an object.
        /// </summary>
        private void loadSubTipo(int idSubTipo, string sSubTipo, out SubTipo oRet)
        {
            FilaVirtual oRow = new FilaVirtual();
            oRet = new SubTipo(moSession);
            try
            {
                if (idSubTipo == 0)
                {
                    FilaVirtual oRowConfiSubTipo = new FilaVirtual();
                    oRowConfiSubTipo = getRow("CONFIG.TABDOC", "SUBTIPO");
                    if (oRowConfiSubTipo.Texto == "") throw new Exception("No se ha configurado tabla para SubTipo");
                    oRow = getRow(oRowConfiSubTipo.Texto, sSubTipo);
                }
                else oRow = getRow(idSubTipo);
                // A null row leaves oRet as a fresh object without data and records nothing in
                // oStatus, so "not found" looks like success to the caller.
                if (oRow != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oRow.getDTOPrimitive());
            }
            catch (Exception e) { oStatus.SetException(e); }
        }
        /// <summary>
        /// Lookup by id. The empty code is used only if idSubTipo is 0, in which case the
        /// configured table is searched for an empty code.
        /// </summary>
        public void loadSubTipo(int idSubTipo, out SubTipo Ret)
        {
            loadSubTipo(idSubTipo, "", out Ret);
        }

        /// <summary>
        /// Lookup by code. Fixing the id to 0 always sends the search through the CONFIG.TABDOC
        /// indirection.
        /// </summary>
        public void loadSubTipo(string codigo, out SubTipo Ret)
        {
            loadSubTipo(0, codigo, out Ret);
        }

        /// <summary>
        /// Same flow as the product type list, driven by config key "SUBTIPO". A missing
        /// configuration or a bad row cast is recorded in oStatus, and Ret keeps the rows added so
        /// far.
        /// </summary>
        public void getListSubTipo(out IList<SubTipo> Ret)
        {
            Ret = new List<SubTipo>();
            try
            {
                FilaVirtual oRow = new FilaVirtual();
                oRow = getRow("CONFIG.TABDOC", "SUBTIPO"); //ALMACENA ID Y NOMBRE DE LA TABLA
                TablaVirtual oTable = new TablaVirtual();
                if (oRow.Texto == "") throw new Exception("No se ha configurado tabla para SubTipo");
                oTable = getVirtualTable(oRow.Texto, true);
                SubTipo auxDTO;
                foreach (FilaVirtual oRowTabCod in oTable.oListDetails)
                {
                    auxDTO = new SubTipo(moSession);
                    auxDTO.SetDTO((GEN_TABCOD_DTO)oRowTabCod.getDTOPrimitive());
                    Ret.Add(auxDTO);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }

        /// <summary>
        /// Returns the Codigo of each subtype from getListSubTipo. Errors are recorded by the inner
        /// call, so a failure shows up as an empty or short list plus an oStatus entry.
        /// </summary>
        public void getListCodSubTipo(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<SubTipo> Lst = new List<SubTipo>();
                getListSubTipo(out Lst);
                List<string> auxRet = new List<string>();
                foreach (SubTipo oDTO in Lst)
                {
                    Ret.Add(oDTO.Codigo);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }

        #endregion


        #region TIPOCTA
        /// <summary>
        /// Account-type loader with the same rules as loadSubTipo: a nonzero id reads the row
        /// directly, an id of 0 searches the table named by config key "TIPOCTA", and a missing row
        /// leaves an unpopulated object.
        /// </summary>
        private void loadTipoCta(int idTipoCta, string sTipoCta, out TipoCta oRet)
        {
            FilaVirtual oRow = new FilaVirtual();
            oRet = new TipoCta(moSession);
            try
            {
                if (idTipoCta == 0)
                {
                    FilaVirtual oRowConfiTipoCta = new FilaVirtual();
                    oRowConfiTipoCta = getRow("CONFIG.TABDOC", "TIPOCTA");
                    if (oRowConfiTipoCta.Texto == "") throw new Exception("No se ha configurado tabla para TipoCta");
                    oRow = getRow(oRowConfiTipoCta.Texto, sTipoCta);
                }
                else oRow = getRow(idTipoCta);
                if (oRow != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oRow.getDTOPrimitive());
            }
            catch (Exception e) { oStatus.SetException(e); }
        }
        /// <summary>
        /// Lookup by id, delegating to the shared loader with an empty code.
        /// </summary>
        public void loadTipoCta(int idTipoCta, out TipoCta Ret)
        {
            loadTipoCta(idTipoCta, "", out Ret);
        }

        /// <summary>
        /// Lookup by code. The id of 0 forces the configured-table search.
        /// </summary>
        public void loadTipoCta(string codigo, out TipoCta Ret)
        {
            loadTipoCta(0, codigo, out Ret);
        }

        /// <summary>
        /// Lists account types from the table named by config row "TIPOCTA". Each detail row
        /// becomes a session-bound TipoCta.
        /// </summary>
        public void getListTipoCta(out IList<TipoCta> Ret)
        {
            Ret = new List<TipoCta>();
            try
            {
                FilaVirtual oRow = new FilaVirtual();
                oRow = getRow("CONFIG.TABDOC", "TIPOCTA"); //ALMACENA ID Y NOMBRE DE LA TABLA
                TablaVirtual oTable = new TablaVirtual();
                if (oRow.Texto == "") throw new Exception("No se ha configurado tabla para TipoCta");
                oTable = getVirtualTable(oRow.Texto, true);
                TipoCta auxDTO;
                foreach (FilaVirtual oRowTabCod in oTable.oListDetails)
                {
                    auxDTO = new TipoCta(moSession);
                    auxDTO.SetDTO((GEN_TABCOD_DTO)oRowTabCod.getDTOPrimitive());
                    Ret.Add(auxDTO);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }

        /// <summary>
        /// Codes only, taken from getListTipoCta. The inner method's errors land in oStatus and
        /// leave this list empty or partial.
        /// </summary>
        public void getListCodTipoCta(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<TipoCta> Lst = new List<TipoCta>();
                getListTipoCta(out Lst);
                List<string> auxRet = new List<string>();
                foreach (TipoCta oDTO in Lst)
                {
                    Ret.Add(oDTO.Codigo);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }
        #endregion


        #region UNIDADESMEDIDA
        /// <summary>
        /// Both this loader and the list method use the singular config key "UNIDADESMEDIDA", while
        /// the type and method names are plural. Otherwise it follows the same id/code rules as the
        /// other loaders.
        /// </summary>
        private void loadUnidadesMedidas(int idUnidadesMedidas, string sUnidadesMedidas, out UnidadesMedidas oRet)
        {
            FilaVirtual oRow = new FilaVirtual();
            oRet = new UnidadesMedidas(moSession);
            try
            {
                if (idUnidadesMedidas == 0)
                {
                    FilaVirtual oRowConfiUnidadesMedidas = new FilaVirtual();
                    oRowConfiUnidadesMedidas = getRow("CONFIG.TABDOC", "UNIDADESMEDIDA");
                    if (oRowConfiUnidadesMedidas.Texto == "") throw new Exception("No se ha configurado tabla para UnidadesMedidas");
                    oRow = getRow(oRowConfiUnidadesMedidas.Texto, sUnidadesMedidas);
                }
                else oRow = getRow(idUnidadesMedidas);
                if (oRow != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oRow.getDTOPrimitive());
            }
            catch (Exception e) { oStatus.SetException(e); }
        }
        /// <summary>
        /// Lookup by id, delegating with an empty code.
        /// </summary>
        public void loadUnidadesMedidas(int idUnidadesMedidas, out UnidadesMedidas Ret)
        {
            loadUnidadesMedidas(idUnidadesMedidas, "", out Ret);
        }

        /// <summary>
        /// Lookup by code, delegating with id 0 so the configured table is searched.
        /// </summary>
        public void loadUnidadesMedidas(string codigo, out UnidadesMedidas Ret)
        {
            loadUnidadesMedidas(0, codigo, out Ret);
        }

        /// <summary>
        /// Lists units of measure from the table named by config row "UNIDADESMEDIDA". A failure
        /// partway keeps the rows already added.
        /// </summary>
        public void getListUnidadesMedidas(out IList<UnidadesMedidas> Ret)
        {
            Ret = new List<UnidadesMedidas>();
            try
            {
                FilaVirtual oRow = new FilaVirtual();
                oRow = getRow("CONFIG.TABDOC", "UNIDADESMEDIDA"); //ALMACENA ID Y NOMBRE DE LA TABLA
                TablaVirtual oTable = new TablaVirtual();
                if (oRow.Texto == "") throw new Exception("No se ha configurado tabla para UnidadesMedidas");
                oTable = getVirtualTable(oRow.Texto, true);
                UnidadesMedidas auxDTO;
                foreach (FilaVirtual oRowTabCod in oTable.oListDetails)
                {
                    auxDTO = new UnidadesMedidas(moSession);
                    auxDTO.SetDTO((GEN_TABCOD_DTO)oRowTabCod.getDTOPrimitive());
                    Ret.Add(auxDTO);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }

        /// <summary>
        /// Codes only, built from getListUnidadesMedidas.
        /// </summary>
        public void getListCodUnidadesMedidas(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<UnidadesMedidas> Lst = new List<UnidadesMedidas>();
                getListUnidadesMedidas(out Lst);
                List<string> auxRet = new List<string>();
                foreach (UnidadesMedidas oDTO in Lst)
                {
                    Ret.Add(oDTO.Codigo);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }
        #endregion



        #region VENDEDOR

        /// <summary>
        /// Unlike the other loaders, Vendedor is built with a parameterless constructor and then
        /// bound through Init(moSession). Both steps happen before the try, so an exception from
        /// Init reaches the caller instead of oStatus.
        /// </summary>
        private void loadVendedor(int idVendedor, string sVendedor, out Vendedor oRet)
        {
            FilaVirtual oRow = new FilaVirtual();
            oRet = new Vendedor();
            oRet.Init(moSession);
            try
            {
                if (idVendedor == 0)
                {
                    FilaVirtual oRowConfiVendedor = new FilaVirtual();
                    oRowConfiVendedor = getRow("CONFIG.TABDOC", "VENDEDOR");
                    if (oRowConfiVendedor.Texto == "") throw new Exception("No se ha configurado tabla para Vendedor");
                    oRow = getRow(oRowConfiVendedor.Texto, sVendedor);
                }
                else oRow = getRow(idVendedor);
                // As in the other loaders, a missing row leaves the initialised but empty Vendedor
                // in place without an oStatus error.
                if (oRow != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oRow.getDTOPrimitive());
            }
            catch (Exception e) { oStatus.SetException(e); }
        }
        /// <summary>
        /// Lookup by id, delegating with an empty code.
        /// </summary>
        public void loadVendedor(int idVendedor, out Vendedor Ret)
        {
            loadVendedor(idVendedor, "", out Ret);
        }

        /// <summary>
        /// Lookup by code, delegating with id 0.
        /// </summary>
        public void loadVendedor(string codigo, out Vendedor Ret)
        {
            loadVendedor(0, codigo, out Ret);
        }

        public void getListVendedor(out IList<Vendedor> Ret)
        {
            Ret = new List<Vendedor>();
            try
            {
                FilaVirtual oRow = new FilaVirtual();
                // The key here is spelled "Vendedor", while loadVendedor looks up "VENDEDOR". Keep
                // this in mind when changing the configuration row.
                oRow = getRow("CONFIG.TABDOC", "Vendedor"); //ALMACENA ID Y NOMBRE DE LA TABLA
                TablaVirtual oTable = new TablaVirtual();
                if (oRow.Texto == "") throw new Exception("No se ha configurado tabla para Vendedor");
                oTable = getVirtualTable(oRow.Texto, true);
                Vendedor auxDTO;
                foreach (FilaVirtual oRowTabCod in oTable.oListDetails)
                {
                    auxDTO = new Vendedor();
                    // Each list item gets the same two-step construction as in loadVendedor:
                    // construct, then Init with the session before SetDTO.
                    auxDTO.Init(moSession);
                    auxDTO.SetDTO((GEN_TABCOD_DTO)oRowTabCod.getDTOPrimitive());
                    Ret.Add(auxDTO);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }

        /// <summary>
        /// Codes only, built from the out overload of getListVendedor.
        /// </summary>
        public void getListCodVendedor(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<Vendedor> Lst = new List<Vendedor>();
                getListVendedor(out Lst);
                List<string> auxRet = new List<string>();
                foreach (Vendedor oDTO in Lst)
                {
                    Ret.Add(oDTO.Codigo);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }
        #endregion



        #region ZONA

        /// <summary>
        /// Zone loader. A nonzero id reads the row directly, an id of 0 searches the table named by
        /// config key "ZONA", and a null row yields an empty Zona.
        /// </summary>
        private void loadZona(int idZona, string sZona, out Zona oRet)
        {
            FilaVirtual oRow = new FilaVirtual();
            oRet = new Zona(moSession);
            try
            {
                if (idZona == 0)
                {
                    FilaVirtual oRowConfiZona = new FilaVirtual();
                    oRowConfiZona = getRow("CONFIG.TABDOC", "ZONA");
                    if (oRowConfiZona.Texto == "") throw new Exception("No se ha configurado tabla para Zona");
                    oRow = getRow(oRowConfiZona.Texto, sZona);
                }
                else oRow = getRow(idZona);
                if (oRow != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oRow.getDTOPrimitive());
            }
            catch (Exception e) { oStatus.SetException(e); }
        }
        /// <summary>
        /// Lookup by id, delegating with an empty code.
        /// </summary>
        public void loadZona(int idZona, out Zona Ret)
        {
            loadZona(idZona, "", out Ret);
        }

        /// <summary>
        /// Lookup by code, delegating with id 0.
        /// </summary>
        public void loadZona(string codigo, out Zona Ret)
        {
            loadZona(0, codigo, out Ret);
        }

        /// <summary>
        /// Lists zones from the table named by config row "ZONA". Errors go to oStatus, and the
        /// rows already added are kept.
        /// </summary>
        public void getListZona(out IList<Zona> Ret)
        {
            Ret = new List<Zona>();
            try
            {
                FilaVirtual oRow = new FilaVirtual();
                oRow = getRow("CONFIG.TABDOC", "ZONA"); //ALMACENA ID Y NOMBRE DE LA TABLA
                TablaVirtual oTable = new TablaVirtual();
                if (oRow.Texto == "") throw new Exception("No se ha configurado tabla para Zona");
                oTable = getVirtualTable(oRow.Texto, true);
                Zona auxDTO;
                foreach (FilaVirtual oRowTabCod in oTable.oListDetails)
                {
                    auxDTO = new Zona(moSession);
                    auxDTO.SetDTO((GEN_TABCOD_DTO)oRowTabCod.getDTOPrimitive());
                    Ret.Add(auxDTO);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }

        /// <summary>
        /// Codes only, from getListZona.
        /// </summary>
        public void getListCodZona(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<Zona> Lst = new List<Zona>();
                getListZona(out Lst);
                List<string> auxRet = new List<string>();
                foreach (Zona oDTO in Lst)
                {
                    Ret.Add(oDTO.Codigo);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }
        #endregion



        #region CCOSTO

        /// <summary>
        /// Cost-center loader following the same id/code rules, with config key "CCOSTO".
        /// </summary>
        private void loadCCosto(int idCCosto, string sCCosto, out CCosto oRet)
        {
            FilaVirtual oRow = new FilaVirtual();
            oRet = new CCosto(moSession);
            try
            {
                if (idCCosto == 0)
                {
                    FilaVirtual oRowConfiCCosto = new FilaVirtual();
                    oRowConfiCCosto = getRow("CONFIG.TABDOC", "CCOSTO");
                    if (oRowConfiCCosto.Texto == "") throw new Exception("No se ha configurado tabla para CCosto");
                    oRow = getRow(oRowConfiCCosto.Texto, sCCosto);
                }
                else oRow = getRow(idCCosto);
                if (oRow != null)
                    oRet.SetDTO((GEN_TABCOD_DTO) oRow.getDTOPrimitive());
            }
            catch (Exception e) { oStatus.SetException(e); }
        }
        /// <summary>
        /// Lookup by id, delegating with an empty code.
        /// </summary>
        public void loadCCosto(int idCCosto, out CCosto Ret)
        {
            loadCCosto(idCCosto, "", out Ret);
        }

        /// <summary>
        /// Lookup by code, delegating with id 0.
        /// </summary>
        public void loadCCosto(string codigo, out CCosto Ret)
        {
            loadCCosto(0, codigo, out Ret);
        }

        /// <summary>
        /// Lists cost centers from the virtual table named by config row "CCOSTO". This can differ
        /// from the no-argument overload below, which reads TABLA "CCOSTO" directly.
        /// </summary>
        public void getListCCosto(out IList<CCosto> Ret)
        {
            Ret = new List<CCosto>();
            try
            {
                FilaVirtual oRow = new FilaVirtual();
                oRow = getRow("CONFIG.TABDOC", "CCOSTO"); //ALMACENA ID Y NOMBRE DE LA TABLA
                TablaVirtual oTable = new TablaVirtual();
                if (oRow.Texto == "") throw new Exception("No se ha configurado tabla para CCosto");
                oTable = getVirtualTable(oRow.Texto, true);
                CCosto auxDTO;
                foreach (FilaVirtual oRowTabCod in oTable.oListDetails)
                {
                    auxDTO = new CCosto(moSession);
                    auxDTO.SetDTO((GEN_TABCOD_DTO) oRowTabCod.getDTOPrimitive());
                    Ret.Add(auxDTO);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }

        /// <summary>
        /// Queries oTabCodSet directly for the session's company, TIPO "*" and TABLA "CCOSTO". It
        /// drops any code starting with "CONFIG", "CFG." or "FACTOR." and keeps only CODIGO.
        /// Example: codes "CONFIG.X", "CFG.Y", "A01" yield ["A01"]. This method has no try/catch
        /// and does not touch oStatus, so query failures or a null session throw to the caller.
        /// </summary>
        public IList<String> getListCCosto()
        {
            IList<String> Ret = new List<String>();
            IQueryable<String> paCCost = oTabCodSet.Where(d => d.EMPRESA == moSession.CodEmpresa && d.TIPO == "*"
                                        && d.TABLA == "CCOSTO" && d.CODIGO.StartsWith("CONFIG") == false
                                        && d.CODIGO.StartsWith("CFG.") == false
                                        && d.CODIGO.StartsWith("FACTOR.") == false).Select(d => d.CODIGO);
            // The query built above executes here. The results are then copied into the IList
            // returned to the caller.
            List<string> auxRet = paCCost.ToList();
            foreach (string oDTO in auxRet)
            {
                Ret.Add(oDTO);
            }
            return Ret;
        }

        /// <summary>
        /// Uses the out overload of getListCCosto, so the codes come from the
        /// CONFIG.TABDOC-configured table, not from the direct query.
        /// </summary>
        public void getListCodCCosto(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<CCosto> Lst = new List<CCosto>();
                getListCCosto(out Lst);
                List<string> auxRet = new List<string>();
                foreach (CCosto oDTO in Lst)
                {
                    Ret.Add(oDTO.Codigo);
                }
            }
            catch (Exception ex) { oStatus.SetException(ex); }
        }        
        #endregion



        #region FAMILIA
        /// <summary>
        /// Family loader with the same rules as the others, using config key "FAMILIA": a nonzero
        /// id reads the row directly, an id of 0 searches by code, and failures go to oStatus.
        /// </summary>
        private void loadFamilia(int idFamilia, string sFamilia, out Familia oRet)
        {
            FilaVirtual oRow = new FilaVirtual();
            oRet = new Familia(moSession);
            try
            {
                if (idFamilia == 0)
                {
                    FilaVirtual oRowConfiFamilia = new FilaVirtual();
                    oRowConfiFamilia = getRow("CONFIG.TABDOC", "FAMILIA");
                    if (oRowConfiFamilia.Texto == "") throw new Exception("No se ha configurado tabla para Familia");
                    oRow = getRow(oRowConfiFamilia.Texto, sFamilia);
                }
                else oRow = getRow(idFamilia);
                if (oRow != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oRow.getDTOPrimitive());
            }
            catch (Exception e) { oStatus.SetException(e); }
        }
        /// <summary>
        /// Lookup by id, delegating with an empty code.
        /// </summary>
        public void loadFamilia(int idFamilia, out Familia Ret)
        {
            loadFamilia(idFamilia, "", out Ret);
        }

        /// <summary>
        /// Lookup by code, delegating with id 0 so the table configured under "FAMILIA" is
        /// searched.
        /// </summary>
        public void loadFamilia(string codigo, out Familia Ret)
        {
            loadFamilia(0, codigo, out Ret);
        }
        #endregion
    }
}
