/*
 * Loads entries from the repository's virtual code tables and wraps each one in a typed object
 * bound to the current session (`moSession`). Each table follows the same pattern. A private
 * loader picks a lookup by code when the id is 0, or a lookup by id otherwise. Public overloads
 * fix one of those two keys. A list method reads the whole table through `getVirtualTable`, and a
 * codes method reduces that list to each item's `Codigo`. Exceptions raised inside the lookups are
 * caught and recorded with `oStatus.SetException` instead of being rethrown, so callers must
 * inspect the status and cannot rely on a thrown error.
 */
using System;
using System.Collections.Generic;
using SYSADEX.Framework.Common;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.ICommon.Metadata;
using ELVAVEL.Comunes.Common.DTO;

namespace ELVAVEL.Comunes.BC.Repositories
{
    public partial class TablasVirtuales : SYSADEX.Framework.BC.Common.bRepositoryBase, IDisposable
    {
        #region Tabla PagoCompras
        /// <summary>
        /// Resolves one `GEN_PAGOCOMPRAS` entry by id or by code. For example, (0, "X") calls
        /// `getRow("GEN_PAGOCOMPRAS", "X")`, while (15, anything) calls `getRow(15)` and ignores
        /// the code. The id path passes no table name, so that row is found by its id alone.
        /// </summary>
        private void loadPagoCompras(int idPagoCompras, string sPagoCompras, out PagoCompras oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            // Assigned before the try so the out parameter holds an object even when the lookup
            // throws; in that case the caller gets an instance with no DTO applied.
            oRet = new PagoCompras(this.moSession);

            try
            {
                // Zero is the sentinel that selects the code lookup, so an entry whose id really
                // is 0 cannot be fetched through the id path.
                if (idPagoCompras == 0)
                    oFila = getRow("GEN_PAGOCOMPRAS", sPagoCompras); 
                else
                    oFila = getRow(idPagoCompras); 
      
                // When no row matches, `oRet` stays as the blank instance built above and nothing
                // is written to `oStatus`, so a miss looks like success to the caller.
                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                // The exception is recorded on the repository's status object and not rethrown, so
                // the caller receives the blank `oRet` and has to check `oStatus` to tell a
                // failure from a miss.
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// The empty code is only ignored when the id is non-zero. Calling this with id 0 runs
        /// `getRow("GEN_PAGOCOMPRAS", "")`, a code lookup with an empty code.
        /// </summary>
        public void loadPagoCompras(int idPagoCompras, out PagoCompras Ret)
        {
            loadPagoCompras(idPagoCompras, "", out Ret);
        }

        /// <summary>
        /// Passing 0 as the id forces the private loader onto the code lookup, whatever the code
        /// value is.
        /// </summary>
        public void loadPagoCompras(String codigo, out PagoCompras Ret)
        {
            loadPagoCompras(0, codigo, out Ret);
        }

        /// <summary>
        /// Builds one `PagoCompras` per row of the table, in the order `oListDetails` yields them.
        /// The out list is created before the try, so on any failure the caller gets whatever was
        /// added before the error.
        /// </summary>
        public void getListPagoCompras(out IList<PagoCompras> Ret)
        {
            Ret = new List<PagoCompras>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("GEN_PAGOCOMPRAS", true);

                // Throwing here sends control to this method's own catch, which records the
                // message in `oStatus` and leaves `Ret` empty.
                if (oTabla == null) throw new Exception("No existen datos para PagoCompras");

                PagoCompras oItem;
                FilaVirtual oFila;
                // Each row is cast to `FilaVirtual` and its primitive to `GEN_TABCOD_DTO`. If
                // either cast fails, the loop stops at that row, the error is recorded, and `Ret`
                // keeps only the earlier items.
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new PagoCompras(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Returns the codes of the table's entries in list order, keeping duplicates. Because
        /// `getListPagoCompras` already catches its own errors, a missing table yields an empty
        /// list here, with the failure recorded by the inner call.
        /// </summary>
        public void getListCodPagoCompras(out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<PagoCompras> oItems;
                getListPagoCompras(out oItems);

                foreach (PagoCompras item in oItems)
                {
                    // Reads `Codigo` from each wrapped item; this catch only sees errors from this
                    // projection, not from loading the table.
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla PagoVentas
        /// <summary>
        /// Same id-or-code dispatch as the `PagoCompras` loader, against `GEN_PAGOVENTAS`: id 0
        /// selects `getRow("GEN_PAGOVENTAS", code)`, and any other id selects `getRow(id)`.
        /// </summary>
        private void loadPagoVentas(int idPagoVentas, string sPagoVentas, out PagoVentas oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new PagoVentas(this.moSession);

            try
            {
                if (idPagoVentas == 0)
                    oFila = getRow("GEN_PAGOVENTAS", sPagoVentas);
                else
                    oFila = getRow(idPagoVentas);

                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// With id 0, this overload performs a code lookup with an empty code, because it passes ""
        /// as the code.
        /// </summary>
        public void loadPagoVentas(int idPagoVentas, out PagoVentas Ret)
        {
            loadPagoVentas(idPagoVentas, "", out Ret);
        }

        public void loadPagoVentas(String codigo, out PagoVentas Ret)
        {
            loadPagoVentas(0, codigo, out Ret);
        }

        /// <summary>
        /// Reads the whole `GEN_PAGOVENTAS` table. A null table or a row that fails a cast is
        /// recorded in `oStatus`, and the list returned holds only the items built up to that
        /// point.
        /// </summary>
        public void getListPagoVentas(out IList<PagoVentas> Ret)
        {
            Ret = new List<PagoVentas>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("GEN_PAGOVENTAS", true);

                if (oTabla == null) throw new Exception("No existen datos para PagoVentas");

                PagoVentas oItem;
                FilaVirtual oFila;
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new PagoVentas(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Projects the entries from `getListPagoVentas` to their codes; a load failure shows up as
        /// an empty list plus the status recorded by that call.
        /// </summary>
        public void getListCodPagoVentas(out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<PagoVentas> oItems;
                getListPagoVentas(out oItems);

                foreach (PagoVentas item in oItems)
                {
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla PosAcceso
        /// <summary>
        /// Id-or-code dispatch against the `POS_ACCESO` table; id 0 means lookup by code.
        /// </summary>
        private void loadPosAcceso(int idPosAcceso, string sPosAcceso, out PosAcceso oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new PosAcceso(this.moSession);

            try
            {
                if (idPosAcceso == 0)
                    oFila = getRow("POS_ACCESO", sPosAcceso);
                else
                    oFila = getRow(idPosAcceso);

                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// With id 0, this overload looks up `POS_ACCESO` by an empty code.
        /// </summary>
        public void loadPosAcceso(int idPosAcceso, out PosAcceso Ret)
        {
            loadPosAcceso(idPosAcceso, "", out Ret);
        }

        public void loadPosAcceso(String codigo, out PosAcceso Ret)
        {
            loadPosAcceso(0, codigo, out Ret);
        }

        /// <summary>
        /// Wraps every `POS_ACCESO` row in a `PosAcceso`, in table order; on any exception the list
        /// stops growing and the error goes to `oStatus`.
        /// </summary>
        public void getListPosAcceso(out IList<PosAcceso> Ret)
        {
            Ret = new List<PosAcceso>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("POS_ACCESO", true);

                if (oTabla == null) throw new Exception("No existen datos para PosAcceso");

                PosAcceso oItem;
                FilaVirtual oFila;
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new PosAcceso(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Returns the `Codigo` of each `PosAcceso` in the same order as `getListPosAcceso`,
        /// duplicates included.
        /// </summary>
        public void getListCodPosAcceso(out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<PosAcceso> oItems;
                getListPosAcceso(out oItems);

                foreach (PosAcceso item in oItems)
                {
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla PosVendedor
        /// <summary>
        /// Id-or-code dispatch against `POS_VENDEDOR`, with id 0 selecting the code lookup.
        /// </summary>
        private void loadPosVendedor(int idPosVendedor, string sPosVendedor, out PosVendedor oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new PosVendedor(this.moSession);

            try
            {
                if (idPosVendedor == 0)
                    oFila = getRow("POS_VENDEDOR", sPosVendedor);
                else
                    oFila = getRow(idPosVendedor);

                // Unlike the other loaders, this passes the row's primitive to `setDTO` as is,
                // without the cast to `GEN_TABCOD_DTO` that `getListPosVendedor` below applies to
                // the same table.
                if (oFila != null)
                    oRet.setDTO(oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// An id of 0 here makes the loader look up `POS_VENDEDOR` by an empty code.
        /// </summary>
        public void loadPosVendedor(int idPosVendedor, out PosVendedor Ret)
        {
            loadPosVendedor(idPosVendedor, "", out Ret);
        }

        public void loadPosVendedor(String codigo, out PosVendedor Ret)
        {
            loadPosVendedor(0, codigo, out Ret);
        }

        /// <summary>
        /// Builds the `PosVendedor` list through `SetDTO` with an explicit `GEN_TABCOD_DTO` cast. A
        /// row whose primitive is not that type stops the loop and is recorded in `oStatus`.
        /// </summary>
        public void getListPosVendedor(out IList<PosVendedor> Ret)
        {
            Ret = new List<PosVendedor>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("POS_VENDEDOR", true);

                if (oTabla == null) throw new Exception("No existen datos para PosVendedor");

                PosVendedor oItem;
                FilaVirtual oFila;
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new PosVendedor(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Projects the vendor list to codes; errors loading the table are already absorbed by
        /// `getListPosVendedor`.
        /// </summary>
        public void getListCodPosVendedor(out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<PosVendedor> oItems;
                getListPosVendedor(out oItems);

                foreach (PosVendedor item in oItems)
                {
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla Supervisor
        /// <summary>
        /// Id-or-code dispatch against `GEN_SUPERVISOR`; zero means the code is used.
        /// </summary>
        private void loadSupervisor(int idSupervisor, string sSupervisor, out Supervisor oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new Supervisor(this.moSession);

            try
            {
                if (idSupervisor == 0)
                    oFila = getRow("GEN_SUPERVISOR", sSupervisor);
                else
                    oFila = getRow(idSupervisor);

                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// With id 0, this resolves to a code lookup with an empty code.
        /// </summary>
        public void loadSupervisor(int idSupervisor, out Supervisor Ret)
        {
            loadSupervisor(idSupervisor, "", out Ret);
        }

        public void loadSupervisor(String codigo, out Supervisor Ret)
        {
            loadSupervisor(0, codigo, out Ret);
        }

        /// <summary>
        /// Reads every `GEN_SUPERVISOR` row into a `Supervisor`, keeping table order. A null table
        /// leaves the list empty and records the failure.
        /// </summary>
        public void getListSupervisor(out IList<Supervisor> Ret)
        {
            Ret = new List<Supervisor>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("GEN_SUPERVISOR", true);

                if (oTabla == null) throw new Exception("No existen datos para Supervisor");

                Supervisor oItem;
                FilaVirtual oFila;
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new Supervisor(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Collects the `Codigo` of each supervisor returned by `getListSupervisor`, in order and
        /// with duplicates.
        /// </summary>
        public void getListCodSupervisor(out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<Supervisor> oItems;
                getListSupervisor(out oItems);

                foreach (Supervisor item in oItems)
                {
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla Distribución
        /// <summary>
        /// The table name is built from a fixed prefix and the caller's name. For example,
        /// `sNombreDistribucion` "X" gives `"GEN_DIST.X"`, and a null name gives `"GEN_DIST."`,
        /// because string concatenation treats null as empty. That table name only matters on the
        /// code path; a non-zero id goes to `getRow(id)`, which takes no table.
        /// </summary>
        private void loadDistribucion(int idDistribucion, string sDistribucion, String sNombreDistribucion, out Distribucion oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new Distribucion(this.moSession);

            try
            {
                if (idDistribucion == 0)
                    oFila = getRow("GEN_DIST." + sNombreDistribucion, sDistribucion);
                else
                    oFila = getRow(idDistribucion);

                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// The distribution name is passed through, but with a non-zero id the loader never uses
        /// it.
        /// </summary>
        public void loadDistribucion(int idDistribucion, String sNombreDistribucion, out Distribucion Ret)
        {
            loadDistribucion(idDistribucion, "", sNombreDistribucion, out Ret);
        }

        /// <summary>
        /// Forces the code lookup in the table `"GEN_DIST."` plus `sNombreDistribucion`.
        /// </summary>
        public void loadDistribucion(String codigo, String sNombreDistribucion, out Distribucion Ret)
        {
            loadDistribucion(0, codigo, sNombreDistribucion, out Ret);
        }

        /// <summary>
        /// Loads the whole table named `"GEN_DIST."` plus `sNombreDistribucion`, so each
        /// distribution name maps to its own table. If no table is found under that name, the list
        /// comes back empty with the error in `oStatus`.
        /// </summary>
        public void getListDistribucion(String sNombreDistribucion, out IList<Distribucion> Ret)
        {
            Ret = new List<Distribucion>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("GEN_DIST." + sNombreDistribucion, true);

                if (oTabla == null) throw new Exception("No existen datos para Distribucion");

                Distribucion oItem;
                FilaVirtual oFila;
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new Distribucion(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Returns the codes of one named distribution table, in list order; failures loading it
        /// surface only through `oStatus` and an empty result.
        /// </summary>
        public void getListCodDistribucion(String sNombreDistribucion, out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<Distribucion> oItems;
                getListDistribucion(sNombreDistribucion, out oItems);

                foreach (Distribucion item in oItems)
                {
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla Ubicación

        /// <summary>
        /// Id-or-code dispatch in which the code lookup always targets the fixed table
        /// `BOD.UBICACION`. The result is a `Distribucion` object, so callers handle locations and
        /// distributions through the same type.
        /// </summary>
        private void loadUbicacion(int idUbicacion, string sUbicacion, String sNombreUbicacion, out Distribucion oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new Distribucion(this.moSession);

            try
            {
                if (idUbicacion == 0)
                    oFila = getRow("BOD.UBICACION", sUbicacion);
                else
                    oFila = getRow(idUbicacion);

                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        public void loadUbicacion(int idUbicacion, String sNombreUbicacion, out Distribucion Ret)
        {
            loadDistribucion(idUbicacion, "", sNombreUbicacion, out Ret);
        }

        /// <summary>
        /// Forces the code lookup in `BOD.UBICACION`.
        /// </summary>
        public void loadUbicacion(String codigo, String sNombreUbicacion, out Distribucion Ret)
        {
            loadUbicacion(0, codigo, sNombreUbicacion, out Ret);
        }

        /// <summary>
        /// Reads the fixed `BOD.UBICACION` table and wraps each row in a `Distribucion`, in table
        /// order; a null table or a failed cast is recorded in `oStatus`.
        /// </summary>
        public void getListUbicacion(String sNombreUbicacion, out IList<Distribucion> Ret)
        {
            Ret = new List<Distribucion>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("BOD.UBICACION", true);

                if (oTabla == null) throw new Exception("No existen datos para Distribucion");

                Distribucion oItem;
                FilaVirtual oFila;
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new Distribucion(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Projects the location list from `getListUbicacion` to its codes, keeping order and
        /// duplicates.
        /// </summary>
        public void getListCodUbicacion(String sNombreUbicacion, out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<Distribucion> oItems;
                getListUbicacion(sNombreUbicacion, out oItems);

                foreach (Distribucion item in oItems)
                {
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla Ciclo Sistema
        /// <summary>
        /// Id-or-code dispatch against `CICLOSISTEMA`, with id 0 selecting the code lookup.
        /// </summary>
        private void loadCicloSistema(int idCicloSistema, string sCicloSistema, out CicloSistema oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new CicloSistema(this.moSession);

            try
            {
                if (idCicloSistema == 0)
                    oFila = getRow("CICLOSISTEMA", sCicloSistema);
                else
                    oFila = getRow(idCicloSistema);

                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// When called with id 0, this looks up `CICLOSISTEMA` by an empty code.
        /// </summary>
        public void loadCicloSistema(int idCicloSistema, out CicloSistema Ret)
        {
            loadCicloSistema(idCicloSistema, "", out Ret);
        }

        public void loadCicloSistema(String codigo, out CicloSistema Ret)
        {
            loadCicloSistema(0, codigo, out Ret);
        }

        /// <summary>
        /// Wraps each `CICLOSISTEMA` row in a `CicloSistema`; on an exception the list holds only
        /// the rows processed before it.
        /// </summary>
        public void getListCicloSistema(out IList<CicloSistema> Ret)
        {
            Ret = new List<CicloSistema>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("CICLOSISTEMA", true);

                if (oTabla == null) throw new Exception("No existen datos para CicloSistema");

                CicloSistema oItem;
                FilaVirtual oFila;
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new CicloSistema(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Collects the codes from `getListCicloSistema`; an empty result can mean either an empty
        /// table or a recorded failure, which only `oStatus` distinguishes.
        /// </summary>
        public void getListCodCicloSistema(out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<CicloSistema> oItems;
                getListCicloSistema(out oItems);

                foreach (CicloSistema item in oItems)
                {
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla PagoVentasContado
        /// <summary>
        /// The table name `GEN_PAGOVTASCONTADO` is not spelled like the type name, so searches by
        /// type name will not find the table string. The lookup is by code when the id is 0, and by
        /// id otherwise.
        /// </summary>
        private void loadPagoVentasContado(int idPagoVentasContado, string sPagoVentasContado, out PagoVentasContado oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new PagoVentasContado(this.moSession);

            try
            {
                if (idPagoVentasContado == 0)
                    oFila = getRow("GEN_PAGOVTASCONTADO", sPagoVentasContado);
                else
                    oFila = getRow(idPagoVentasContado);

                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// With id 0, this overload runs a code lookup with an empty code.
        /// </summary>
        public void loadPagoVentasContado(int idPagoVentasContado, out PagoVentasContado Ret)
        {
            loadPagoVentasContado(idPagoVentasContado, "", out Ret);
        }

        public void loadPagoVentasContado(String codigo, out PagoVentasContado Ret)
        {
            loadPagoVentasContado(0, codigo, out Ret);
        }

        /// <summary>
        /// Loads `GEN_PAGOVTASCONTADO` into `PagoVentasContado` objects in table order; errors stop
        /// the loop and go to `oStatus`.
        /// </summary>
        public void getListPagoVentasContado(out IList<PagoVentasContado> Ret)
        {
            Ret = new List<PagoVentasContado>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("GEN_PAGOVTASCONTADO", true);

                if (oTabla == null) throw new Exception("No existen datos para PagoVentasContado");

                PagoVentasContado oItem;
                FilaVirtual oFila;
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new PagoVentasContado(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Returns the code of each `PagoVentasContado` from the list above, duplicates kept.
        /// </summary>
        public void getListCodPagoVentasContado(out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<PagoVentasContado> oItems;
                getListPagoVentasContado(out oItems);

                foreach (PagoVentasContado item in oItems)
                {
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla ConMonedaDef
        /// <summary>
        /// Id-or-code dispatch against `CON_MONEDADEF`, where id 0 means lookup by code.
        /// </summary>
        private void loadConMonedaDef(int idConMonedaDef, string sConMonedaDef, out ConMonedaDef oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new ConMonedaDef(this.moSession);

            try
            {
                if (idConMonedaDef == 0)
                    oFila = getRow("CON_MONEDADEF", sConMonedaDef);
                else
                    oFila = getRow(idConMonedaDef);

                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// Passing id 0 here turns the call into a `CON_MONEDADEF` lookup with an empty code.
        /// </summary>
        public void loadConMonedaDef(int idConMonedaDef, out ConMonedaDef Ret)
        {
            loadConMonedaDef(idConMonedaDef, "", out Ret);
        }

        public void loadConMonedaDef(String codigo, out ConMonedaDef Ret)
        {
            loadConMonedaDef(0, codigo, out Ret);
        }

        /// <summary>
        /// Reads every `CON_MONEDADEF` row into a `ConMonedaDef`. A missing table records an error
        /// and returns an empty list.
        /// </summary>
        public void getListConMonedaDef(out IList<ConMonedaDef> Ret)
        {
            Ret = new List<ConMonedaDef>();

            try
            {
                TablaVirtual oTabla = new TablaVirtual();
                oTabla = this.getVirtualTable("CON_MONEDADEF", true);

                if (oTabla == null) throw new Exception("No existen datos para ConMonedaDef");

                ConMonedaDef oItem;
                FilaVirtual oFila;
                foreach (IEntity oRow in oTabla.oListDetails)
                {
                    oItem = new ConMonedaDef(this.moSession);
                    oFila = (FilaVirtual)oRow;
                    oItem.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());

                    Ret.Add(oItem);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");

            }
        }

        /// <summary>
        /// Projects the `ConMonedaDef` list to codes in the same order.
        /// </summary>
        public void getListCodConMonedaDef(out IList<string> Ret)
        {
            Ret = new List<string>();

            try
            {
                IList<ConMonedaDef> oItems;
                getListConMonedaDef(out oItems);

                foreach (ConMonedaDef item in oItems)
                {
                    Ret.Add(item.Codigo);
                }
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }
        #endregion

        #region Tabla CtaDeudaCliente
        /// <summary>
        /// Id-or-code dispatch against `CTA_DEUDACLIENTE`, with id 0 selecting
        /// `getRow("CTA_DEUDACLIENTE", code)`.
        /// </summary>
        private void loadCtaDeudaCliente(int idCtaDeudaCliente, string sCtaDeudaCliente, out CtaDeudaCliente oRet)
        {
            FilaVirtual oFila = new FilaVirtual();
            oRet = new CtaDeudaCliente(this.moSession);

            try
            {
                if (idCtaDeudaCliente == 0)
                    oFila = getRow("CTA_DEUDACLIENTE", sCtaDeudaCliente);
                else
                    oFila = getRow(idCtaDeudaCliente);

                if (oFila != null)
                    oRet.SetDTO((GEN_TABCOD_DTO)oFila.getDTOPrimitive());
            }
            catch (Exception e)
            {
                this.oStatus.SetException(e, "");
            }
        }

        /// <summary>
        /// This is the id entry point for `CTA_DEUDACLIENTE`. An id of 0 becomes
        /// `getRow("CTA_DEUDACLIENTE", "")`, and a miss returns a blank `CtaDeudaCliente` without
        /// recording any error.
        /// </summary>
        public void loadCtaDeudaCliente(int idCtaDeudaCliente, out CtaDeudaCliente Ret)
        {
            loadCtaDeudaCliente(idCtaDeudaCliente, "", out Ret);
        }

        #endregion
    }
}
