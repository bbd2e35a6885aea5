/*
 * GenPagoCompras is a TablaVirtual table that carries ten values, each behind a property with no
 * validation: five strings, one bool and four ints. Its constructor takes a session and has an
 * empty body, so every value starts at its type default.
 */
using System;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.Data.DA;
using SYSADEX.Framework.Common;
using ELVAVEL.Comunes.Common.Auxiliares;
using ELVAVEL.Comunes.BC.Productos.DA;

namespace ELVAVEL.Comunes.BC
{
    public class GenPagoCompras : TablaVirtual
    {
        #region "Atributos de clase"

        private ISession moSession;

        /// <summary>
        /// The string fields start as null rather than empty, so readers must handle null.
        /// </summary>
        private String _Nombre;
        private String _Descripcion;
        private String _TipoDocto;
        private String _CtaPagoDeclarado;
        private String _CtaPagoReal;
        /// <summary>
        /// Vigente reads false until it is set.
        /// </summary>
        private bool _Vigente;
        /// <summary>
        /// The four int fields start at 0 and accept any int, including negatives. Because
        /// PorcentajeDR is an int, it holds whole numbers only.
        /// </summary>
        private int _nDias;
        private int _nCuotas;
        private int _PorcentajeDR;
        private int _nDiasPrimeraCuota;

        #endregion

        #region "Propiedades de clase"

        public String Nombre { get { return _Nombre; } set { _Nombre = value; } }
        public String Descripcion { get { return _Descripcion; } set { _Descripcion = value; } }
        public String TipoDocto { get { return _TipoDocto; } set { _TipoDocto = value; } }
        public String CtaPagoDeclarado { get { return _CtaPagoDeclarado; } set { _CtaPagoDeclarado = value; } }
        public String CtaPagoReal { get { return _CtaPagoReal; } set { _CtaPagoReal = value; } }
        public bool Vigente { get { return _Vigente; } set { _Vigente = value; } }
        public int nDias { get { return _nDias; } set { _nDias = value; } }
        public int nCuotas { get { return _nCuotas; } set { _nCuotas = value; } }
        public int PorcentajeDR { get { return _PorcentajeDR; } set { _PorcentajeDR = value; } }
        public int nDiasPrimeraCuota { get { return _nDiasPrimeraCuota; } set { _nDiasPrimeraCuota = value; } }
        #endregion

        public GenPagoCompras(ISession oSession)
        {
        }
    }
}
