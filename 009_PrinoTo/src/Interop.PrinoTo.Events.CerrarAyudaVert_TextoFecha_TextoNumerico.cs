/*
 * Declares the managed side of three COM dispatch interfaces, with delegate types matching their
 * methods and a four-value enum. The interfaces only describe calls made through IDispatch, so
 * each method is reached by its DispId and not by where it is declared. Each delegate has the same
 * signature as one interface method, so a handler can be attached for that call. The three
 * interfaces and the enum each carry a fixed Guid.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace PrinoTo
{
    /// <summary>
    /// InterfaceIsIDispatch means only late-bound calls reach this interface. Adding, renaming or
    /// reordering members therefore changes nothing unless the DispIds match the COM side.
    /// </summary>
    [Guid("8420BB2D-E94C-11D3-9775-0080C87B5514"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface __CerrarAyudaVert
    {
        /// <summary>
        /// PreserveSig with a void return means no HRESULT is turned into an exception.
        /// InternalCall leaves the body to the runtime's COM layer.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Cerrar();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        void Ayuda();
    }

    /// <summary>
    /// ComVisible(false) keeps these handler types out of what COM sees. Their parameterless
    /// signatures mirror Ayuda and Cerrar.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CerrarAyudaVert_AyudaEventHandler();
    [ComVisible(false)]
    public delegate void __CerrarAyudaVert_CerrarEventHandler();
    /// <summary>
    /// Its six members carry the same names as __TextoNumérico's, but their DispIds differ, so
    /// members must not be copied between the two without checking the numbers.
    /// </summary>
    [Guid("8420BB02-E94C-11D3-9775-0080C87B5514"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface __TextoFecha
    {
        /// <summary>
        /// Every argument is passed by reference with In and Out, so a value a handler changes is
        /// marshaled back to the caller. The short arguments travel as 16-bit integers (I2).
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        void MouseMove([MarshalAs(UnmanagedType.I2), In, Out] ref short Button, [MarshalAs(UnmanagedType.I2), In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        /// <summary>
        /// TypeLibFunc value 0x200 is TypeLibFuncFlags.FUiDefault, marking Change as the default
        /// member for UI tools. The Change in __TextoNumérico has no such flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2), TypeLibFunc((short) 0x200)]
        void Change();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)]
        void Click();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        void KeyDown([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyCode, [MarshalAs(UnmanagedType.I2), In, Out] ref short Shift);
        /// <summary>
        /// Here KeyUp is DispId 5 and KeyPress is 6, the reverse of __TextoNumérico. A handler
        /// bound to the wrong number would receive the other event's arguments.
        /// </summary>
        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void KeyUp([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyCode, [In, Out, MarshalAs(UnmanagedType.I2)] ref short Shift);
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void KeyPress([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyAscii);
    }

    [ComVisible(false)]
    public delegate void __TextoFecha_ChangeEventHandler();
    [ComVisible(false)]
    public delegate void __TextoFecha_ClickEventHandler();
    /// <summary>
    /// Parameter order and marshaling must match the interface method exactly, including I2 on both
    /// shorts, or values read back after the handler returns will be wrong.
    /// </summary>
    [ComVisible(false)]
    public delegate void __TextoFecha_KeyDownEventHandler([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyCode, [In, Out, MarshalAs(UnmanagedType.I2)] ref short Shift);
    [ComVisible(false)]
    public delegate void __TextoFecha_KeyPressEventHandler([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyAscii);
    [ComVisible(false)]
    public delegate void __TextoFecha_KeyUpEventHandler([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyCode, [MarshalAs(UnmanagedType.I2), In, Out] ref short Shift);
    [ComVisible(false)]
    public delegate void __TextoFecha_MouseMoveEventHandler([In, Out, MarshalAs(UnmanagedType.I2)] ref short Button, [MarshalAs(UnmanagedType.I2), In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
    /// <summary>
    /// DispIds 1 to 4 match __TextoFecha, but 5 and 6 are swapped.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("8420BAFF-E94C-11D3-9775-0080C87B5514"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface __TextoNumérico
    {
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void MouseMove([In, Out, MarshalAs(UnmanagedType.I2)] ref short Button, [MarshalAs(UnmanagedType.I2), In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Change();
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Click();
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void KeyDown([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyCode, [MarshalAs(UnmanagedType.I2), In, Out] ref short Shift);
        /// <summary>
        /// KeyPress is DispId 5 here, not 6 as in __TextoFecha.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        void KeyPress([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyAscii);
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void KeyUp([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyCode, [In, Out, MarshalAs(UnmanagedType.I2)] ref short Shift);
    }

    [ComVisible(false)]
    public delegate void __TextoNumérico_ChangeEventHandler();
    [ComVisible(false)]
    public delegate void __TextoNumérico_ClickEventHandler();
    [ComVisible(false)]
    public delegate void __TextoNumérico_KeyDownEventHandler([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyCode, [MarshalAs(UnmanagedType.I2), In, Out] ref short Shift);
    [ComVisible(false)]
    public delegate void __TextoNumérico_KeyPressEventHandler([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyAscii);
    [ComVisible(false)]
    public delegate void __TextoNumérico_KeyUpEventHandler([MarshalAs(UnmanagedType.I2), In, Out] ref short KeyCode, [In, Out, MarshalAs(UnmanagedType.I2)] ref short Shift);
    [ComVisible(false)]
    public delegate void __TextoNumérico_MouseMoveEventHandler([In, Out, MarshalAs(UnmanagedType.I2)] ref short Button, [MarshalAs(UnmanagedType.I2), In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
    /// <summary>
    /// With no explicit values, the members number 0 to 3 in declaration order.
    /// </summary>
    [Guid("8420BAFE-E94C-11D3-9775-0080C87B5514")]
    public enum elvavelNumError
    {
        /// <summary>
        /// Value 0, which is also the default of an uninitialized field of this enum type.
        /// </summary>
        elvavelNumOK,
        elvavelNumErroneo,
        elvavelMenorQueMinimo,
        elvavelMayorQueMaximo
    }
}
