/*
 * GenCicloSistema is a FilaVirtual row exposing Nombre and Sistema as plain string properties,
 * both null until set. Its constructor takes a session and has an empty body.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;

namespace ELVAVEL.Comunes.BC
{
    public class GenCicloSistema : FilaVirtual
    {
        private ISession moSession;

        #region "Atributos de clase"

        private String _Nombre;
        private String _Sistema;

        #endregion

        #region "Propiedades de clase"

        public String Nombre { get { return _Nombre; } set { _Nombre = value; } }
        public String Sistema { get { return _Sistema; } set { _Sistema = value; } }

        #endregion

        public GenCicloSistema(ISession oSession)
        {
        }
    }
}
