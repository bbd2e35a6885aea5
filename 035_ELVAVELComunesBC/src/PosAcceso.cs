/*
 * PosAcceso is a FilaVirtual row holding Local and Usuario as plain string properties, both null
 * until set and stored without checks. Its constructor takes a session and has an empty body.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA.PosAcceso;
using ELVAVEL.Comunes.Data.DA;

namespace ELVAVEL.Comunes.BC
{
    public class PosAcceso : FilaVirtual
    {
        private ISession moSession;

        #region "Atributos de clase"

        private string _Local;
        private string _Usuario;

        #endregion

        #region "Propiedades de clase"

        public string Local { get { return _Local; } set { _Local = value; } }
        public string Usuario { get { return _Usuario; } set { _Usuario = value; } }

        #endregion
        
        public PosAcceso(ISession oSession)
        {
        }
    }
}
