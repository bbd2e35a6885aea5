#pragma warning disable 1591

namespace PrinoTo
{

    using System;
    using global::System.Runtime.CompilerServices;
    using global::System.Runtime.InteropServices;

    /// <summary>
    /// The GUID identifies this interface to COM and must equal the interface ID in the type
    /// library; if it differs, the runtime cannot match the interface and the events will not bind.
    /// InterfaceIsIDispatch with FDispatchable means callers reach members only through IDispatch.
    /// FNonExtensible means no members are added at run time, and FHidden keeps the interface out
    /// of object browsers.
    /// </summary>
    [ComImport()]
    [Guid("8420BB1C-E94C-11D3-9775-0080C87B5514")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface __BarraListados
    {
        
        /// <summary>
        /// PreserveSig with InternalCall and MethodCodeType.Runtime leaves the body to the
        /// runtime's COM interop layer, so no managed code runs for this declaration. DispId 1 is
        /// the number the dispatch call carries, and renumbering it breaks the mapping to the event
        /// raised. The four values are passed by reference with In and Out, so a change made while
        /// handling is returned to the raiser.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void MouseDown([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        /// <summary>
        /// DispId 2 takes the same four by-reference values as MouseDown: Button and Shift as
        /// 16-bit integers, x and y as single-precision floats.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void MouseMove([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void MouseUp([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        /// <summary>
        /// FUiDefault names ClickBarra as this interface's default member for tools that read the
        /// type library. Index is by reference, so a handler can replace it and the new number
        /// reaches the raiser.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4), TypeLibFunc(TypeLibFuncFlags.FUiDefault)]
        void ClickBarra([In, Out] ref short Index);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(5)]
        void Cerrar();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(6)]
        void Ayuda();
    }

    /// <summary>
    /// Each delegate below repeats the parameter list of one interface method, including the In and
    /// Out by-reference marks, so a method with this signature takes exactly the arguments the
    /// matching event carries. ComVisible(false) keeps the delegate types out of anything exported
    /// to COM.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraListados_MouseDownEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __BarraListados_MouseMoveEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __BarraListados_MouseUpEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    /// <summary>
    /// Index is by reference here too; when invoked from managed code, assigning to it changes the
    /// caller's variable.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraListados_ClickBarraEventHandler([In, Out] ref short Index);

    /// <summary>
    /// Cerrar and Ayuda take no arguments, so their handlers receive no data and hand nothing back
    /// to the raiser.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraListados_CerrarEventHandler();

    [ComVisible(false)]
    public delegate void __BarraListados_AyudaEventHandler();

    /// <summary>
    /// Same six events with the same DispIds 1 to 6 as __BarraListados, but under a different GUID.
    /// Because of that, the two cannot stand in for each other at the COM level even though their
    /// method lists match.
    /// </summary>
    [ComImport()]
    [Guid("8420BB22-E94C-11D3-9775-0080C87B5514")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface __BarraVerticalMultilinea
    {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void MouseDown([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void MouseMove([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void MouseUp([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        /// <summary>
        /// Unlike ClickBarra in __BarraListados, this declaration has no FUiDefault flag, so the
        /// interface names no default member.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4)]
        void ClickBarra([In, Out] ref short Index);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(5)]
        void Cerrar();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(6)]
        void Ayuda();
    }

    /// <summary>
    /// These six delegates mirror __BarraVerticalMultilinea one to one. They are distinct types
    /// from the __BarraListados delegates with identical signatures, so in C# a value of one cannot
    /// be assigned to a variable of the other without wrapping.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraVerticalMultilinea_MouseDownEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __BarraVerticalMultilinea_MouseMoveEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __BarraVerticalMultilinea_MouseUpEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __BarraVerticalMultilinea_ClickBarraEventHandler([In, Out] ref short Index);

    [ComVisible(false)]
    public delegate void __BarraVerticalMultilinea_CerrarEventHandler();

    [ComVisible(false)]
    public delegate void __BarraVerticalMultilinea_AyudaEventHandler();

    /// <summary>
    /// Seven events numbered 1 to 7: a click, three keyboard events and three mouse events. The
    /// mouse events sit at DispIds 5 to 7 here, while the bar interfaces use 1 to 3, so equal names
    /// do not imply equal DispIds across interfaces.
    /// </summary>
    [ComImport()]
    [Guid("8420BB0E-E94C-11D3-9775-0080C87B5514")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface __BotonExplorer
    {
        
        /// <summary>
        /// Click has no FUiDefault flag here, while Click in __BotonF8 carries one.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void Click();
        
        /// <summary>
        /// KeyCode and Shift are both by reference; if a handler overwrites either, for example
        /// setting KeyCode to 0, that value is what the raiser sees afterwards.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void KeyDown([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        
        /// <summary>
        /// KeyPress carries a single short named KeyAscii, by reference like the other key values.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void KeyPress([In, Out] ref short KeyAscii);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4)]
        void KeyUp([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(5)]
        void MouseDown([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(6)]
        void MouseMove([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(7)]
        void MouseUp([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
    }

    /// <summary>
    /// Delegates for __BotonExplorer, one per member and in DispId order, each with the parameter
    /// list of its interface method.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BotonExplorer_ClickEventHandler();

    [ComVisible(false)]
    public delegate void __BotonExplorer_KeyDownEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComVisible(false)]
    public delegate void __BotonExplorer_KeyPressEventHandler([In, Out] ref short KeyAscii);

    [ComVisible(false)]
    public delegate void __BotonExplorer_KeyUpEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComVisible(false)]
    public delegate void __BotonExplorer_MouseDownEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __BotonExplorer_MouseMoveEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __BotonExplorer_MouseUpEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    /// <summary>
    /// Same member list and DispIds as __BotonExplorer under its own GUID; the only other declared
    /// difference is the FUiDefault flag on Click.
    /// </summary>
    [ComImport()]
    [Guid("8420BB0B-E94C-11D3-9775-0080C87B5514")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface __BotonF8
    {
        
        /// <summary>
        /// FUiDefault names Click as the interface's default member for tools that read the type
        /// library.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1), TypeLibFunc(TypeLibFuncFlags.FUiDefault)]
        void Click();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void KeyDown([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void KeyPress([In, Out] ref short KeyAscii);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4)]
        void KeyUp([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(5)]
        void MouseDown([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(6)]
        void MouseMove([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(7)]
        void MouseUp([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
    }

    /// <summary>
    /// These mirror __BotonF8 member by member and are distinct types from the __BotonExplorer
    /// delegates despite equal signatures.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BotonF8_ClickEventHandler();

    [ComVisible(false)]
    public delegate void __BotonF8_KeyDownEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComVisible(false)]
    public delegate void __BotonF8_KeyPressEventHandler([In, Out] ref short KeyAscii);

    [ComVisible(false)]
    public delegate void __BotonF8_KeyUpEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComVisible(false)]
    public delegate void __BotonF8_MouseDownEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __BotonF8_MouseMoveEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    [ComVisible(false)]
    public delegate void __BotonF8_MouseUpEventHandler([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);

    /// <summary>
    /// Three argument-less events, with Aceptar, Cancelar and Ayuda numbered 1, 2 and 3. Calls
    /// arrive by DispId, so reordering these declarations changes nothing, but changing a number
    /// routes the call to a different member.
    /// </summary>
    [ComImport()]
    [Guid("8420BB14-E94C-11D3-9775-0080C87B5514")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface __BotonesHorizontal
    {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void Aceptar();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void Cancelar();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void Ayuda();
    }

    /// <summary>
    /// The delegates are declared Aceptar, Ayuda, Cancelar, unlike the interface's DispId order;
    /// the order of separate delegate types has no effect.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BotonesHorizontal_AceptarEventHandler();

    [ComVisible(false)]
    public delegate void __BotonesHorizontal_AyudaEventHandler();

    [ComVisible(false)]
    public delegate void __BotonesHorizontal_CancelarEventHandler();

    /// <summary>
    /// Same three events and DispIds as __BotonesHorizontal, distinguished only by GUID.
    /// </summary>
    [ComImport()]
    [Guid("8420BB11-E94C-11D3-9775-0080C87B5514")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface __BotonesVertical
    {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void Aceptar();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void Cancelar();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void Ayuda();
    }

    /// <summary>
    /// Delegates mirroring __BotonesVertical, again declared in an order that differs from the
    /// DispIds without effect.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BotonesVertical_AceptarEventHandler();

    [ComVisible(false)]
    public delegate void __BotonesVertical_AyudaEventHandler();

    [ComVisible(false)]
    public delegate void __BotonesVertical_CancelarEventHandler();

    /// <summary>
    /// Calendar events: two argument-less clicks and three change notifications, DispIds 1 to 5.
    /// The change events carry their day, month or year value as a string rather than a number.
    /// </summary>
    [ComImport()]
    [Guid("8420BB19-E94C-11D3-9775-0080C87B5514")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface __Calendario
    {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void Click();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void DblClick();
        
        /// <summary>
        /// MarshalAs BStr sends the string as a COM BSTR in both directions. With In and Out by
        /// reference, a new string assigned by a handler is marshaled back to the raiser as a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void CambioDia([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strDia);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4)]
        void CambioMes([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strMes);
        
        /// <summary>
        /// CambioAno follows the same by-reference BSTR rule as CambioDia and CambioMes, under
        /// DispId 5.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(5)]
        void CambioAno([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strAno);
    }

    /// <summary>
    /// The Click and DblClick delegates take no arguments, matching DispIds 1 and 2.
    /// </summary>
    [ComVisible(false)]
    public delegate void __Calendario_ClickEventHandler();

    [ComVisible(false)]
    public delegate void __Calendario_DblClickEventHandler();

    /// <summary>
    /// The delegate repeats the MarshalAs BStr mark so its signature matches the interface method
    /// exactly. When it is invoked from managed code the attribute plays no part, and the ref
    /// string simply aliases the caller's variable.
    /// </summary>
    [ComVisible(false)]
    public delegate void __Calendario_CambioDiaEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strDia);

    [ComVisible(false)]
    public delegate void __Calendario_CambioMesEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strMes);

    [ComVisible(false)]
    public delegate void __Calendario_CambioAnoEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string strAno);

    /// <summary>
    /// Two argument-less events: Cerrar with DispId 1 and Ayuda with DispId 2. The bar interfaces
    /// declare the same names at DispIds 5 and 6, so the numbers cannot be reused across these
    /// interfaces.
    /// </summary>
    [ComImport()]
    [Guid("8420BB2A-E94C-11D3-9775-0080C87B5514")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface __CerrarAyudaHor
    {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void Cerrar();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void Ayuda();
    }

    /// <summary>
    /// Last pair of delegates, matching __CerrarAyudaHor; the warning suppression set at the top is
    /// restored after the namespace closes.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CerrarAyudaHor_CerrarEventHandler();

    [ComVisible(false)]
    public delegate void __CerrarAyudaHor_AyudaEventHandler();
}

#pragma warning restore 1591
