/*
 * CtaSaldoCliente is a FilaVirtual row with a private moSession field and a constructor that takes
 * a session and has an empty body.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA.Contabilidad;

namespace ELVAVEL.Comunes.BC
{
    public class CtaSaldoCliente : FilaVirtual
    {
        private ISession moSession;

        public CtaSaldoCliente(ISession oSession)
        {
        }
    }
}
