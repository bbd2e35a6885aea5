/*
 * Declares a city type that extends ConceptoContableComercial. Its constructor accepts a session
 * but has an empty body, so only the base type's parameterless construction runs and the session
 * is not kept.
 */
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.DA;
using ELVAVEL.Comunes.Common.DTO;
using ELVAVEL.Comunes.Common.Helpers;
using ELVAVEL.Constantes;
using SYSADEX.Framework.BC.Common;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.ICommon.Metadata;
using SYSADEX.Framework.Common.Metadata;
using SYSADEX.Framework.Common.Metadata.Constraint;
using SYSADEX.Framework.ICommon.Metadata.Constraint;
using SYSADEX.Framework.Data.BC;
using SYSADEX.Framework.ICommon.Data.Debug;

namespace ELVAVEL.Comunes.BC {
    public class Ciudad : ConceptoContableComercial {
        SYSADEX.Framework.ICommon.ISession moSession;
        /// <summary>
        /// Constructor base
        /// </summary>
        /// <param name="oSession"></param>
        public Ciudad(SYSADEX.Framework.ICommon.ISession oSession) {

        }

    }
}
