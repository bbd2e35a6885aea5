/*
 * Reads and writes company-scoped rows of one generic code table (GEN_TABCOD_DTO) through
 * _oGenRep, where a row is picked by EMPRESA, TIPO and CODIGO. Lookups filter on the session's
 * company code, so moSession must be set first; every method checks it and throws if it is
 * missing. No method lets an exception escape: each resets oStatus with a context message, routes
 * any exception into oStatus.SetException, and returns null or false, so callers must read oStatus
 * after such a result. Rows (FilaVirtual) and table headers (TablaVirtual) are validated before
 * any write, and loadDTO reads the row with TIPO "*" whose CODIGO is the table type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SYSADEX.Framework;
using SYSADEX.Framework.BC;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.Common;
using SYSADEX.Framework.DA;
using SYSADEX.Framework.DA.Common;
using SYSADEX.Framework.Services;
using SYSADEX.Framework.ICommon;
using ELVAVEL.Comunes.Common.DTO;
using ELVAVEL.Comunes.Common.IDTO;
using ELVAVEL.Comercial.Productos.Common.IDTO;
using ELVAVEL.Comunes.BC;
using ELVAVEL.Comercial.Cuentas.BC;


namespace ELVAVEL.Comunes.BC.Repositories
{
    public partial class TablasVirtuales : bRepositoryBase, IDisposable
    {
        /// <summary>
        /// Looks up a bank as the row with TIPO "GEN_BANCOS" and the given CODIGO for the session's
        /// company, then wraps it in a Banco bound to the same session. Unlike getValue there is no
        /// null check, so whatever First yields when nothing matches goes straight into SetDTO. An
        /// exception before the Banco is built leaves the result null.
        /// </summary>
        public ELVAVEL.Comunes.BC.Banco getBanco(string sCodigo)
        {
            ELVAVEL.Comunes.BC.Banco oBanco = null;
            oStatus.Init("Al intentar obtener banco");
            try
            {
                if ((moSession == null)) { throw new Exception("Sesión no puede ser nula"); }
                // First keeps a single match, so if several rows share company, type and code,
                // only one of them is used.
                ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO oDTO =
          _oGenRep.First<ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO>(x => x.EMPRESA == this.moSession.CodEmpresa
                                                  && x.TIPO == "GEN_BANCOS"
                                                  && x.CODIGO == sCodigo);
                oBanco = new ELVAVEL.Comunes.BC.Banco();
                oBanco.Init(moSession);
                oBanco.SetDTO(oDTO);
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
            return oBanco;
        }



        /// <summary>
        /// Returns one field of the row chosen by type and code. sField is matched against property
        /// names through nameof, so "TEXTO3" returns TEXTO3 and "VALOR2" returns VALOR2. Any other
        /// name, null included, falls back to TEXTO. The result is null when no row matches or on
        /// error.
        /// </summary>
        public object getValue(string sTipo, string sCodigo, string sField)
        {
            object oValue = null;
            oStatus.Init("Al intentar obtener valor desde fila virtual");
            try
            {
                if ((moSession == null)) { throw new Exception("Sesión no puede ser nula"); }
                ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO oDTO =
          _oGenRep.First<ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO>(x => x.EMPRESA == this.moSession.CodEmpresa
                                                  && x.TIPO == sTipo
                                                  && x.CODIGO == sCodigo);
                if ((oDTO == null))
                {
                    // Leaving here from inside the try skips the field switch; the caller gets the
                    // same null as on failure, but oStatus holds no exception.
                    return null;
                }
                else
                {
                    switch (sField)
                    {
                        case nameof(oDTO.TEXTO):
                            oValue = oDTO.TEXTO;
                            break;
                        case nameof(oDTO.TEXTO1):
                            oValue = oDTO.TEXTO1;
                            break;
                        case nameof(oDTO.TEXTO2):
                            oValue = oDTO.TEXTO2;
                            break;
                        case nameof(oDTO.TEXTO3):
                            oValue = oDTO.TEXTO3;
                            break;
                        case nameof(oDTO.TEXTO4):
                            oValue = oDTO.TEXTO4;
                            break;
                        case nameof(oDTO.TEXTO5):
                            oValue = oDTO.TEXTO5;
                            break;
                        case nameof(oDTO.VALOR1):
                            oValue = oDTO.VALOR1;
                            break;
                        case nameof(oDTO.VALOR2):
                            oValue = oDTO.VALOR2;
                            break;
                        case nameof(oDTO.VALOR3):
                            oValue = oDTO.VALOR3;
                            break;
                        case nameof(oDTO.VALOR4):
                            oValue = oDTO.VALOR4;
                            break;
                        case nameof(oDTO.VALOR5):
                            oValue = oDTO.VALOR5;
                            break;
                        default:
                            oValue = oDTO.TEXTO;
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                oStatus.SetException(ex);
            }
            return oValue;
        }

        /// <summary>
        /// Attaches the session to the row and validates it. It then stamps the session's company
        /// code, company id and date on the row's DTO and adds it. A failed validation is rethrown
        /// with the row's own MsgError, so the reason ends up in this repository's oStatus.
        /// </summary>
        public bool create(FilaVirtual oFila)
        {
            bool bRet = true;
            oStatus.Init("Al tratar de agregar una fila virtual");
            try
            {
                if ((moSession == null)) { throw new Exception("La Sesión no puede ser nula"); }
                oFila.SetSession(moSession);
                if (!(oFila.Validate()))
                    throw new Exception(oFila.oStatus.MsgError);
                // The cast assumes oEntityData holds a GEN_TABCOD_DTO; any other type raises
                // InvalidCastException, which the catch turns into a false result.
                ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO dto = (ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)(oFila.oEntityData);
                dto.EMPRESA = moSession.CodEmpresa;
                dto.idEmpresa = moSession.oEmpresa.Id;
                // DateTime.Today has no time part, so DateModif records only the day of the
                // change.
                dto.DateModif = DateTime.Today;
                _oGenRep.Add(dto);
            }
            catch (Exception ex)
            {
                bRet = false;
                oStatus.SetException(ex);
            }
            return bRet;
        }

        /// <summary>
        /// Follows the same validate-then-write path as row creation. It leaves EMPRESA and
        /// idEmpresa as they already are on the DTO and only refreshes DateModif.
        /// </summary>
        public bool update(FilaVirtual oFilaVirtual)
        {
            bool bRet = true;
            oStatus.Init("Al tratar de actualizar una fila virtual");
            try
            {
                if ((moSession == null)) { throw new Exception("La Sesión no puede ser nula"); }
                if ((oFilaVirtual == null)) { throw new Exception("Fila virtual a actualizar no puede ser nula"); }
                oFilaVirtual.SetSession(moSession);

                // oStatus is set again once the row is known to be non-null, so later failures
                // name the Id of the row that failed.
                oStatus.Init("Al tratar de actalizar una fila virtual de Id: " + oFilaVirtual.Id);
                if (!(oFilaVirtual.Validate()))
                    throw new Exception(oFilaVirtual.oStatus.MsgError);

                ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO dto = (ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)(oFilaVirtual.oEntityData);
                // A direct cast lets a null oEntityData through without error, so the null check
                // is what stops a null DTO from reaching Update.
                if ((dto == null))
                {
                    throw new Exception("DTO de Fila virtual no puede ser nulo");
                }
                dto.DateModif = DateTime.Today;
                _oGenRep.Update(dto);
            }
            catch (Exception ex)
            {
                bRet = false;
                oStatus.SetException(ex);
            }
            return bRet;
        }

        /// <summary>
        /// Validates the row with the session attached before deleting its DTO. Unlike header
        /// deletion, no transaction is opened here.
        /// </summary>
        public bool delete(FilaVirtual oFilaVirtual)
        {
            bool bRet = true;
            oStatus.Init("Al tratar de eliminar una fila virtual");
            try
            {
                if ((moSession == null)) { throw new Exception("La Sesión no puede ser nula"); }
                if ((oFilaVirtual == null)) { throw new Exception("Fila virtual a eliminar no puede ser nula"); }
                oFilaVirtual.SetSession(moSession);
                if (!(oFilaVirtual.Validate()))
                    throw new Exception(oFilaVirtual.oStatus.MsgError);
                _oGenRep.Delete((ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO)(oFilaVirtual.oEntityData));
            }
            catch (Exception ex)
            {
                bRet = false;
                oStatus.SetException(ex);
            }
            return bRet;
        }

        /// <summary>
        /// A new header must have Id 0; header update requires a nonzero Id. These checks keep each
        /// method on its own path. A validation failure is rethrown with the header's MsgError.
        /// </summary>
        public bool create(TablaVirtual oEncTabla)
        {
            bool bRet = true;
            oStatus.Init("Al tratar de agregar una encabezado de tabla virtual");
            try
            {
                if ((moSession == null)) { throw new Exception("La Sesión no puede ser nula"); }
                if ((oEncTabla == null)) { throw new Exception("Objeto a grabar no puede ser nulo"); }
                if ((oEncTabla.Id != 0)) { throw new Exception("Objeto no puede tener Id distinto de cero"); }
                if (!(oEncTabla.Validate()))
                    throw new Exception(oEncTabla.oStatus.MsgError);

                ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO dto = oEncTabla.GetDTO();
                // GetDTO may return null; the check stops the stamping lines below from failing on
                // a missing DTO.
                if ((dto == null))
                {
                    throw new Exception("DTO de tabla virtual no puede ser nulo");
                }
                dto.EMPRESA = moSession.CodEmpresa;
                // As in row creation, the company id goes to idEmpresa; the header is then saved
                // through oEncTabla, not the dto.
                dto.idEmpresa = moSession.oEmpresa.Id;
                dto.DateModif = DateTime.Today;
                _oGenRep.Save(oEncTabla);
            }
            catch (Exception ex)
            {
                bRet = false;
                oStatus.SetException(ex);
            }
            return bRet;
        }

        /// <summary>
        /// Saves an existing header, which is why Id 0 is refused. Unlike header creation, it sets
        /// no company fields or DateModif, so those keep whatever values the header already holds.
        /// </summary>
        public bool update(TablaVirtual oEncTabla)
        {
            bool bRet = true;
            oStatus.Init("Al tratar de actualizar un encabezado de tabla virtual");
            try
            {
                if ((moSession == null)) { throw new Exception("La Sesión no puede ser nula"); }
                if ((oEncTabla == null)) { throw new Exception("Objeto a grabar no puede ser nulo"); }
                if ((oEncTabla.Id == 0)) { throw new Exception("Objeto no puede tener Id igual a cero"); }
                if (!(oEncTabla.Validate()))
                    throw new Exception(oEncTabla.oStatus.MsgError != "" ? oEncTabla.oStatus.MsgError : oEncTabla.oStatus.Status);

                _oGenRep.Save(oEncTabla);
            }
            catch (Exception ex)
            {
                bRet = false;
                oStatus.SetException(ex);
            }
            return bRet;
        }

        /// <summary>
        /// Validates and deletes a header inside a unit-of-work transaction. bRet is true only when
        /// both the delete and the commit finish without an exception.
        /// </summary>
        public bool Delete(TablaVirtual oEncTabla)
        {
            bool bRet = true;
            oStatus.Init("Al tratar de eliminar una tabla virtual");
            // The transaction opens before the try; any failure inside it is rolled back in the
            // catch.
            _oGenRep.UnitOfWork.BeginTransaction();
            try
            {
                if ((moSession == null)) { throw new Exception("La Sesión no puede ser nula"); }
                if (!(oEncTabla.Validate()))
                    throw new Exception(oEncTabla.oStatus.MsgError);
                _oGenRep.Delete(oEncTabla);
                // Commit is the last step in the try, so a failure during commit also lands in the
                // catch and is rolled back.
                _oGenRep.UnitOfWork.CommitTransaction();
            }
            catch (Exception ex)
            {
                _oGenRep.UnitOfWork.RollbackTransaction();
                bRet = false;
                oStatus.SetException(ex);
            }
            return bRet;
        }

        /// <summary>
        /// Reads the row whose TIPO is "*" and whose CODIGO is the given type. For example,
        /// loadDTO("GEN_BANCOS") returns the "*" row with CODIGO "GEN_BANCOS" for the session's
        /// company. Returns null on error.
        /// </summary>
        public ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO loadDTO(String sTipo)
        {
            ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO oDTO = null;
            oStatus.Init("Al intentar cargar DTO de tipo: '" + sTipo + "'");
            try
            {
                if ((moSession == null)) { throw new Exception("La Sesión no puede ser nula"); }
                oDTO = _oGenRep.First<ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO>(x => x.EMPRESA == this.moSession.CodEmpresa
                                                  && x.TIPO == "*"
                                                  && x.CODIGO == sTipo);
            }
            catch (Exception ex)
            {
                oDTO = null;
                oStatus.SetException(ex);
            }
            return oDTO;
        }

        /// <summary>
        /// Returns every row of one type for the session's company. The query is turned into a list
        /// inside the try, so query failures are caught into oStatus.
        /// </summary>
        public IList<ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO> getListDTO(String sTipo)
        {
            IList<ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO> iListof_oDTO = null;
            oStatus.Init("Al intentar cargar DTO de tipo: '" + sTipo + "'");
            try
            {
                if ((moSession == null)) { throw new Exception("La Sesión no puede ser nula"); }
                IEnumerable<ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO> oretOrigen =
                _oGenRep.Find<ELVAVEL.Comunes.Common.DTO.GEN_TABCOD_DTO>(x =>
                x.EMPRESA == this.moSession.CodEmpresa
                && x.TIPO == sTipo);
                // ToList copies the results into a list. No match gives an empty list, while a
                // failure gives null, so callers can tell the two cases apart.
                iListof_oDTO = oretOrigen.ToList();
            }
            catch (Exception ex)
            {
                iListof_oDTO = null;
                oStatus.SetException(ex);
            }
            return iListof_oDTO;
        }
    }
}
