/*
 * GenMoneda is a TablaVirtual table with a parameterless constructor and a session constructor
 * that passes the session to the base and also stores it in a private field.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.BC;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using SYSADEX.Framework.Common.Metadata;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA;

namespace ELVAVEL.Comunes.BC
{
    public class GenMoneda : TablaVirtual
    {
        private ISession moSession;

        #region "Constructores"

        public GenMoneda() { }

        public GenMoneda(ISession oSession)
            : base(oSession)
        {
            moSession = oSession;
        }

        #endregion
    }
}
