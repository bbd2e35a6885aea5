/*
 * Declares managed views of COM types so .NET code can call a column collection and receive grid
 * notifications. The collection is described twice. The dual interface _xgInfoCols gives the
 * DispIds and marshaling for Add, Remove and enumeration. xgInfoColsClass is a ComImport class
 * whose extern methods the runtime forwards to the COM object it creates from its CLSID. The
 * delegates and the __XGrid dispinterface describe the same sixteen notifications, with matching
 * parameters; the COM side calls __XGrid members by DispId through IDispatch. Nothing here holds
 * managed state, and every call crosses into the COM object.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace Evtazo
{

    /// <summary>
    /// Dual, dispatchable interface for the column collection. Clients may bind through the vtable
    /// slots, which follow member order, or through IDispatch using the DispIds. Both the order and
    /// the DispIds below must therefore stay as they are. Extending IEnumerable lets foreach run
    /// over the collection.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImport(), global::System.Runtime.InteropServices.Guid("28E90094-B0BF-11D4-9168-0080AD888015"), global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _xgInfoCols : IEnumerable
    {
        /// <summary>
        /// The key is optional and passed by reference as a BSTR, so a caller may omit it, and any
        /// value the callee writes back reaches the caller's variable. The new column comes back as
        /// a COM interface pointer exposed as xgInfoCol.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.InteropServices.DispId(0x60030001)]
        xgInfoCol Add([global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sKey);
        /// <summary>
        /// vntIndexKey is marshaled as a VARIANT, so one parameter can carry either a number or a
        /// string. Which forms are accepted is decided by the COM object, not by this declaration.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispId(0x60030002)]
        void Remove([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vntIndexKey);
        /// <summary>
        /// DispId -4 is the standard enumerator id (DISPID_NEWENUM), and flag 0x40 hides the member
        /// from browsers. The custom marshaler wraps the IEnumVARIANT returned by COM as an
        /// IEnumerator. The new modifier replaces IEnumerable.GetEnumerator so that foreach takes
        /// this marshaled path.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.TypeLibFunc(0x40), global::System.Runtime.InteropServices.DispId(-4)][return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Creating this class with new asks COM for an instance of the CLSID in the Guid attribute, so
    /// construction throws a COMException if that class is not registered. ClassInterfaceType.None
    /// means no extra class interface is produced; callers reach members through the implemented
    /// interfaces.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterface(ClassInterfaceType.None), global::System.Runtime.InteropServices.ComImport(), global::System.Runtime.InteropServices.Guid("28E90095-B0BF-11D4-9168-0080AD888015")]
    public class xgInfoColsClass : _xgInfoCols, xgInfoCols, IEnumerable
    {
        /// <summary>
        /// extern with InternalCall has no managed body; the runtime dispatches the call straight
        /// to the COM object. The signatures and DispIds here therefore mirror _xgInfoCols exactly.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)][return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        [global::System.Runtime.InteropServices.DispId(0x60030001)]
        public virtual extern xgInfoCol Add([global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sKey);
        /// <summary>
        /// As in the interface, the by-ref VARIANT lets the callee write a value back into the
        /// caller's variable.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispId(0x60030002)]
        public virtual extern void Remove([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vntIndexKey);
        /// <summary>
        /// Same enumerator mapping as the interface. Being public virtual extern, this one method
        /// serves both IEnumerable.GetEnumerator and _xgInfoCols.GetEnumerator with a single COM
        /// call.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.TypeLibFunc(0x40), global::System.Runtime.InteropServices.DispId(-4)][return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern IEnumerator GetEnumerator();
    }

    #region Delegates
    /// <summary>
    /// ComVisible(false) keeps these delegate types out of any type library exported from this
    /// assembly, so they serve only managed subscribers. Each handler shape mirrors the __XGrid
    /// method whose name appears in the delegate name.
    /// </summary>
    [ComVisible(false)]
    public delegate void __XGrid_ClickEventHandler();

    [ComVisible(false)]
    public delegate void __XGrid_DblClickEventHandler();

    /// <summary>
    /// KeyCode and Shift are 16-bit values passed by reference. A handler that assigns either one
    /// hands the new value back to the COM caller when it returns.
    /// </summary>
    [ComVisible(false)]
    public delegate void __XGrid_KeyDownEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComVisible(false)]
    public delegate void __XGrid_KeyPressEventHandler([In, Out] ref short KeyAscii);

    [ComVisible(false)]
    public delegate void __XGrid_KeyUpEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    /// <summary>
    /// Button and Shift are shorts, and x and y are single-precision floats, matching MouseDown on
    /// __XGrid. The move and up handlers below use the identical four-parameter shape.
    /// </summary>
    [ComVisible(false)]
    public delegate void __XGrid_MouseDownEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __XGrid_MouseMoveEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __XGrid_MouseUpEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __XGrid_AppendEventHandler();

    /// <summary>
    /// RequestRows and CurRows are 32-bit ints passed by reference. The handler sees both values
    /// the COM side passed in and may overwrite either one.
    /// </summary>
    [ComVisible(false)]
    public delegate void __XGrid_CheckRowsEventHandler([In, Out] ref int RequestRows, [In, Out] ref int CurRows);

    [ComVisible(false)]
    public delegate void __XGrid_ClickButtonEventHandler();

    /// <summary>
    /// row is a 32-bit int while col is a 16-bit short, so a column index above 32767 cannot be
    /// expressed. Value travels as a BSTR in both directions, so text a handler assigns to it goes
    /// back to the caller.
    /// </summary>
    [ComVisible(false)]
    public delegate void __XGrid_FetchEventHandler([In, Out] ref int row, [In, Out] ref short col, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Value);

    /// <summary>
    /// Cancel is a short, not a bool, so whatever integer the handler leaves in it is exactly what
    /// the COM caller reads back.
    /// </summary>
    [ComVisible(false)]
    public delegate void __XGrid_RequestEditEventHandler([In, Out] ref short Cancel, [In, Out] ref short KeyAscii);

    [ComVisible(false)]
    public delegate void __XGrid_RowChangeEventHandler();

    /// <summary>
    /// Same row, col and Value shape as the fetch handler, with the same ranges and write-back.
    /// </summary>
    [ComVisible(false)]
    public delegate void __XGrid_UpdateEventHandler([In, Out] ref int row, [In, Out] ref short col, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Value);

    /// <summary>
    /// Adds a by-ref Cancel short to the row, col and Value triple. All four values are written
    /// back to the caller when the handler returns.
    /// </summary>
    [ComVisible(false)]
    public delegate void __XGrid_CellValidateEventHandler([In, Out] ref int row, [In, Out] ref short col, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Value, [In, Out] ref short Cancel);
    #endregion

    /// <summary>
    /// InterfaceIsIDispatch makes this a pure dispinterface: the COM object calls its members
    /// through IDispatch::Invoke by DispId, not by vtable slot. The DispId on each method is what
    /// binds a call, so renaming a method changes nothing on the COM side. The ids run
    /// consecutively from 0x1 to 0x10, one per member.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImport()]
    [global::System.Runtime.InteropServices.Guid("28E9009A-B0BF-11D4-9168-0080AD888015")]
    [global::System.Runtime.InteropServices.InterfaceType(global::System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface __XGrid
    {
        /// <summary>
        /// PreserveSig stops the runtime from turning a failing HRESULT into an exception. With a
        /// void return there is no result to hand back, and the same holds for every member below.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x1)]
        void Click();

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x2)]
        void DblClick();

        /// <summary>
        /// The In, Out pair on each ref argument copies it into the callee and back out again. That
        /// round trip is how the caller sees any change to KeyCode or Shift.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x3)]
        void KeyDown([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short KeyCode, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Shift);

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x4)]
        void KeyPress([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short KeyAscii);

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x5)]
        void KeyUp([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short KeyCode, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Shift);

        /// <summary>
        /// MouseDown is DispId 0x6, MouseMove 0x7 and MouseUp 0x8. All three take identical Button,
        /// Shift, x and y arguments, so only the DispId tells them apart at the IDispatch level.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x6)]
        void MouseDown([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Button, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Shift, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref float x, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref float y);

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x7)]
        void MouseMove([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Button, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Shift, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref float x, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref float y);

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x8)]
        void MouseUp([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Button, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Shift, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref float x, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref float y);

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x9)]
        void Append();

        /// <summary>
        /// DispId 0xa is decimal 10. Both counts are passed by reference as 32-bit ints.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0xa)]
        void CheckRows([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int RequestRows, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int CurRows);

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0xb)]
        void ClickButton();

        /// <summary>
        /// DispId 0xc is decimal 12. BStr marshaling turns the managed string into a BSTR and back
        /// again; Update (0xf) and CellValidate (0x10) marshal Value the same way.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0xc)]
        void Fetch([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int row, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short col, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Value);

        /// <summary>
        /// Cancel comes before KeyAscii here. Dispatch arguments bind by position, so swapping the
        /// two shorts would hand each value to the wrong parameter.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0xd)]
        void RequestEdit([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Cancel, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short KeyAscii);

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0xe)]
        void RowChange();

        /// <summary>
        /// DispId 0xf is decimal 15. Its argument list matches Fetch exactly, so only the DispId
        /// separates the two calls.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0xf)]
        void Update([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int row, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short col, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Value);

        /// <summary>
        /// DispId 0x10 is decimal 16, the last of the sixteen members. Its four by-ref arguments
        /// match __XGrid_CellValidateEventHandler in both order and type.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall), global::System.Runtime.InteropServices.DispId(0x10)]
        void CellValidate([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int row, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short col, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Value, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short Cancel);
    }
}
