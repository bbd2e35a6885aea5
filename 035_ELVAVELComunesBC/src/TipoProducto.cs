/*
 * Derives from ConceptoContableComercial and adds no public members, so instances carry only the
 * three inherited string values.
 */
using SYSADEX.Framework;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.DAServices;
using SYSADEX.Framework.Common;
using SYSADEX.Framework.Validate.Attributes;

namespace ELVAVEL.Comunes.BC
{
	public class TipoProducto : ELVAVEL.Comunes.BC.Auxiliares.ConceptoContableComercial
	{
        private ISession moSession;             

        public TipoProducto(ISession oSession)
        {
        }
	}
}
