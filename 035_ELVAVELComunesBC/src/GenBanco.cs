/*
 * GenBanco is a TablaVirtual table that can be built with or without a session. When a session is
 * given, it is passed to the base and also kept in a private field of this class.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.BC;
using ELVAVEL.Comunes.BC.Common;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA;
using ELVAVEL.Comunes.BC.Productos.DA;
using ELVAVEL.Comunes.Common.DTO;

namespace ELVAVEL.Comunes.BC
{
    public class GenBanco : TablaVirtual
    {
        private ISession moSession;

        #region Constructores

        public GenBanco() : base() { }

        public GenBanco(ISession oSession) : base(oSession) 
        {
            // Any exception raised in this block is discarded, so construction always continues.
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
