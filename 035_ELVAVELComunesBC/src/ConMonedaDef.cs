/*
 * ConMonedaDef is a FilaVirtual row that holds two strings, TipoComprobante and Moneda, through
 * plain properties. Its constructor takes a session and has an empty body.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;
using ELVAVEL.Comunes.Common.DTO;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.BC.Auxiliares;
using ELVAVEL.Comunes.Data.DA.Contabilidad;
using ELVAVEL.Contabilidad.Cuentas.BC;
using ELVAVEL.Configuracion.Parametros.BC;
using ELVAVEL.Comunes.Data.DA;

namespace ELVAVEL.Comunes.BC
{
    public class ConMonedaDef : FilaVirtual
    {
        private ISession moSession;

        #region "Atributos de clase"

        /// <summary>
        /// Both fields are null until set, and the setters accept any value without checks.
        /// </summary>
        private String _TipoComprobante;
        private String _Moneda;

        #endregion

        #region "Propiedades de clase"

        public  String TipoComprobante { get { return _TipoComprobante; } set { _TipoComprobante = value; } }
        public  String Moneda { get { return _Moneda; } set { _Moneda = value; } }

        #endregion
        
        public ConMonedaDef(ISession oSession)
        {
        }
    }
}
