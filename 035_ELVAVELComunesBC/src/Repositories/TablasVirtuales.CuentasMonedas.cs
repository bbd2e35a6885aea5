/*
 * Reads code tables from the virtual-table store and turns their rows into typed entities:
 * customer debt and balance accounts, taxpayer types, currencies, document types and voucher
 * types. For each entity, a private load method picks one row either by numeric id or, when the id
 * is 0, by table name plus code, and the public overloads supply one of the two. The getList
 * methods wrap each detail row of a table, and the getListCod methods reduce that list to its
 * codes. The product checks query the generic repository or the product family and type tables.
 * Errors are recorded in oStatus instead of being thrown, so callers get an empty list, a blank
 * entity or false.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.ApplicationContext;

using ELVAVEL.Comunes.Common.DTO;
using ELVAVEL.Comercial.Common.DTO;

using ELVAVEL.Comunes.BC;
using ELVAVEL.Comunes.BC.ConfigParametros;
using ELVAVEL.Comunes.BC.Auxiliares;

using System.Runtime.CompilerServices;

namespace ELVAVEL.Comunes.BC.Repositories
{
    /// <summary>
    /// Clase para manejo de tablas virtuales.
    /// </summary>
    public partial class TablasVirtuales : bRepositoryBase, IDisposable
    {
        #region Propiedades de instancia

        #region com
        #endregion

        #region sal

        #region CtaDeudaCliente

        /// <summary>
        /// Obtener entidad CtaDeudaCliente a partir de su código.
        /// </summary>
        /// <param name="codigo">Código de entidad</param>
        /// <param name="Ret">Interfaz de retorno</param>
        public void loadCtaDeudaCliente(String codigo, out CtaDeudaCliente Ret)
        {
            // Delegates to the id-and-code overload with id 0 and the given code.
            loadCtaDeudaCliente(0, codigo, out Ret);
        }

        /// <summary>
        /// Builds one CtaDeudaCliente per detail row of CTA_DEUDACLIENTE, each bound to this
        /// repository's session and filled from the row's GEN_TABCOD_DTO. Ret is created before the
        /// try, so the caller always gets a list, which is empty when the table is missing or an
        /// error occurs; the cause is left in oStatus.
        /// </summary>
        public void getListCtaDeudaCliente(out IList<CtaDeudaCliente> Ret)
        {
            Ret = new List<CtaDeudaCliente>();
            try
            {
                TablaVirtual otabla = new TablaVirtual();
                otabla = getVirtualTable("CTA_DEUDACLIENTE", true);
                // A missing table is turned into an exception so that the catch below records it
                // in oStatus; Ret stays empty.
                if (otabla == null) throw new Exception("No existen datos para " + "CtaDeudaCliente");

                foreach (FilaVirtual l in otabla.oListDetails)
                {
                    CtaDeudaCliente o = new CtaDeudaCliente(moSession);
                    // The cast expects every row of this table to carry a GEN_TABCOD_DTO. Any
                    // other DTO raises InvalidCastException, which the catch records, and the
                    // entities already added stay in Ret.
                    o.SetDTO((GEN_TABCOD_DTO)l.getDTOPrimitive());
                    Ret.Add(o);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        /// <summary>
        /// Returns only the Codigo of each CtaDeudaCliente, in table order. Errors inside
        /// getListCtaDeudaCliente are recorded there and reach this method as an empty or partial
        /// list, not as an exception.
        /// </summary>
        public void getListCodCtaDeudaCliente(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<CtaDeudaCliente> lobjs = new List<CtaDeudaCliente>();
                getListCtaDeudaCliente(out lobjs);
                List<String> l = new List<String>();
                foreach (CtaDeudaCliente o in lobjs)
                {
                    Ret.Add(o.Codigo);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        #endregion

        #region CtaSaldoCliente

        /// <summary>
        /// Shared lookup for both public overloads. An id of 0 selects the row by table
        /// CTA_SALDOCLIENTE and code; any other id selects it by id alone and ignores the code.
        /// oRet is created before the lookup, so when no row matches or the lookup fails the caller
        /// gets an empty CtaSaldoCliente, never null, and any failure reason is in oStatus.
        /// </summary>
        private void loadCtaSaldoCliente(int idCtaSaldoCliente, String sCtaSaldoCliente, out CtaSaldoCliente oRet)
        {

            FilaVirtual ofila = new FilaVirtual();
            oRet = new CtaSaldoCliente(moSession);

            try
            {
                // For example, (0, "A1") reads the row coded A1 of CTA_SALDOCLIENTE, while (7, "")
                // passes only 7 to getRow.
                if (idCtaSaldoCliente == 0)
                { ofila = getRow("CTA_SALDOCLIENTE", sCtaSaldoCliente); }
                else
                { ofila = getRow(idCtaSaldoCliente); }

                // Row data is copied only when a row was found; otherwise the entity keeps the
                // defaults set by its constructor.
                if (ofila != null)
                { oRet.SetDTO((GEN_TABCOD_DTO)ofila.getDTOPrimitive()); }
            }
            catch (Exception e)
            { this.oStatus.SetException(e); }
    
        }


        /// <summary>
        /// Obtener entidad CtaSaldoCliente a partir de su código.
        /// </summary>
        /// <param name="codigo">Código de entidad</param>
        /// <param name="Ret">Interfaz de retorno</param>
        public void loadCtaSaldoCliente(int idCtaSaldoCliente, out CtaSaldoCliente Ret)
        {
            // The empty code is never read when the id is non-zero; an id of 0 here ends in a code
            // lookup with an empty code.
            loadCtaSaldoCliente(idCtaSaldoCliente, "", out Ret);
        }

        public void loadCtaSaldoCliente(string codigo, out CtaSaldoCliente Ret)
        {
            loadCtaSaldoCliente(0, codigo, out Ret);
        }


        /// <summary>
        /// Works like getListCtaDeudaCliente but on CTA_SALDOCLIENTE: one session-bound entity per
        /// row, or an empty list plus an oStatus entry on failure.
        /// </summary>
        public void getListCtaSaldoCliente(out IList<CtaSaldoCliente> Ret)
        {
            Ret = new List<CtaSaldoCliente>();
            try
            {
                TablaVirtual otabla = new TablaVirtual();
                otabla = getVirtualTable("CTA_SALDOCLIENTE", true);
                if (otabla == null) throw new Exception("No existen datos para " + "CtaSaldoCliente");

                foreach (FilaVirtual l in otabla.oListDetails)
                {
                    CtaSaldoCliente o = new CtaSaldoCliente(moSession);
                    o.SetDTO((GEN_TABCOD_DTO)l.getDTOPrimitive());
                    Ret.Add(o);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        /// <summary>
        /// Projects getListCtaSaldoCliente onto codes; a failed list read gives an empty result
        /// here.
        /// </summary>
        public void getListCodCtaSaldoCliente(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<CtaSaldoCliente> lobjs = new List<CtaSaldoCliente>();
                getListCtaSaldoCliente(out lobjs);
                List<String> l = new List<String>();
                foreach (CtaSaldoCliente o in lobjs)
                {
                    Ret.Add(o.Codigo);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        #endregion

        #region TipoContribuyente

        /// <summary>
        /// Lookup shared by the TipoContribuyente overloads, using table TIPOCONTRIBUYENTE for code
        /// searches. Id 0 means search by code, any other id means search by id, and an unmatched
        /// row leaves a blank entity.
        /// </summary>
        private void loadTipoContribuyente(int idTipoContribuyente, String sTipoContribuyente, out TipoContribuyente oRet)
        {

            FilaVirtual ofila = new FilaVirtual();
            oRet = new TipoContribuyente(moSession);

            try
            {
                if (idTipoContribuyente == 0)
                { ofila = getRow("TIPOCONTRIBUYENTE", sTipoContribuyente); }
                else
                { ofila = getRow(idTipoContribuyente); }

                if (ofila != null)
                { oRet.SetDTO((GEN_TABCOD_DTO)ofila.getDTOPrimitive()); }
            }
            catch (Exception e)
            { this.oStatus.SetException(e); }
    
        }


        /// <summary>
        /// Obtener entidad TipoContribuyente a partir de su código.
        /// </summary>
        /// <param name="codigo">Código de entidad</param>
        /// <param name="Ret">Interfaz de retorno</param>
        public void loadTipoContribuyente(int idTipoContribuyente, out TipoContribuyente Ret)
        {
            loadTipoContribuyente(idTipoContribuyente, "", out Ret);
        }

        public void loadTipoContribuyente(string codigo, out TipoContribuyente Ret)
        {
            loadTipoContribuyente(0, codigo, out Ret);
        }


        /// <summary>
        /// Creates one entity per TIPOCONTRIBUYENTE row. The exception for a missing table is
        /// caught here, so callers check oStatus instead of catching.
        /// </summary>
        public void getListTipoContribuyente(out IList<TipoContribuyente> Ret)
        {
            Ret = new List<TipoContribuyente>();
            try
            {
                TablaVirtual otabla = new TablaVirtual();
                otabla = getVirtualTable("TIPOCONTRIBUYENTE", true);
                if (otabla == null) throw new Exception("No existen datos para " + "TipoContribuyente");

                foreach (FilaVirtual l in otabla.oListDetails)
                {
                    TipoContribuyente o = new TipoContribuyente(moSession);
                    o.SetDTO((GEN_TABCOD_DTO)l.getDTOPrimitive());
                    Ret.Add(o);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        /// <summary>
        /// Codes of every taxpayer type, in table order; empty when the list read fails.
        /// </summary>
        public void getListCodTipoContribuyente(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<TipoContribuyente> lobjs = new List<TipoContribuyente>();
                getListTipoContribuyente(out lobjs);
                List<String> l = new List<String>();
                foreach (TipoContribuyente o in lobjs)
                {
                    Ret.Add(o.Codigo);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        #endregion

        #region Moneda

        /// <summary>
        /// Currency lookup against GEN_MONEDA. Id 0 searches by the code sMoneda, and any other id
        /// reads that row directly. A Moneda object is always returned, blank if nothing matched.
        /// </summary>
        private void loadMoneda(int idMoneda, String sMoneda, out Moneda oRet)
        {
            FilaVirtual ofila = new FilaVirtual();
            oRet = new Moneda();
            try
            {
                if (idMoneda == 0)
                { ofila = getRow("GEN_MONEDA", sMoneda); }
                else
                { ofila = getRow(idMoneda); }

                if (ofila != null)
                { oRet.SetDTO((GEN_TABCOD_DTO)ofila.getDTOPrimitive());}
            }
            catch (Exception e)
            { this.oStatus.SetException(e); }

        }

        /// <summary>
        /// Obtener entidad Moneda a partir de su código.
        /// </summary>
        /// <param name="codigo">Código de entidad</param>
        /// <param name="Ret">Interfaz de retorno</param>
        public void loadMoneda(int idMoneda, out Moneda Ret)
        {
            loadMoneda(idMoneda, "", out Ret);
        }


        public void loadMoneda(string sMoneda, out Moneda Ret)
        {
            loadMoneda(0, sMoneda, out Ret);
        }

        /// <summary>
        /// Each Moneda is created empty and bound to the session with Init before SetDTO copies the
        /// row data in; getListMonedas uses the same order.
        /// </summary>
        public void getListMoneda(out IList<Moneda> Ret)
        {
            Ret = new List<Moneda>();
            try
            {
                TablaVirtual otabla = new TablaVirtual();
                otabla = getVirtualTable("GEN_MONEDA", true);
                if (otabla == null) throw new Exception("No existen datos para " + "Moneda");

                foreach (FilaVirtual l in otabla.oListDetails)
                {
                    Moneda o = new Moneda();
                    o.Init(moSession);
                    o.SetDTO((GEN_TABCOD_DTO)l.getDTOPrimitive());
                    Ret.Add(o); 
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        /// <summary>
        /// Synchronized makes the runtime lock on this instance for the whole call, so two threads
        /// sharing one repository cannot run it at the same time. The other methods shown here
        /// carry no such lock.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public IList<Moneda> getListMonedas()
        {
            oStatus.Init("Al intentar obtener lista de periodos");
            IList<Moneda> Ret = new List<Moneda>();
            try
            {
                // A null session raises an exception that is recorded in oStatus, and the method
                // then returns the empty list instead of throwing.
                if (this.moSession == null)
                { throw new Exception("Sesión no puede ser nula"); }

                // Reads the DTOs through getListDTO instead of the virtual-table rows used by
                // getListMoneda, and returns the list directly instead of through an out
                // parameter.
                foreach (GEN_TABCOD_DTO o in this.getListDTO("GEN_MONEDA"))
                {
                    Moneda ope = new Moneda();
                    ope.Init(moSession);
                    ope.SetDTO(o);
                    Ret.Add(ope);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }

            return Ret;
        }

        /// <summary>
        /// Codes of every currency from getListMoneda, in table order; empty when that call fails.
        /// </summary>
        public void getListCodMoneda(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<ELVAVEL.Comunes.BC.ConfigParametros.Moneda> lobjs = new List<Moneda>();
                getListMoneda(out lobjs);
                List<String> l = new List<String>();
                foreach (Moneda o in lobjs)
                {
                    Ret.Add(o.Codigo);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        /// <summary>
        /// Returns the Codigo of every row in FACELEC_MONEDAS as plain strings, without building
        /// Moneda entities. A missing table is recorded in oStatus and gives an empty list.
        /// </summary>
        public IList<string> getListMonedasExportacion()
        {
            IList<string> Ret = new List<string>();
            try
            {
                TablaVirtual otabla = new TablaVirtual();
                otabla = getVirtualTable("FACELEC_MONEDAS", true);
                if (otabla == null) throw new Exception("No existen datos para " + "Monedas de Exportacion");

                foreach (FilaVirtual l in otabla.oListDetails)
                {
                    FilaVirtual o = new FilaVirtual();
                    o.Init(moSession);
                    o = l;

                    Ret.Add(o.Codigo);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
            return Ret;
        }
        #endregion

        #region TiposDocto

        /// <summary>
        /// Document-type lookup in CON_TIPDOC with the same id-or-code rule. The entity is bound to
        /// the session with Init before any row is read, so even an unmatched result carries the
        /// session.
        /// </summary>
        private void loadTiposDocto(int idTiposDocto, String sTiposDocto, out TiposDocto oRet)
        {

            FilaVirtual ofila = new FilaVirtual();
            oRet = new TiposDocto();
            oRet.Init(moSession);
            try
            {
                if (idTiposDocto == 0)
                { ofila = getRow("CON_TIPDOC", sTiposDocto); }
                else
                { ofila = getRow(idTiposDocto); }

                if (ofila != null)
                { oRet.SetDTO((GEN_TABCOD_DTO)ofila.getDTOPrimitive()); }
            }
            catch (Exception e)
            { this.oStatus.SetException(e); }

        }


        /// <summary>
        /// Obtener entidad TiposDocto a partir de su código.
        /// </summary>
        /// <param name="codigo">Código de entidad</param>
        /// <param name="Ret">Interfaz de retorno</param>
        public void loadTiposDocto(int idTiposDocto, out TiposDocto Ret)
        {
            loadTiposDocto(idTiposDocto, "", out Ret);
        }

        public void loadTiposDocto(string sTiposDocto, out TiposDocto Ret)
        {
            loadTiposDocto(0, sTiposDocto, out Ret);
        }


        /// <summary>
        /// One session-bound TiposDocto per CON_TIPDOC row; an empty list and an oStatus entry on
        /// failure.
        /// </summary>
        public void getListTiposDocto(out IList<TiposDocto> Ret)
        {
            Ret = new List<TiposDocto>();
            try
            {
                TablaVirtual otabla = new TablaVirtual();
                otabla = getVirtualTable("CON_TIPDOC", true);
                if (otabla == null) throw new Exception("No existen datos para " + "TipoDocto");

                foreach (FilaVirtual l in otabla.oListDetails)
                {
                    TiposDocto o = new TiposDocto();
                    o.Init(moSession);
                    o.SetDTO((GEN_TABCOD_DTO)l.getDTOPrimitive());
                    Ret.Add(o);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        /// <summary>
        /// Codes of every document type, taken from getListTiposDocto.
        /// </summary>
        public void getListCodTiposDocto(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<TiposDocto> lobjs = new List<TiposDocto>();
                getListTiposDocto(out lobjs);
                List<String> l = new List<String>();
                foreach (TiposDocto o in lobjs)
                {
                    Ret.Add(o.Codigo);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        #endregion

        #region TipoComprobante

        /// <summary>
        /// Voucher-type lookup in CON_TIPCOM. Id 0 searches by sTipoComprobante, any other id reads
        /// that row, and a blank but session-bound entity comes back when nothing matches.
        /// </summary>
        private void loadTipoComprobante(int idTipoComprobante, String sTipoComprobante, out TipoComprobante oRet)
        {

            FilaVirtual ofila = new FilaVirtual();
            oRet = new TipoComprobante();
            oRet.Init(moSession);
            try
            {
                if (idTipoComprobante == 0)
                { ofila = getRow("CON_TIPCOM", sTipoComprobante); }
                else
                { ofila = getRow(idTipoComprobante); }

                if (ofila != null)
                { oRet.SetDTO((GEN_TABCOD_DTO)ofila.getDTOPrimitive()); }
            }
            catch (Exception e)
            { this.oStatus.SetException(e); }
    
        }


        /// <summary>
        /// Obtener entidad TipoComprobante a partir de su código.
        /// </summary>
        /// <param name="codigo">Código de entidad</param>
        /// <param name="Ret">Interfaz de retorno</param>
        public void loadTipoComprobante(int idTipoComprobante, out TipoComprobante Ret)
        {
            loadTipoComprobante(idTipoComprobante, "", out Ret);
        }

        public void loadTipoComprobante(string sTipoComprobante, out TipoComprobante Ret)
        {
            loadTipoComprobante(0, sTipoComprobante, out Ret);
        }


        /// <summary>
        /// One session-bound TipoComprobante per CON_TIPCOM row, filled in table order.
        /// </summary>
        public void getListTipoComprobante(out IList<TipoComprobante> Ret)
        {
            Ret = new List<TipoComprobante>();
            try
            {
                TablaVirtual otabla = new TablaVirtual();
                otabla = getVirtualTable("CON_TIPCOM", true);
                if (otabla == null) throw new Exception("No existen datos para " + "TipoComprobante");

                foreach (FilaVirtual l in otabla.oListDetails)
                {
                    TipoComprobante o = new TipoComprobante();
                    o.Init(moSession);
                    o.SetDTO((GEN_TABCOD_DTO)l.getDTOPrimitive());
                    Ret.Add(o);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        /// <summary>
        /// Codes of every voucher type, taken from getListTipoComprobante; empty on failure.
        /// </summary>
        public void getListCodTipoComprobante(out IList<String> Ret)
        {
            Ret = new List<String>();
            try
            {
                IList<TipoComprobante> lobjs = new List<TipoComprobante>();
                getListTipoComprobante(out lobjs);
                List<String> l = new List<String>();
                foreach (TipoComprobante o in lobjs)
                {
                    Ret.Add(o.Codigo);
                }
            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }
        }

        #endregion

        #region Producto

        /// <summary>
        /// Returns true unless a matching product was not found. If an exception is recorded in
        /// oStatus, the result is false.
        /// </summary>
        public Boolean ExisteProducto(String codproducto)
        {
            Boolean resp = true;

            PRODUCTO_DTO item;

            oStatus.Init("Al intentar validar Producto");

            try
            {

                if (this.moSession == null) throw new Exception("Sesión no puede ser nula");

                // All four conditions must hold: the session's company, VIGENTE equal to S, the
                // exact product code and TIPOPRODUCTO equal to INSUMO. A product that exists but
                // has another type or is not current therefore counts as missing.
                item = _oGenRep.First<PRODUCTO_DTO>(x => x.EMPRESA == moSession.CodEmpresa &&
                                                x.VIGENTE == "S" &&
                                                x.PRODUCTO == codproducto &&
                                                x.TIPOPRODUCTO == "INSUMO");
                if (item == null)
                {
                    // Status gives a readable reason to callers that only see false.
                    oStatus.Status = "No existe el Insumo " + codproducto + " o no está vigente.";
                    resp = false;
                }

            }
            catch (Exception e)
            {
                oStatus.SetException(e);
                resp = false;
            }

            return resp;
        }

        /// <summary>
        /// Checks that CodSubFam is a code in the PRODUCTO.FAMILIA table and is not marked
        /// non-current. A fresh TablasVirtuales on the same session reads the table. resp starts as
        /// false, so an exception also yields false, with the cause in oStatus; this includes a
        /// null table, whose oListDetails access fails.
        /// </summary>
        public Boolean Valida_SubFamilia(String CodSubFam, String CodFamilia)
        {
            Boolean resp = false;

            FilaVirtual ofila;

            oStatus.Init("Al intentar validar Producto");

            try
            {
                if (this.moSession == null) throw new Exception("Sesión no puede ser nula");

                TablasVirtuales ntabla = new TablasVirtuales(moSession);
                TablaVirtual otabla = ntabla.getVirtualTable("PRODUCTO.FAMILIA", true);

                // Any Vigencia other than N counts as current, including a blank or null one,
                // because the test only rejects N.
                ofila = (FilaVirtual) otabla.oListDetails.FirstOrDefault(p => ((FilaVirtual)p).Codigo == CodSubFam && ((FilaVirtual)p).Vigencia != "N");

                if (ofila == null)
                {
                    oStatus.Status = "No existe o no esta vigente Tipo " + CodSubFam + " para SubFamilia " + CodFamilia;
                    resp = false;
                }
                else
                    resp = true;

            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }

            return resp;
        }

        /// <summary>
        /// Same check as Valida_SubFamilia, made against the PRODUCTO.TIPO table and matching
        /// CodSubTipo.
        /// </summary>
        public Boolean Valida_SubTipo(String CodSubTipo, String CodTipo)
        {
            Boolean resp = false;

            FilaVirtual ofila;

            oStatus.Init("Al intentar validar Producto");

            try
            {
                if (this.moSession == null) throw new Exception("Sesión no puede ser nula");

                TablasVirtuales ntabla = new TablasVirtuales(moSession);
                TablaVirtual otabla = ntabla.getVirtualTable("PRODUCTO.TIPO", true);

                // The first matching row decides the result; later rows with the same code are not
                // examined.
                ofila = (FilaVirtual)otabla.oListDetails.FirstOrDefault(p => ((FilaVirtual)p).Codigo == CodSubTipo && ((FilaVirtual)p).Vigencia != "N");

                if (ofila == null)
                {
                    oStatus.Status = "No existe o no esta vigente Tipo " + CodSubTipo + " para SubFamilia " + CodTipo;
                    resp = false;
                }
                else
                    resp = true;

            }
            catch (Exception e)
            {
                oStatus.SetException(e);
            }

            return resp;
        }

        #endregion

        #endregion

        #endregion

        #region Funciones
        #endregion

        #region Eventos
        #endregion
    }
}
