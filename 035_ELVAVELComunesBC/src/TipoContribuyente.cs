/*
 * TipoContribuyente is a FilaVirtual row exposing Nombre and Tramo as plain string properties,
 * which are null until set and accepted without checks. Its constructor takes a session and has an
 * empty body.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Common.Auxiliares;
using ELVAVEL.Comunes.BC.Productos.DA;

namespace ELVAVEL.Comunes.BC
{
    public class TipoContribuyente : FilaVirtual
    {
        private ISession moSession;

        #region "Atributos de clase"

        private String _Nombre;
        private String _Tramo;

        #endregion

        #region "Propiedades de clase"

        public String Nombre { get { return _Nombre; } set { _Nombre = value; } }
        public String Tramo { get { return _Tramo; } set { _Tramo = value; } }

        #endregion

        public TipoContribuyente(ISession oSession)
        {
        }
    }
}
