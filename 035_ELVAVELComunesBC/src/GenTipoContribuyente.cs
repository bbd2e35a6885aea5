/*
 * GenTipoContribuyente is a TablaVirtual table holding a private moSession field, with a
 * constructor that takes a session and has an empty body.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Common.Auxiliares;
using ELVAVEL.Comunes.BC.Productos.DA;

namespace ELVAVEL.Comunes.BC
{
    public class GenTipoContribuyente : TablaVirtual
    {
        private ISession moSession;

        public GenTipoContribuyente(ISession oSession)
        {
        }
    }
}
