/*
 * CicloSistema is a FilaVirtual row with a private moSession field and a constructor that takes a
 * session and has an empty body.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Productos.DA;
using ELVAVEL.Comunes.Data.DA;

namespace ELVAVEL.Comunes.BC
{ 
    public class CicloSistema : FilaVirtual
    {
        private ISession moSession;

        public CicloSistema(ISession oSession)
        {
        }
    }
}
