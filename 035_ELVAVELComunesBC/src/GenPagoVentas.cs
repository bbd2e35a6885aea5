/*
 * GenPagoVentas is a TablaVirtual table that carries fourteen values behind plain properties, none
 * of them validated: seven strings, two bools and five ints. Its constructor takes a session and
 * has an empty body, so every value starts at its type default until a caller assigns it.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Common.Auxiliares;
using ELVAVEL.Comunes.Data.DA.Pago_Ventas;

namespace ELVAVEL.Comunes.BC
{
    public class GenPagoVentas : TablaVirtual
    {
        #region "Atributos de clase"

        private ISession moSession;

        /// <summary>
        /// These string fields, along with Moneda and TipoPagoPos below, begin as null rather than
        /// empty.
        /// </summary>
        private String _Nombre;
        private String _Descripcion;
        private String _TipoDocto;
        private String _CtaPagoDeclarado;
        private String _CtaPagoReal;
        /// <summary>
        /// Vigente and VerifCredito both begin as false.
        /// </summary>
        private bool _Vigente;
        private bool _VerifCredito;
        /// <summary>
        /// The five int fields, counting DiaCuota, begin at 0 and take any int, negatives included.
        /// PorcentajeDR and DiaCuota therefore store whole numbers only.
        /// </summary>
        private int _nDias;
        private int _nCuotas;
        private int _PorcentajeDR;
        private int _nDiasPrimeraCuota;
        private int _DiaCuota;
        private String _Moneda;
        private String _TipoPagoPos;

        #endregion

        #region "Propiedades de clase"

        public String Nombre { get { return _Nombre; } set { _Nombre = value; } }
        public String Descripcion { get { return _Descripcion; } set { _Descripcion = value; } }
        public String TipoDocto { get { return _TipoDocto; } set { _TipoDocto = value; } }
        public String CtaPagoDeclarado { get { return _CtaPagoDeclarado; } set { _CtaPagoDeclarado = value; } }
        public String CtaPagoReal { get { return _CtaPagoReal; } set { _CtaPagoReal = value; } }
        public bool Vigente { get { return _Vigente; } set { _Vigente = value; } }
        public bool VerifCredito { get { return _VerifCredito; } set { _VerifCredito = value; } }
        public int nDias { get { return _nDias; } set { _nDias = value; } }
        public int nCuotas { get { return _nCuotas; } set { _nCuotas = value; } }
        public int PorcentajeDR { get { return _PorcentajeDR; } set { _PorcentajeDR = value; } }
        public int nDiasPrimeraCuota { get { return _nDiasPrimeraCuota; } set { _nDiasPrimeraCuota = value; } }
        public int DiaCuota { get { return _DiaCuota; } set { _DiaCuota = value; } }
        public String Moneda { get { return _Moneda; } set { _Moneda = value; } }
        public String TipoPagoPos { get { return _TipoPagoPos; } set { _TipoPagoPos = value; } }

        #endregion
        public GenPagoVentas(ISession oSession)
        {
        }
    }
}
