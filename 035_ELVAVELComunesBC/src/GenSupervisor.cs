/*
 * GenSupervisor is a TablaVirtual table exposing Local and Supervisor as plain string properties,
 * which are null until set and accepted without checks. Its constructor takes a session and has an
 * empty body.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Common.Auxiliares;
using ELVAVEL.Comunes.Data.DA.Vendedor;
using ELVAVEL.Comunes.BC.Productos.DA;

namespace ELVAVEL.Comunes.BC
{
    public class GenSupervisor : TablaVirtual
    {
        private ISession moSession;

        #region "Atributos de clase"

        private String _Local;
        private String _Supervisor;

        #endregion

        #region "Propiedades de clase"

        public String Local { get { return _Local; } set { _Local = value; } }
        public String Supervisor { get { return _Supervisor; } set { _Supervisor = value; } }

        #endregion

        public GenSupervisor(ISession oSession)
        {
        }
    }
}
