/*
 * ClasesDocto returns a fixed list of seven document-class labels, choosing either the "(v)" set
 * or the "(c)" set from the system name passed to getList.
 */
using System.Collections.Generic;
using SYSADEX.Framework.ICommon;
using SYSADEX.Framework.BC.Common;

namespace ELVAVEL.Comunes.BC
{
    public class ClasesDocto : bObjectBase
    {
        private string _sistema;

        public ClasesDocto(ISession oSession)
        {
            moSession = oSession;
        }

        public bool getList(string sistema, out IList<string> oList)
        {
            bool retorno = true;
            _sistema = sistema;
            oList = new List<string>();

            // The match is exact and case-sensitive, so only "Ventas" gives the "(v)" labels. Any
            // other value, including "ventas" or null, gives the "(c)" labels.
            if (sistema == "Ventas")
            {
                oList.Add("Pedido (v)");
                oList.Add("Despacho (v)");
                oList.Add("Factura (v)");
                oList.Add("Devolucion (v)");
                oList.Add("NCR (v)");
                oList.Add("NDB (v)");
                oList.Add("Boleta (v)");
            }
            else
            {
                oList.Add("Pedido (c)");
                oList.Add("Despacho (c)");
                oList.Add("Factura (c)");
                oList.Add("Devolucion (c)");
                oList.Add("NCR (c)");
                oList.Add("NDB (c)");
                oList.Add("Boleta (c)");
            }

            // The method always returns true, and the list always holds seven entries.
            return retorno;
        }
    }
}
