/*
 * Comprador is a ConceptoContableComercial entry with a private moSession field and a constructor
 * that takes a session and has an empty body.
 */
using SYSADEX.Framework.ICommon;
using ELVAVEL.Comunes.Common.DTO;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA;
using ELVAVEL.Comunes.BC.Productos.DA;

namespace ELVAVEL.Comunes.BC
{
    public class Comprador : ConceptoContableComercial
    {
        private ISession moSession;

        public Comprador(ISession oSession)
        {
        }
    }
}
