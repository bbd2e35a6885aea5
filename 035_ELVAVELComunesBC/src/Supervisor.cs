/*
 * Declares Supervisor as a subtype of FilaVirtual, the row type the virtual-table repository reads
 * from its tables, so a supervisor can stand wherever such a row is expected; its constructor
 * takes a session.
 */
using System.Runtime.CompilerServices;

using SYSADEX.Framework.Common;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.ApplicationContext;
using SYSADEX.Framework.Dao.Common;

using ELVAVEL.Comercial.Common.DTO;
using ELVAVEL.Comunes.BC.Auxiliares;

namespace ELVAVEL.Comunes.BC
{
    public class Supervisor : FilaVirtual
    {

        /// <summary>
        /// Variable de instancia para ELVAVEL.Comunes.BC.Supervisor
        /// </summary>
        private ISession moSession;
        
        
        /// <summary>
        /// Constructor public para ELVAVEL.Comunes.BC.Supervisor
        /// </summary>
        public Supervisor(ISession oSession)
        {

        }

    }
}
