/*
 * Builds domain objects from rows of configurable code tables that the base repository holds as
 * virtual tables. For most kinds, the name of the table is read from the Texto of a row in
 * "CONFIG.TABDOC" keyed by the kind's name. Bodega reads it through getValue or a "GEN_BODEGA" row
 * instead, and Proveedor reads it from a "GEN_COMPRADOR" row. Each kind has a private loader that
 * looks up one row by numeric id or by code, two public overloads that pick the branch, a list
 * method that wraps every row, and a code-list method built on that list. None of these methods
 * throws: failures are recorded on oStatus, so callers must check it after each call.
 */
using System;
using System.Collections.Generic;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.DAServices;
using SYSADEX.Framework.Common;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.Common.DTO;
using ELVAVEL.Comunes.BC;
using ELVAVEL.Comunes.Common.DTO;

namespace ELVAVEL.Comunes.BC.Repositories
{
    public partial class TablasVirtuales : SYSADEX.Framework.BC.Common.bRepositoryBase, System.IDisposable
    {
        /// <summary>
        /// Wraps every row of the table configured for Familia as a Familia bound to the current
        /// session, keeping the table's row order. On any failure the exception goes to oStatus,
        /// and Ret keeps whatever rows were added before the failure, or stays empty.
        /// </summary>
        public void getListFamilia(out IList<Familia> Ret)
        {
            // Assigned before the try so the out parameter is a usable list even when the lookup
            // fails.
            Ret = new List<Familia>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                // The Texto of this configuration row holds the name of the virtual table that
                // stores the Familia rows.
                oParam = base.getRow("CONFIG.TABDOC", "FAMILIA");
                TablaVirtual oTable = new TablaVirtual();
                // Only an exactly empty string is rejected here; a value made only of blanks is
                // passed on to getVirtualTable as a table name.
                if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Familia");
                // Each detail entity of the returned table is expected to be a FilaVirtual whose
                // primitive DTO is a GEN_TABCOD_DTO; either cast throws otherwise, and the
                // exception ends the loop through the catch below.
                oTable = getVirtualTable(oParam.Texto, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    Familia obj = new Familia(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                // The exception is stored rather than rethrown, so the caller only learns of the
                // failure by inspecting oStatus.
                oStatus.SetException(ex);
            }
        }

        /// <summary>
        /// Projects the Codigo of each Familia returned by getListFamilia, in the same order.
        /// </summary>
        public void getListCodFamilia(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<Familia> lFamilia = new List<Familia>();
                // A failure inside getListFamilia is already recorded on oStatus there, and the
                // result is an empty or partial list, so this method simply returns fewer codes
                // rather than reaching its own catch.
                getListFamilia(out lFamilia);
                foreach (Familia o in lFamilia)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                // Reached only if reading Codigo or adding to the list throws.
                oStatus.SetException(ex);
            }
        }


        /// <summary>
        /// Shared loader behind both public loadComuna overloads; an id of 0 selects the lookup by
        /// code, and any other id is passed straight to getRow. Example: loadComuna("X") calls this
        /// with (0, "X") and searches table T, the Texto of CONFIG.TABDOC/COMUNA, for code "X";
        /// loadComuna(5) calls it with (5, "") and asks getRow(5).
        /// </summary>
        private void loadComuna(int idComuna, string sComuna, out Comuna oRet)
        {
            FilaVirtual ofObj = new FilaVirtual();
            // Created before the try, so even when the lookup fails or finds nothing the caller
            // receives a new, unfilled Comuna rather than an unassigned value.
            oRet = new Comuna(moSession);
            try
            {
                // Because 0 means "search by code", a row whose id really is 0 cannot be loaded
                // through the id overload; loadComuna(0) searches by the empty code instead.
                if (idComuna == 0)
                {
                    FilaVirtual oParam = new FilaVirtual();
                    oParam = base.getRow("CONFIG.TABDOC", "COMUNA");
                    if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Comuna");
                    ofObj = getRow(oParam.Texto, sComuna);
                }
                else
                {
                    ofObj = getRow(idComuna);
                }
                // When getRow gives back null, oRet keeps the blank object from above and no error
                // is recorded, so a missing row is not the same as a failed lookup.
                if (ofObj != null) oRet.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofObj.getDTOPrimitive());
            }
            catch (Exception ex)
            {
                // Configuration errors and cast failures both end here; oRet is still the object
                // created above.
                oStatus.SetException(ex);

            }
        }

