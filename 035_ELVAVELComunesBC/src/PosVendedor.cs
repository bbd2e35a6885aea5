/*
 * PosVendedor is a FilaVirtual subclass whose only constructor requires a session argument but has
 * an empty body, so the private moSession field keeps its default.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA.Pos_Vendedor;
using ELVAVEL.Comunes.Data.DA;

namespace ELVAVEL.Comunes.BC
{
    /// <summary>
    /// Row holding a UsuarioRaltaren and a Vendedor as plain strings. Both are null until set.
    /// </summary>
    public class PosVendedor : FilaVirtual
    {
        private ISession moSession;

        #region "Atrbutos de la clase"

        /// <summary>
        /// The setters accept any string, including empty, with no validation or trimming.
        /// </summary>
        private string _UsuarioRaltaren;
        private string _Vendedor;

        #endregion

        #region "Propiedades de clase"

        public string UsuarioRaltaren { get { return _UsuarioRaltaren; } set { _UsuarioRaltaren = value; } }
        public string Vendedor { get { return _Vendedor; } set { _Vendedor = value; } }

        #endregion

        public PosVendedor(ISession oSession)
        {
        }
    }
}
