/*
 * TipoComprobante is a FilaVirtual row holding Nombre and Cantidad as plain string properties,
 * both null until set.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA.TipoComprobante;
using ELVAVEL.Comunes.Data.DA;

namespace ELVAVEL.Comunes.BC
{
    public class TipoComprobante : FilaVirtual
    {
        private ISession moSession;

        #region "Atributos de clase"

        private string _Nombre;
        /// <summary>
        /// Cantidad is kept as text, so turning it into a number is left to whoever reads it.
        /// </summary>
        private string _Cantidad;

        #endregion

        #region "Propiedades de clase"

        public string Nombre { get { return _Nombre; } set { _Nombre = value; } }
        public string Cantidad { get { return _Cantidad; } set { _Cantidad = value; } }

        #endregion


        /// <summary>
        /// The body is empty, so calling Init stores nothing and moSession stays null.
        /// </summary>
        public void Init(ISession oSession)
        {
        }

        public TipoComprobante()
        {
        }
    }
}
