/*
 * SubFamilia is a ConceptoContableComercial entry holding a private moSession field, with a
 * constructor that takes a session and has an empty body.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA;

namespace ELVAVEL.Comunes.BC
{
    public class SubFamilia : ConceptoContableComercial
    {
        private ISession moSession;

        public SubFamilia(ISession oSession)
        {

        }
    }
}
