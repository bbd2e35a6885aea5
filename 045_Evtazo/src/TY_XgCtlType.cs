/*
 * Numbered control kinds for the grid (none, text, combo and DDown), with values 0 to 3 in that
 * order.
 */
using System;
using System.Runtime.InteropServices;

namespace Evtazo
{
    [Guid("28E90098-B0BF-11D4-9168-0080AD888015")]
    public enum TY_XgCtlType
    {
        xg_CtlNone = 0,
        xg_CtlText = 1,
        xg_CtlCombo = 2,
        xg_CtlDDown = 3
    }
}
