/*
 * Bodega is a ConceptoContableComercial entry whose constructor sets every DTO field to a zero or
 * empty value. The session is supplied afterwards through Init.
 */
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.BC.Common;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.ICommon;
using ELVAVEL.Comunes.Data.DA;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Data.DA.Productos;

namespace ELVAVEL.Comunes.BC
{
    public class Bodega : ConceptoContableComercial
    {
        public Bodega()
        {
            // This relies on the base constructor having created _oDto. Because of these defaults,
            // a new Bodega reads 0 and "" rather than null.
            _oDto.Id = 0;
            _oDto.Name = string.Empty;
            _oDto.NEMOTECNICO = string.Empty;
            _oDto.DESCRIPCION = string.Empty;
            _oDto.EMPRESA = string.Empty;
            _oDto.idEmpresa = 0;
            _oDto.MONEDA = string.Empty;
        }

        public void Init(ISession oSession)
        {
            moSession = oSession;
        }
    }
}
