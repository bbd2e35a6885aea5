/*
 * Declares the date control as a COM class whose three extern methods are forwarded to the COM
 * object. The class raises its events through the __XDate source interface.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Evtazo
{
    /// <summary>
    /// ComSourceInterfaces names the event interface as a string ending in two null characters, the
    /// terminator that attribute expects. ClassInterface None means no automatic class interface is
    /// generated, so members are reached only through the listed interfaces.
    /// </summary>
    [ComImport, Guid("DD3C01A7-DD21-4F00-9706-31693F9A193B"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("Evtazo.__XDate\0\0"), TypeLibType(TypeLibTypeFlags.FControl)]
    public class XDateClass : _XDate, XDate, __XDate_Event
    {
        /// <summary>
        /// Optional together with DefaultParameterValue(0f) gives Top and Left the same 0 defaults
        /// that _XDate declares.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        public virtual extern DateTime InputDate([In] DateTime IdxDate, [In] int hWnd, [In, Optional, DefaultParameterValue(0f)] float Top, [In, Optional, DefaultParameterValue(0f)] float Left);

        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string InputTextDate([In, MarshalAs(UnmanagedType.BStr)] string TextDate, [In] int hWnd, [In, Optional, DefaultParameterValue(0f)] float Top, [In, Optional, DefaultParameterValue(0f)] float Left);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern void ShowCalendar();
    }
}