        /// <summary>
        /// Passes an empty code, which the shared loader ignores whenever idComuna is not 0.
        /// </summary>
        public void loadComuna(int idComuna, out Comuna Ret)
        {
            loadComuna(idComuna, "", out Ret);
        }

        /// <summary>
        /// Fixes the id at 0 so the shared loader takes the lookup-by-code branch.
        /// </summary>
        public void loadComuna(string codigo, out Comuna Ret)
        {
            loadComuna(0, codigo, out Ret);
        }
        /// <summary>
        /// Same pattern as getListFamilia, reading the table named by CONFIG.TABDOC/COMUNA and
        /// wrapping each row as a session-bound Comuna.
        /// </summary>
        public void getListComuna(out IList<Comuna> Ret)
        {
            Ret = new List<Comuna>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                oParam = base.getRow("CONFIG.TABDOC", "COMUNA");
                TablaVirtual oTable = new TablaVirtual();
                if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Comuna");
                oTable = getVirtualTable(oParam.Texto, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    Comuna obj = new Comuna(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Codes come out in the order getListComuna returns the rows; an error there gives an
        /// empty or partial list here, with the error recorded on oStatus.
        /// </summary>
        public void getListCodComuna(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<Comuna> lComuna = new List<Comuna>();
                getListComuna(out lComuna);
                foreach (Comuna o in lComuna)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }

        /// <summary>
        /// Shared loader for Ciudad: id 0 searches the table named by CONFIG.TABDOC/CIUDAD for the
        /// code sCiudad, any other id goes to getRow(id). A null row leaves the new Ciudad
        /// unfilled.
        /// </summary>
        private void loadCiudad(int idCiudad, string sCiudad, out Ciudad oRet)
        {
            FilaVirtual ofObj = new FilaVirtual();
            oRet = new Ciudad(moSession);
            try
            {
                if (idCiudad == 0)
                {
                    FilaVirtual oParam = new FilaVirtual();
                    oParam = base.getRow("CONFIG.TABDOC", "CIUDAD");
                    if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Ciudad");
                    ofObj = getRow(oParam.Texto, sCiudad);
                }
                else
                {
                    ofObj = getRow(idCiudad);
                }
                if (ofObj != null) oRet.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofObj.getDTOPrimitive());
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);

            }
        }

        /// <summary>
        /// With a nonzero id the empty code is never used; with id 0 the search runs for the empty
        /// code.
        /// </summary>
        public void loadCiudad(int idCiudad, out Ciudad Ret)
        {
            loadCiudad(idCiudad, "", out Ret);
        }

        /// <summary>
        /// The id is fixed at 0, so this overload always searches by code.
        /// </summary>
        public void loadCiudad(string codigo, out Ciudad Ret)
        {
            loadCiudad(0, codigo, out Ret);
        }
        /// <summary>
        /// Reads the table named by the Texto of CONFIG.TABDOC/CIUDAD; an empty Texto raises an
        /// exception that is recorded on oStatus, leaving Ret empty.
        /// </summary>
        public void getListCiudad(out IList<Ciudad> Ret)
        {
            Ret = new List<Ciudad>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                oParam = base.getRow("CONFIG.TABDOC", "CIUDAD");
                TablaVirtual oTable = new TablaVirtual();
                if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Ciudad");
                oTable = getVirtualTable(oParam.Texto, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    Ciudad obj = new Ciudad(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Depends on getListCiudad for both the rows and their order, and on its error handling
        /// for failures.
        /// </summary>
        public void getListCodCiudad(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<Ciudad> lCiudad = new List<Ciudad>();
                getListCiudad(out lCiudad);
                foreach (Ciudad o in lCiudad)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }

        /// <summary>
        /// Shared loader for Local with the same id-or-code rule: 0 means look up sLocal in the
        /// table named by CONFIG.TABDOC/LOCAL.
        /// </summary>
        private void loadLocal(int idLocal, string sLocal, out Local oRet)
        {
            FilaVirtual ofObj = new FilaVirtual();
            oRet = new Local(moSession);
            try
            {
                if (idLocal == 0)
                {
                    FilaVirtual oParam = new FilaVirtual();
                    oParam = base.getRow("CONFIG.TABDOC", "LOCAL");
                    if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Local");
                    ofObj = getRow(oParam.Texto, sLocal);
                }
                else
                {
                    ofObj = getRow(idLocal);
                }
                // The row's primitive DTO must be a GEN_TABCOD_DTO; a different type throws here
                // and is recorded on oStatus.
                if (ofObj != null) oRet.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofObj.getDTOPrimitive());
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);

            }
        }

        /// <summary>
        /// Routes to the id branch unless idLocal is 0.
        /// </summary>
        public void loadLocal(int idLocal, out Local Ret)
        {
            loadLocal(idLocal, "", out Ret);
        }

        /// <summary>
        /// Routes to the code branch by passing 0 as the id.
        /// </summary>
        public void loadLocal(string codigo, out Local Ret)
        {
            loadLocal(0, codigo, out Ret);
        }
        /// <summary>
        /// Wraps each row of the table named by CONFIG.TABDOC/LOCAL; a failure part-way through
        /// returns the rows converted so far.
        /// </summary>
        public void getListLocal(out IList<Local> Ret)
        {
            Ret = new List<Local>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                oParam = base.getRow("CONFIG.TABDOC", "LOCAL");
                TablaVirtual oTable = new TablaVirtual();
                if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Local");
                oTable = getVirtualTable(oParam.Texto, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    Local obj = new Local(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Collects the Codigo of each Local from getListLocal, in the same order.
        /// </summary>
        public void getListCodLocal(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<Local> lLocal = new List<Local>();
                getListLocal(out lLocal);
                foreach (Local o in lLocal)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }

        /// <summary>
        /// Shared loader for Pais; the configuration key is "PAIS" and the same rules apply: id 0
        /// searches by code, and a null row leaves an unfilled Pais.
        /// </summary>
        private void loadPais(int idPais, string sPais, out Pais oRet)
        {
            FilaVirtual ofObj = new FilaVirtual();
            oRet = new Pais(moSession);
            try
            {
                if (idPais == 0)
                {
                    FilaVirtual oParam = new FilaVirtual();
                    oParam = base.getRow("CONFIG.TABDOC", "PAIS");
                    if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Pais");
                    ofObj = getRow(oParam.Texto, sPais);
                }
                else
                {
                    ofObj = getRow(idPais);
                }
                if (ofObj != null) oRet.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofObj.getDTOPrimitive());
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);

            }
        }

        /// <summary>
        /// Id overload; 0 falls through to the lookup by the empty code.
        /// </summary>
        public void loadPais(int idPais, out Pais Ret)
        {
            loadPais(idPais, "", out Ret);
        }

        /// <summary>
        /// Code overload; forces the lookup-by-code branch.
        /// </summary>
        public void loadPais(string codigo, out Pais Ret)
        {
            loadPais(0, codigo, out Ret);
        }
        /// <summary>
        /// Lists the rows of the table named by CONFIG.TABDOC/PAIS as session-bound Pais objects.
        /// </summary>
        public void getListPais(out IList<Pais> Ret)
        {
            Ret = new List<Pais>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                oParam = base.getRow("CONFIG.TABDOC", "PAIS");
                TablaVirtual oTable = new TablaVirtual();
                if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Pais");
                oTable = getVirtualTable(oParam.Texto, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    Pais obj = new Pais(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Returns the Pais codes in table order, or fewer codes when getListPais recorded an
        /// error.
        /// </summary>
        public void getListCodPais(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<Pais> lPais = new List<Pais>();
                getListPais(out lPais);
                foreach (Pais o in lPais)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }

        /// <summary>
        /// Shared loader for Grupo, keyed by "GRUPO" in CONFIG.TABDOC for the lookup by code.
        /// </summary>
        private void loadGrupo(int idGrupo, string sGrupo, out Grupo oRet)
        {
            FilaVirtual ofObj = new FilaVirtual();
            oRet = new Grupo(moSession);
            try
            {
                if (idGrupo == 0)
                {
                    FilaVirtual oParam = new FilaVirtual();
                    oParam = base.getRow("CONFIG.TABDOC", "GRUPO");
                    if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Grupo");
                    ofObj = getRow(oParam.Texto, sGrupo);
                }
                else
                {
                    ofObj = getRow(idGrupo);
                }
                if (ofObj != null) oRet.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofObj.getDTOPrimitive());
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);

            }
        }

        /// <summary>
        /// Delegates with an empty code; only meaningful for a nonzero id.
        /// </summary>
        public void loadGrupo(int idGrupo, out Grupo Ret)
        {
            loadGrupo(idGrupo, "", out Ret);
        }

        /// <summary>
        /// Delegates with id 0 so the code is the search key.
        /// </summary>
        public void loadGrupo(string codigo, out Grupo Ret)
        {
            loadGrupo(0, codigo, out Ret);
        }
        /// <summary>
        /// Reads the table named by the Texto of CONFIG.TABDOC/GRUPO and converts every detail row.
        /// </summary>
        public void getListGrupo(out IList<Grupo> Ret)
        {
            Ret = new List<Grupo>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                oParam = base.getRow("CONFIG.TABDOC", "GRUPO");
                TablaVirtual oTable = new TablaVirtual();
                if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Grupo");
                oTable = getVirtualTable(oParam.Texto, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    Grupo obj = new Grupo(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Builds on getListGrupo, so a configuration error there shows up here as an empty list,
        /// with the error already recorded on oStatus.
        /// </summary>
        public void getListCodGrupo(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<Grupo> lGrupo = new List<Grupo>();
                getListGrupo(out lGrupo);
                foreach (Grupo o in lGrupo)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }

        /// <summary>
        /// Shared loader for Estado, keyed by "ESTADO"; with a nonzero id the configuration row is
        /// not read at all.
        /// </summary>
        private void loadEstado(int idEstado, string sEstado, out Estado oRet)
        {
            FilaVirtual ofObj = new FilaVirtual();
            oRet = new Estado(moSession);
            try
            {
                if (idEstado == 0)
                {
                    FilaVirtual oParam = new FilaVirtual();
                    oParam = base.getRow("CONFIG.TABDOC", "ESTADO");
                    if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Estado");
                    ofObj = getRow(oParam.Texto, sEstado);
                }
                else
                {
                    ofObj = getRow(idEstado);
                }
                if (ofObj != null) oRet.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofObj.getDTOPrimitive());
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);

            }
        }

        /// <summary>
        /// An id of 0 reaches the code branch with an empty code.
        /// </summary>
        public void loadEstado(int idEstado, out Estado Ret)
        {
            loadEstado(idEstado, "", out Ret);
        }

        /// <summary>
        /// Always searches by code.
        /// </summary>
        public void loadEstado(string codigo, out Estado Ret)
        {
            loadEstado(0, codigo, out Ret);
        }
        /// <summary>
        /// Converts each row of the table named by CONFIG.TABDOC/ESTADO into a session-bound
        /// Estado.
        /// </summary>
        public void getListEstado(out IList<Estado> Ret)
        {
            Ret = new List<Estado>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                oParam = base.getRow("CONFIG.TABDOC", "ESTADO");
                TablaVirtual oTable = new TablaVirtual();
                if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Estado");
                oTable = getVirtualTable(oParam.Texto, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    Estado obj = new Estado(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Takes the Codigo of each Estado from getListEstado, keeping its order.
        /// </summary>
        public void getListCodEstado(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<Estado> lEstado = new List<Estado>();
                getListEstado(out lEstado);
                foreach (Estado o in lEstado)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }

        /// <summary>
        /// Shared loader for CostoInsumos, using the "COSTOINSUMOS" key only when the id is 0.
        /// </summary>
        private void loadCostoInsumos(int idCostoInsumos, string sCostoInsumos, out CostoInsumos oRet)
        {
            FilaVirtual ofObj = new FilaVirtual();
            oRet = new CostoInsumos(moSession);
            try
            {
                if (idCostoInsumos == 0)
                {
                    FilaVirtual oParam = new FilaVirtual();
                    oParam = base.getRow("CONFIG.TABDOC", "COSTOINSUMOS");
                    if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para CostoInsumos");
                    ofObj = getRow(oParam.Texto, sCostoInsumos);
                }
                else
                {
                    ofObj = getRow(idCostoInsumos);
                }
                if (ofObj != null) oRet.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofObj.getDTOPrimitive());
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);

            }
        }

        /// <summary>
        /// Nonzero ids bypass the configuration lookup entirely.
        /// </summary>
        public void loadCostoInsumos(int idCostoInsumos, out CostoInsumos Ret)
        {
            loadCostoInsumos(idCostoInsumos, "", out Ret);
        }

        /// <summary>
        /// Forces the code branch with id 0.
        /// </summary>
        public void loadCostoInsumos(string codigo, out CostoInsumos Ret)
        {
            loadCostoInsumos(0, codigo, out Ret);
        }
        /// <summary>
        /// Lists the rows of the table named by CONFIG.TABDOC/COSTOINSUMOS.
        /// </summary>
        public void getListCostoInsumos(out IList<CostoInsumos> Ret)
        {
            Ret = new List<CostoInsumos>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                oParam = base.getRow("CONFIG.TABDOC", "COSTOINSUMOS");
                TablaVirtual oTable = new TablaVirtual();
                if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para CostoInsumos");
                oTable = getVirtualTable(oParam.Texto, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    CostoInsumos obj = new CostoInsumos(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Relies on getListCostoInsumos for its rows and for recording any failure.
        /// </summary>
        public void getListCodCostoInsumos(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<CostoInsumos> lCostoInsumos = new List<CostoInsumos>();
                getListCostoInsumos(out lCostoInsumos);
                foreach (CostoInsumos o in lCostoInsumos)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }

        /// <summary>
        /// Bodega's loader differs from the others: it labels oStatus with a context message first,
        /// and it requires a session. It reads the table name through getValue instead of a whole
        /// row, and it rejects a blank name as well as a missing one. The Bodega is built with the
        /// parameterless constructor and is not given the session here.
        /// </summary>
        private void loadBodega(int idBodega, string sBodega, out Bodega oRet)
        {
            // Sets the context for oStatus before any work, so an exception recorded below is
            // reported under this message.
            oStatus.Init("Al intentar cargar Bodega");
            FilaVirtual ofObj = new FilaVirtual();
            oRet = new Bodega();
            try
            {
                // Checked inside the try, so a missing session is recorded on oStatus like any
                // other failure, and the blank Bodega is returned.
                if (moSession == null) throw new Exception("Sesión no puede ser nula");
                if (idBodega == 0)
                {
                    // getValue returns an object; a non-string value makes this cast throw, and
                    // that exception goes to the catch.
                    string sTipoGralBodega = (string)getValue("CONFIG.TABDOC", "BODEGA", "TEXTO");
                    if (sTipoGralBodega == null) throw new Exception("No se pudo recuperar Tipo general de bodega");
                    // Unlike the other loaders, Trim() here also rejects a name made only of
                    // blanks.
                    if (sTipoGralBodega.Trim() == "") throw new Exception("Tipo general de bodega no puede ser vacio");
                    ofObj = getRow(sTipoGralBodega, sBodega);
                }
                else
                {
                    ofObj = getRow(idBodega);
                }
                if (ofObj != null)
                {
                    oRet.SetDTO((GEN_TABCOD_DTO)ofObj.getDTOPrimitive());
                }
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);

            }
        }

        /// <summary>
        /// An id of 0 leads to the code branch with an empty code.
        /// </summary>
        public void loadBodega(int idBodega, out Bodega Ret)
        {
            loadBodega(idBodega, "", out Ret);
        }

        /// <summary>
        /// Forces the lookup by code through id 0.
        /// </summary>
        public void loadBodega(string sBodega, out Bodega Ret)
        {
            loadBodega(0, sBodega, out Ret);
        }
        /// <summary>
        /// Unlike the other list methods, the table is located through the row "GEN_BODEGA" under
        /// "*", and its name is read from that row's Codigo, not its Texto. Each Bodega is bound to
        /// the session with Init after construction.
        /// </summary>
        public void getListBodega(out IList<Bodega> Ret)
        {
            Ret = new List<Bodega>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                oParam.Init(moSession);
                // This assignment replaces the FilaVirtual that was just initialised with the
                // session.
                oParam = base.getRow("*", "GEN_BODEGA");
                TablaVirtual oTable = new TablaVirtual();
                if (oTable == null) throw new Exception("No existen datos para Bodega");
                // The table name is taken from the Codigo of the row read above.
                oTable = getVirtualTable(oParam.Codigo, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    Bodega obj = new Bodega();
                    // Init binds the session here, because the parameterless constructor does not
                    // take one.
                    obj.Init(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Codes come from getListBodega in its row order.
        /// </summary>
        public void getListCodBodega(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<Bodega> lBodega = new List<Bodega>();
                getListBodega(out lBodega);
                foreach (Bodega o in lBodega)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }


        /// <summary>
        /// Proveedor's loader reads its table name from the "COMPRADOR" row of "GEN_COMPRADOR"
        /// instead of CONFIG.TABDOC. The Proveedor is bound to the session through Init, and the
        /// DTO is passed to setDTO without a cast to GEN_TABCOD_DTO.
        /// </summary>
        private void loadProveedor(int idProveedor, string sProveedor, out Proveedor oRet)
        {
            FilaVirtual ofObj = new FilaVirtual();
            oRet = new Proveedor();
            // Init runs before the try, so the returned object is session-bound even when the
            // lookup fails.
            oRet.Init(moSession);
            try
            {
                if (idProveedor == 0)
                {
                    FilaVirtual oParam = new FilaVirtual();
                    // The Texto of this row names the table that holds the Proveedor rows.
                    oParam = base.getRow("GEN_COMPRADOR", "COMPRADOR");
                    if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Proveedor");
                    ofObj = getRow(oParam.Texto, sProveedor);
                }
                else
                {
                    ofObj = getRow(idProveedor);
                }
                // No cast is applied here, so this step does not require a GEN_TABCOD_DTO.
                if (ofObj != null) oRet.setDTO(ofObj.getDTOPrimitive());
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);

            }
        }

        /// <summary>
        /// Id overload; 0 takes the code branch with an empty code.
        /// </summary>
        public void loadProveedor(int idProveedor, out Proveedor Ret)
        {
            loadProveedor(idProveedor, "", out Ret);
        }

        /// <summary>
        /// Code overload; searches the table named by GEN_COMPRADOR/COMPRADOR.
        /// </summary>
        public void loadProveedor(string codigo, out Proveedor Ret)
        {
            loadProveedor(0, codigo, out Ret);
        }
        /// <summary>
        /// Uses the same GEN_COMPRADOR/COMPRADOR row as loadProveedor to find the table. Unlike
        /// that loader, it casts each row to GEN_TABCOD_DTO before passing it to SetDTO.
        /// </summary>
        public void getListProveedor(out IList<Proveedor> Ret)
        {
            Ret = new List<Proveedor>();
            try
            {

                FilaVirtual oParam = new FilaVirtual();
                oParam = base.getRow("GEN_COMPRADOR", "COMPRADOR");
                TablaVirtual oTable = new TablaVirtual();
                if (oParam.Texto == "") throw new Exception("No se ha configurado tabla para Proveedor");
                oTable = getVirtualTable(oParam.Texto, true);
                foreach (SYSADEX.Framework.ICommon.Metadata.IEntity oe in oTable.oListDetails)
                {
                    // Built with the parameterless constructor, then bound to the session through
                    // Init before the DTO is set.
                    Proveedor obj = new Proveedor();
                    obj.Init(moSession);
                    FilaVirtual ofv = (FilaVirtual)oe;
                    obj.SetDTO((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)ofv.getDTOPrimitive());
                    Ret.Add(obj);
                }

            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }
        /// <summary>
        /// Projects Codigo from getListProveedor, so its order and any failure come from that call.
        /// </summary>
        public void getListCodProveedor(out IList<string> Ret)
        {
            Ret = new List<string>();
            try
            {
                IList<Proveedor> lProveedor = new List<Proveedor>();
                getListProveedor(out lProveedor);
                foreach (Proveedor o in lProveedor)
                    Ret.Add(o.Codigo);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
        }

    }
}
