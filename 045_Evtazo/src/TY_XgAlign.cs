/*
 * Fixed alignment codes for the grid. The values are not consecutive, so each must keep its
 * number.
 */
using System;
using System.Runtime.InteropServices;

namespace Evtazo
{
    [Guid("28E90099-B0BF-11D4-9168-0080AD888015")]
    public enum TY_XgAlign
    {
        xg_AlignLeft = 1,
        xg_AlignCenter = 4,
        xg_AlignRight = 7,
        xg_AlignDefault = 9
    }
}
