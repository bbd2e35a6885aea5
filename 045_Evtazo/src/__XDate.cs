/*
 * Delegate types that mirror the eight methods of the __XDate event interface one for one, with
 * the same In/Out ref parameters, so a handler's changes to those values are passed back.
 * ComVisible(false) keeps these delegates from being exposed to COM.
 */
using System.Runtime.InteropServices;

namespace Evtazo
{
    [ComVisible(false)]
    public delegate void __XDate_ClickEventHandler();

    [ComVisible(false)]
    public delegate void __XDate_DblClickEventHandler();

    /// <summary>
    /// KeyDown and KeyUp share one signature, and the three mouse delegates share another.
    /// </summary>
    [ComVisible(false)]
    public delegate void __XDate_KeyDownEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComVisible(false)]
    public delegate void __XDate_KeyPressEventHandler([In, Out] ref short KeyAscii);

    [ComVisible(false)]
    public delegate void __XDate_KeyUpEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComVisible(false)]
    public delegate void __XDate_MouseDownEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __XDate_MouseMoveEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __XDate_MouseUpEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
}
