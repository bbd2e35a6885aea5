/*
 * Grupo is a ConceptoContableComercial entry with a private moSession field and a constructor that
 * takes a session and has an empty body.
 */
using SYSADEX.Framework.ICommon;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA;
using ELVAVEL.Comunes.BC.Productos.DA;
using ELVAVEL.Comunes.Common.DTO;

namespace ELVAVEL.Comunes.BC
{
    public class Grupo : ConceptoContableComercial
    {
        private ISession moSession;

        public Grupo(ISession oSession)
        {
        }
    }
}
