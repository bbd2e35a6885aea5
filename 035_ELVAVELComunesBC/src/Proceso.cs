using System.Runtime.CompilerServices;

using SYSADEX.Framework.Common;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.ApplicationContext;
using SYSADEX.Framework.Dao.Common;

using ELVAVEL.Comunes.BC.Auxiliares;

namespace ELVAVEL.Comunes.BC
{
    /// <summary>
    /// Derives from ConceptoContableComercial. The constructor takes a session but does not store
    /// it, so moSession stays null.
    /// </summary>
    public class Proceso : ConceptoContableComercial
    {

        /// <summary>
        /// Variable de instancia para ELVAVEL.Comunes.BC.Proceso
        /// </summary>
        private ISession moSession;
        

        /// <summary>
        /// Constructor public para ELVAVEL.Comunes.BC.Proceso
        /// </summary>
        public Proceso(ISession oSession)
        {
        }
    }
}
