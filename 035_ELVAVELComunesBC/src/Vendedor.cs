/*
 * Extends ConceptoContableComercial with two more string values and a session reference. Callers
 * build it with the parameterless constructor and then call Init to attach the session, since no
 * other member shown assigns it.
 */
using System;
using SYSADEX.Framework;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.DAServices;
using SYSADEX.Framework.Common;
using SYSADEX.Framework.Validate.Attributes;

namespace ELVAVEL.Comunes.BC
{
	public class Vendedor: ELVAVEL.Comunes.BC.Auxiliares.ConceptoContableComercial
	{
        private ISession moSession;
        private string _CodigoComision;
        private string _UsuarioRaltaren;

        public string CodigoComision
        {
            get { return _CodigoComision; }
            set { _CodigoComision = value; }
        }
        public string UsuarioRaltaren
        {
            get { return _UsuarioRaltaren; }
            set { _UsuarioRaltaren = value; }
        }

        /// <summary>
        /// Keeps the given session as it is passed, including null.
        /// </summary>
        public void Init(ISession oSession)
        {
            try
            {
                moSession = oSession;
            }
            catch (Exception)
            {
            }
        }
        private void Dispose()
        {
        }
        public Vendedor() { }
	}
}
