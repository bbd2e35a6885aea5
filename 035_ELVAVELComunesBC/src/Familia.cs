/*
 * Familia is a ConceptoContableComercial entry that can carry a list of SubFamilia entries. Its
 * constructor takes a session and has an empty body.
 */
using System.Collections.Generic;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.BC.Common;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA;
using ELVAVEL.Comunes.BC.Productos.DA;

using ELVAVEL.Productos.Familia.BC.DA;

namespace ELVAVEL.Comunes.BC
{
    public class Familia : ConceptoContableComercial
    {
        private ISession moSession;

        /// <summary>
        /// This field is null until assigned, because the constructor creates no list, so callers
        /// must set it before adding items.
        /// </summary>
        private IList<SubFamilia> _ocolSubFamilias;
        public IList<SubFamilia> ocolSubFamilias
        {
            get { return _ocolSubFamilias; }
            set { _ocolSubFamilias = value; }
        }

        public Familia(ISession oSession)
        {
            
        }
    }
}
