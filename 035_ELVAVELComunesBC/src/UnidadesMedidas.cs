/*
 * UnidadesMedidas is a ConceptoContableComercial entry whose constructor takes a session and has
 * an empty body.
 */
using SYSADEX.Framework.ICommon;
using ELVAVEL.Comunes.BC.Auxiliares;

namespace ELVAVEL.Comunes.BC
{
    public class UnidadesMedidas : ConceptoContableComercial
    {
        private ISession moSession;

        public UnidadesMedidas(ISession oSession)
        {
        }
    }
}
