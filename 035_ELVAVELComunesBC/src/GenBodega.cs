/*
 * GenBodega is a TablaVirtual table with a parameterless constructor and a session constructor
 * that passes the session to the base and also keeps it in a private field.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Productos.DA;


namespace ELVAVEL.Comunes.BC
{
    public class GenBodega : TablaVirtual
    {
        private ISession moSession;

        #region "Constructores"

        public GenBodega() { }

        public GenBodega(ISession oSession) : base(oSession)
        {
            moSession = oSession;
        }

        #endregion
    }
}
