/*
 * GenTipoProducto is a TablaVirtual table built either bare or with a session, which goes both to
 * the base and to a private field.
 */
using SYSADEX.Framework.ICommon;

namespace ELVAVEL.Comunes.BC
{
    public class GenTipoProducto : TablaVirtual
    {
        private ISession moSession;

        #region "Constructores"

        public GenTipoProducto() { }

        public GenTipoProducto(ISession oSession) : base(oSession)
        {
            moSession = oSession;
        }

        #endregion
    }
}
