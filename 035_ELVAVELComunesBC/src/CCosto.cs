/*
 * CCosto is a ConceptoContableComercial entry whose constructor keeps the given session in the
 * private moSession field declared in this class.
 */
using SYSADEX.Framework.ICommon;
using ELVAVEL.Comunes.Common.DTO;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA;
using ELVAVEL.Comunes.BC.Productos.DA;
using SYSADEX.Framework.Common;

namespace ELVAVEL.Comunes.BC
{
    public class CCosto : ConceptoContableComercial
    {
        private ISession moSession;

        public CCosto(ISession oSession)
        {
            moSession = oSession;
        }
    }
}
