/*
 * UnidadMedida is a FilaVirtual row in the Productos namespace with only a parameterless
 * constructor, so none of its members assigns its private moSession.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.BC.Common;               
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Common.DTO;
using ELVAVEL.Comunes.BC;
using ELVAVEL.Comunes.Data.DA.UnidadMedidas;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Data.DA;

namespace ELVAVEL.Comunes.BC.Productos
{
    public class UnidadMedida : FilaVirtual
    {
        private ISession moSession;

        public UnidadMedida() { }

        /// <summary>
        /// The try block is empty, so Dispose does no work and never reaches the catch.
        /// </summary>
        public void Dispose()
        {
            try
            {
            }
            catch (Exception ex)
            {
                throw new Exception(ex.InnerException != null ? ex.Message : ex.InnerException.Message);
            }
        }
    }
}
