/*
 * Proveedor is a FilaVirtual row that gets its session through Init after the parameterless
 * constructor. Clone builds a second Proveedor on the same session.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.BC.Common;
using SYSADEX.Framework.Util;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.Common;


namespace ELVAVEL.Comunes.BC
{
    public class Proveedor : FilaVirtual
    {
        public Proveedor() { }

        public void Init(ISession oSession)
        {
            this.moSession = oSession;
        }
        //metodos
        public virtual object Clone()
        {
            Proveedor oClone = new Proveedor();
            oClone.Init(this.moSession);
            // If no DTO has been built yet, SetData fills it from oEntityData so that there is
            // something to copy.
            if (_oDto == null)
                this.SetData(this.oEntityData);
            // The clone receives its own DTO copy, and the cast throws InvalidCastException if
            // that copy is not a GEN_TABCOD_DTO.
            oClone.SetDTO((GEN_TABCOD_DTO)this._oDto.Clone());
            return oClone;
        }

        public virtual void Dispose()
        {
            base.Dispose();
        }
    }
}
