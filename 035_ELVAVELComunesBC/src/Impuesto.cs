/*
 * Impuesto is a bObjectBase object with a bare constructor and a session constructor. The session
 * constructor passes the session to the base, then sets moSession inside a try whose catch
 * discards any exception.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Data.DA.Productos;
using ELVAVEL.Comunes.BC.Auxiliares;

namespace ELVAVEL.Comunes.BC
{
    public class Impuesto : bObjectBase
    {
        #region Constructores

        public Impuesto() : base() 
        {

        }

        public Impuesto(ISession oSession)
            : base(oSession) 
        {
            try
            {
                this.moSession = oSession;
            }
            catch (Exception)
            {                
            }
        }

        #endregion
    }
}
