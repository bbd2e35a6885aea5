/*
 * Cliente is a bObjectBase object that carries an optional Vendedor reference. Its session
 * constructor hands the session to the base and also keeps it in a private field of its own.
 */
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.BC.Common;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.Common;

using ELVAVEL.Comunes.Data.DA;
using SYSADEX.Framework.Util;
using SYSADEX.Framework.Data.DA;
using ELVAVEL.Comunes.BC.Productos.DA;
using ELVAVEL.Comunes.BC.Auxiliares;

namespace ELVAVEL.Comunes.BC
{
    public class Cliente : bObjectBase
    {
         #region "Atributos de clase"

        private ISession moSession;
        
        #endregion 
        #region "Constructores"

        /// <summary>
        /// This constructor leaves this class's moSession null.
        /// </summary>
        public Cliente() { }

        public Cliente(ISession oSession)
            : base(oSession)
        {
            moSession = oSession;
        }

        #endregion
        #region "Destructores"

        private void Dispose()
        {
        }
        #endregion
        #region "Propiedades de clase"

        private Vendedor _oVendedor;
        /// <summary>
        /// The property is a plain get and set with no checks, so null is accepted and is the value
        /// until one is assigned.
        /// </summary>
        public Vendedor oVendedor
        {
            get { return _oVendedor; }
            set { _oVendedor = value; }
        }

        #endregion
        
        
    }
}
