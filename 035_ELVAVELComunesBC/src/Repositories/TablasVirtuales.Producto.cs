/*
 * Resolves product-related catalog entries (Comprador, Procedencia, Proceso, SubFamilia,
 * TipoProducto) from generic code-table rows, and lists table header codes. A lookup by nonzero id
 * goes straight to getRow(id). A lookup by code first reads a row of "CONFIG.TABDOC"; for every
 * type except Comprador, that row's Texto names the table that holds the entries. Each method
 * catches its own exceptions and records them in oStatus instead of throwing, so callers must
 * check oStatus. Out parameters are assigned before the try, so on failure callers get an empty
 * object or a possibly partial list.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using SYSADEX.Framework.Common;
using SYSADEX.Framework.ICommon;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.BC;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.Common.Metadata;
using System.Data;
using System.Data.SqlClient;
using ELVAVEL.Comunes.BC;

namespace ELVAVEL.Comunes.BC.Repositories
{
  public partial class TablasVirtuales : bRepositoryBase , IDisposable 
  {

    /// <summary>
    /// Returns the sorted CODIGO values of the current company's rows whose TIPO is "*", leaving
    /// out codes that start with "CONFIG." or "CFG." and a fixed set of named codes. Ret starts as
    /// null and is only assigned on success, so any failure returns null, with the error in
    /// oStatus.
    /// </summary>
    public IList<string> getListEncabezados()
    {
      IList<string> Ret = null;

      // The status is initialized before the try, so any failure below is recorded through the
      // same oStatus by SetException.
      base.oStatus.Init("Al intentar obtener lista de encabezados de tablas virtuales");
      try
      {
        // CodEmpresa is read from the session in the filter. Throwing here, inside the try, turns
        // a missing session into a recorded error and a null result.
        if (moSession == null) throw new Exception("Sesión no puede ser nula");

        // For example, a header with CODIGO "CFG.X" or "GEN_MONEDA" is dropped, while another "*"
        // row of the same company passes and is ordered by CODIGO.
        IEnumerable<string> arrTemp = this._oGenRep.Find<GEN_TABCOD_DTO>(x => x.EMPRESA == base.moSession.CodEmpresa && x.TIPO == "*" && x.CODIGO.StartsWith("CONFIG.") == false
            && x.CODIGO.StartsWith("CFG.") == false && x.CODIGO.Equals("GEN_MONEDA") == false && x.CODIGO.Equals("CON_TIPCOM") == false
            && x.CODIGO.Equals("GEN_TIPOPRODUCTO") == false && x.CODIGO.Equals("ACT_CENCON") == false
            && x.CODIGO.Equals("ACT_DEPACU") == false && x.CODIGO.Equals("CON_TIPCOM") == false
            && x.CODIGO.Equals("ACT_CAR") == false && x.CODIGO.Equals("GEN_CALEND") == false
            && x.CODIGO.Equals("PER_CAMCEN") == false && x.CODIGO.Equals("PER_TRAMOS") == false).OrderBy(x => x.CODIGO).Select(x => x.CODIGO);

        // ToList enumerates the query here, so any error from ordering or projection is raised
        // inside the try and caught.
        Ret = arrTemp.ToList();
      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }

      return Ret;
    }

    #region Comprador
    /// <summary>
    /// An idComprador of 0 selects lookup by code, read directly from CONFIG.TABDOC. Any other
    /// value looks up by id and ignores sComprador. oRet is built before the try, so it is never
    /// null. It stays empty when no row is found or an error is caught.
    /// </summary>
    private void loadComprador(int idComprador, string sComprador, out ELVAVEL.Comunes.BC.Comprador oRet)
    {
      FilaVirtual fila = new FilaVirtual();
      oRet = new Comprador(moSession);
      try
      {
        if (idComprador == 0)
        {
          fila = getRow("CONFIG.TABDOC", sComprador);
        }
        else
        {
          fila = getRow(idComprador);
        }
        // A null row leaves oRet as the empty Comprador created above rather than failing.
        if (fila != null) oRet.SetDTO((GEN_TABCOD_DTO)fila.getDTOPrimitive());

      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    /// <summary>
    /// Passes an empty code, which the private overload ignores because the id is used.
    /// </summary>
    public void loadComprador(int idComprador, out ELVAVEL.Comunes.BC.Comprador Ret)
    {
      loadComprador(idComprador, "", out Ret);
    }

    /// <summary>
    /// Passes id 0 to force lookup by code; loadComprador("X") ends up calling
    /// getRow("CONFIG.TABDOC", "X").
    /// </summary>
    public void loadComprador(string codigo, out ELVAVEL.Comunes.BC.Comprador Ret)
    {
      loadComprador(0, codigo, out Ret);
    }

    /// <summary>
    /// Wraps every detail row of CONFIG.TABDOC in a Comprador. On failure Ret keeps whatever was
    /// added before the exception.
    /// </summary>
    public void getListComprador(out IList<Comprador> Ret)
    {
      Ret = new List<Comprador>();
      try
      {
        TablaVirtual tabla = new TablaVirtual();
        tabla = getVirtualTable("CONFIG.TABDOC", true);
        // A null table is turned into an exception, so Ret stays empty and the message lands in
        // oStatus.
        if (tabla == null) throw new Exception("No existen datos para Comprador");
        Comprador obj;
        FilaVirtual row;
        // Each item is cast to FilaVirtual. A different entity type would throw
        // InvalidCastException, which is caught, leaving the rows added so far in Ret.
        foreach (IEntity item in tabla.oListDetails)
        {
          obj = new Comprador(moSession);
          row = (FilaVirtual)item;
          obj.SetDTO((GEN_TABCOD_DTO)row.getDTOPrimitive());
          Ret.Add(obj);
        }
      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    /// <summary>
    /// Builds on getListComprador, so its failures appear as a shorter or empty list plus an
    /// oStatus entry, not an exception.
    /// </summary>
    public void getListCodComprador(out IList<string> Ret)
    {
      Ret = new List<string>();
      try
      {
        IList<ELVAVEL.Comunes.BC.Comprador> lista = new List<ELVAVEL.Comunes.BC.Comprador>();
        getListComprador(out lista);
        foreach (ELVAVEL.Comunes.BC.Comprador c in lista)
        {
          Ret.Add(c.Codigo);
        }

      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    #endregion

    #region Procedencia
    /// <summary>
    /// Lookup by code uses two steps: the CONFIG.TABDOC row "PROCEDENCIA" names the table, and the
    /// code is then read from it. If that row's Texto is "T1", loadProcedencia("A") reads
    /// getRow("T1", "A").
    /// </summary>
    private void loadProcedencia(int idProcedencia, string sProcedencia, out ELVAVEL.Comunes.BC.Procedencia oRet)
    {
      FilaVirtual fila = new FilaVirtual();
      oRet = new Procedencia(moSession);
      try
      {
        if (idProcedencia == 0)
        {
          FilaVirtual drTemp = new FilaVirtual();
          drTemp = getRow("CONFIG.TABDOC", "PROCEDENCIA");
          // An empty Texto means no table is configured for this type. The throw is caught below
          // and recorded, and oRet stays empty.
          if (drTemp.Texto == "") throw new Exception("No se ha configurado tabla para Procedencia");
          fila = getRow(drTemp.Texto, sProcedencia);
        }
        else
        {
          fila = getRow(idProcedencia);
        }
        if (fila != null) oRet.SetDTO((GEN_TABCOD_DTO)fila.getDTOPrimitive());

      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    public void loadProcedencia(int idProcedencia, out ELVAVEL.Comunes.BC.Procedencia Ret)
    {
      loadProcedencia(idProcedencia, "", out Ret);
    }

    public void loadProcedencia(string codigo, out ELVAVEL.Comunes.BC.Procedencia Ret)
    {
      loadProcedencia(0, codigo, out Ret);
    }

    /// <summary>
    /// Resolves the configured table through the CONFIG.TABDOC row "PROCEDENCIA" first, then wraps
    /// each of its detail rows.
    /// </summary>
    public void getListProcedencia(out IList<Procedencia> Ret)
    {
      Ret = new List<Procedencia>();
      try
      {
        FilaVirtual row = new FilaVirtual();
        row = getRow("CONFIG.TABDOC", "PROCEDENCIA");
        TablaVirtual tabla = new TablaVirtual();
        // The check runs before the table is loaded, so an unconfigured type never reaches
        // getVirtualTable.
        if (row.Texto == "") throw new Exception("No se ha configurado tabla para Procedencia");
        tabla = getVirtualTable(row.Texto, true);
        Procedencia obj;
        FilaVirtual fila;
        foreach (IEntity item in tabla.oListDetails)
        {
          obj = new Procedencia(moSession);
          fila = (FilaVirtual)item;
          obj.SetDTO((GEN_TABCOD_DTO)fila.getDTOPrimitive());
          Ret.Add(obj);
        }
      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    /// <summary>
    /// Projects the codes of getListProcedencia. Errors there are already recorded in oStatus and
    /// only shorten this list.
    /// </summary>
    public void getListCodProcedencia(out IList<string> Ret)
    {
      Ret = new List<string>();
      try
      {
        IList<ELVAVEL.Comunes.BC.Procedencia> lista = new List<ELVAVEL.Comunes.BC.Procedencia>();
        getListProcedencia(out lista);
        foreach (ELVAVEL.Comunes.BC.Procedencia c in lista)
        {
          Ret.Add(c.Codigo);
        }

      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }
    #endregion

    #region Proceso
    /// <summary>
    /// Same two-step lookup by code as Procedencia, keyed by the CONFIG.TABDOC row "PROCESO". A
    /// nonzero id bypasses the configuration row entirely.
    /// </summary>
    private void loadProceso(int idProceso, string sProceso, out ELVAVEL.Comunes.BC.Proceso oRet)
    {
      FilaVirtual fila = new FilaVirtual();
      oRet = new Proceso(moSession);
      try
      {
        if (idProceso == 0)
        {
          FilaVirtual drTemp = new FilaVirtual();
          drTemp = getRow("CONFIG.TABDOC", "PROCESO");
          if (drTemp.Texto == "") throw new Exception("No se ha configurado tabla para Proceso");
          fila = getRow(drTemp.Texto, sProceso);
        }
        else
        {
          fila = getRow(idProceso);
        }
        if (fila != null) oRet.SetDTO((GEN_TABCOD_DTO)fila.getDTOPrimitive());

      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    public void loadProceso(int idProceso, out ELVAVEL.Comunes.BC.Proceso Ret)
    {
      loadProceso(idProceso, "", out Ret);
    }

    public void loadProceso(string codigo, out ELVAVEL.Comunes.BC.Proceso Ret)
    {
      loadProceso(0, codigo, out Ret);
    }

    /// <summary>
    /// Lists all Proceso entries of the table named by the "PROCESO" configuration row. An empty
    /// Texto records an error and returns an empty list.
    /// </summary>
    public void getListProceso(out IList<Proceso> Ret)
    {
      Ret = new List<Proceso>();
      try
      {
        FilaVirtual row = new FilaVirtual();
        row = getRow("CONFIG.TABDOC", "PROCESO");
        TablaVirtual tabla = new TablaVirtual();
        if (row.Texto == "") throw new Exception("No se ha configurado tabla para Proceso");
        tabla = getVirtualTable(row.Texto, true);
        Proceso obj;
        FilaVirtual fila;
        foreach (IEntity item in tabla.oListDetails)
        {
          obj = new Proceso(moSession);
          fila = (FilaVirtual)item;
          obj.SetDTO((GEN_TABCOD_DTO)fila.getDTOPrimitive());
          Ret.Add(obj);
        }
      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    /// <summary>
    /// Collects the codes of getListProceso in the same order as that list.
    /// </summary>
    public void getListCodProceso(out IList<string> Ret)
    {
      Ret = new List<string>();
      try
      {
        IList<ELVAVEL.Comunes.BC.Proceso> lista = new List<ELVAVEL.Comunes.BC.Proceso>();
        getListProceso(out lista);
        foreach (ELVAVEL.Comunes.BC.Proceso c in lista)
        {
          Ret.Add(c.Codigo);
        }

      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }
    #endregion

    #region SubFamilia
    /// <summary>
    /// Same two-step lookup by code, keyed by the CONFIG.TABDOC row "SUBFAMILIA". oRet is created
    /// before the try, so it is never null.
    /// </summary>
    private void loadSubFamilia(int idSubFamilia, string sSubFamilia, out ELVAVEL.Comunes.BC.SubFamilia oRet)
    {
      FilaVirtual fila = new FilaVirtual();
      oRet = new SubFamilia(moSession);
      try
      {
        if (idSubFamilia == 0)
        {
          FilaVirtual drTemp = new FilaVirtual();
          drTemp = getRow("CONFIG.TABDOC", "SUBFAMILIA");
          if (drTemp.Texto == "") throw new Exception("No se ha configurado tabla para SubFamilia");
          fila = getRow(drTemp.Texto, sSubFamilia);
        }
        else
        {
          fila = getRow(idSubFamilia);
        }
        if (fila != null) oRet.SetDTO((GEN_TABCOD_DTO)fila.getDTOPrimitive());

      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    public void loadSubFamilia(int idSubFamilia, out ELVAVEL.Comunes.BC.SubFamilia Ret)
    {
      loadSubFamilia(idSubFamilia, "", out Ret);
    }

    public void loadSubFamilia(string codigo, out ELVAVEL.Comunes.BC.SubFamilia Ret)
    {
      loadSubFamilia(0, codigo, out Ret);
    }

    /// <summary>
    /// Lists every SubFamilia of the table named by the "SUBFAMILIA" configuration row, in the
    /// order of the table's detail rows.
    /// </summary>
    public void getListSubFamilia(out IList<SubFamilia> Ret)
    {
      Ret = new List<SubFamilia>();
      try
      {
        FilaVirtual row = new FilaVirtual();
        row = getRow("CONFIG.TABDOC", "SUBFAMILIA");
        TablaVirtual tabla = new TablaVirtual();
        if (row.Texto == "") throw new Exception("No se ha configurado tabla para SubFamilia");
        tabla = getVirtualTable(row.Texto, true);
        SubFamilia obj;
        FilaVirtual fila;
        foreach (IEntity item in tabla.oListDetails)
        {
          obj = new SubFamilia(moSession);
          fila = (FilaVirtual)item;
          obj.SetDTO((GEN_TABCOD_DTO)fila.getDTOPrimitive());
          Ret.Add(obj);
        }
      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    /// <summary>
    /// Collects the codes of getListSubFamilia; any error there leaves this list empty or partial.
    /// </summary>
    public void getListCodSubFamilia(out IList<string> Ret)
    {
      Ret = new List<string>();
      try
      {
        IList<ELVAVEL.Comunes.BC.SubFamilia> lista = new List<ELVAVEL.Comunes.BC.SubFamilia>();
        getListSubFamilia(out lista);
        foreach (ELVAVEL.Comunes.BC.SubFamilia c in lista)
        {
          Ret.Add(c.Codigo);
        }

      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }
    #endregion

    #region TipoProducto
    /// <summary>
    /// Same two-step lookup by code, keyed by the CONFIG.TABDOC row "TIPOPRODUCTO". An id of 0
    /// means lookup by code, and any other id uses getRow(id).
    /// </summary>
    private void loadTipoProducto(int idTipoProducto, string sTipoProducto, out ELVAVEL.Comunes.BC.TipoProducto oRet)
    {
      FilaVirtual fila = new FilaVirtual();
      oRet = new TipoProducto(moSession);
      try
      {
        if (idTipoProducto == 0)
        {
          FilaVirtual drTemp = new FilaVirtual();
          drTemp = getRow("CONFIG.TABDOC", "TIPOPRODUCTO");
          // An unconfigured TIPOPRODUCTO row stops the lookup here, and the error is recorded in
          // oStatus.
          if (drTemp.Texto == "") throw new Exception("No se ha configurado tabla para TipoProducto");
          fila = getRow(drTemp.Texto, sTipoProducto);
        }
        else
        {
          fila = getRow(idTipoProducto);
        }
        if (fila != null) oRet.SetDTO((GEN_TABCOD_DTO)fila.getDTOPrimitive());

      }
      catch (Exception ex)
      {
        oStatus.SetException(ex, "");
      }
    }

    /// <summary>
    /// Lookup by id; the empty code is ignored unless the id is 0.
    /// </summary>
    public void loadTipoProducto(int idTipoProducto, out ELVAVEL.Comunes.BC.TipoProducto Ret)
    {
      loadTipoProducto(idTipoProducto, "", out Ret);
    }

    /// <summary>
    /// Lookup by code via id 0, going through the "TIPOPRODUCTO" configuration row.
    /// </summary>
    public void loadTipoProducto(string codigo, out ELVAVEL.Comunes.BC.TipoProducto Ret)
    {
      loadTipoProducto(0, codigo, out Ret);
    }
    #endregion
  }
}
