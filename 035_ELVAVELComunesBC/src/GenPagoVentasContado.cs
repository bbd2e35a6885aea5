/*
 * GenPagoVentasContado is a FilaVirtual row that holds CodPagoContado and Descripcion as plain
 * string properties, both null until set. Its constructor takes a session and has an empty body.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Common.Auxiliares;
using ELVAVEL.Comunes.Data.DA.Contabilidad;

namespace ELVAVEL.Comunes.BC
{
    public class GenPagoVentasContado : FilaVirtual
    {
        private ISession moSession;

        #region "Atributos de clase"

        private String _CodPagoContado;
        private String _Descripcion;

        #endregion

        #region "Propiedades de clase"

        public String CodPagoContado { get { return _CodPagoContado; } set { _CodPagoContado = value; } }
        public String Descripcion { get { return _Descripcion; } set { _Descripcion = value; } }

        #endregion

        public GenPagoVentasContado(ISession oSession)
        {
        }
    }
}
