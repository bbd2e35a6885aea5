/*
 * ParametroVigencia pairs a name string with two ValorVigencia references through plain
 * properties, where each ValorVigencia is a date plus a double value. The session constructor
 * hands the session to the base and also sets moSession, while the bare constructor does neither.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.Common.AD.DA;
using ELVAVEL.Comunes.Common.AD;

using ELVAVEL.Comunes.Common.Auxiliares;                       
using ELVAVEL.Comunes.BC.Common;
using SYSADEX.Framework.Common;

namespace ELVAVEL.Comunes.BC
{
    public class ParametroVigencia : SYSADEX.Framework.BC.Common.bObjectBase
    {
        /// <summary>
        /// This field is typed as a single ValorVigencia, not a collection. It and _oValorVigencia
        /// are separate references that both start null and are never created here.
        /// </summary>
        private ValorVigencia _oColValoresVigencia;
        private string _oNombre;
        private ValorVigencia _oValorVigencia;
        public ValorVigencia oColValoresVigencia
        {
            get
            {
                return this._oColValoresVigencia;
            }
            set
            {
                this._oColValoresVigencia = value;
            }
        }

        public string oNombre
        {
            get
            {
                return this._oNombre;
            }
            set
            {
                this._oNombre = value;
            }
        }


        public ValorVigencia oValorVigencia
        {
            get
            {
                return this._oValorVigencia;
            }
            set
            {
                this._oValorVigencia = value;
            }
        }

        public ParametroVigencia() { }

        public ParametroVigencia(ISession oSession)
            : base(oSession)
        {
            moSession = oSession;
        }

    }
}
