/*
 * Declares the COM contracts that let managed code drive a set of COM controls and receive their
 * events. The interfaces with one leading underscore are the controls' callable interfaces. Each
 * of their methods has no managed body: the runtime forwards the call to the COM object and
 * marshals strings, booleans and variants as the attributes say. The interfaces with two
 * underscores are dispatch-only event sources, where each DispId names one event. The delegate
 * types after each event interface copy its event signatures one for one, so managed handlers can
 * be attached. Nothing here holds state; every call crosses into the COM object.
 */
namespace PrinoTo
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;


    /// <summary>
    /// A ComImport interface with no InterfaceType attribute is treated by the runtime as dual.
    /// Managed calls therefore bind through the vtable, while the DispIds serve late-bound callers.
    /// </summary>
    [ComImport, Guid("8420BB1D-E94C-11D3-9775-0080C87B5514"), TypeLibType((short) 0x10d0)]
    public interface _BarraArbol
    {
        /// <summary>
        /// This is the getter half of an indexed property. It shares DispId 0x68030004 with the
        /// setter below, which is how COM pairs a get and a put accessor, and SpecialName marks
        /// both as accessors. Index is a 16-bit short, so values are limited to -32768 through
        /// 32767.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030004)]
        bool get_GrupoVisible([In] short Index);
        /// <summary>
        /// This is the setter half of the same indexed property: Index picks the entry and p1 is
        /// the new value. The bool crosses as a COM VARIANT_BOOL.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030004)]
        void set_GrupoVisible([In] short Index, [In] bool p1);
        /// <summary>
        /// InternalCall with MethodCodeType.Runtime means there is no managed body to step into;
        /// any failure surfaces from the COM call itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000c)]
        void Refresh();
    }

    /// <summary>
    /// This is the callable interface of a second control; it has no indexed property, only the
    /// four methods below.
    /// </summary>
    [Guid("8420BAF9-E94C-11D3-9775-0080C87B5514"), ComImport, TypeLibType((short) 0x10d0)]
    public interface _BarraEstado
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030009)]
        void Refresh();
        /// <summary>
        /// strMensaje is marshaled as a BSTR, and lngMin and lngMax cross as 32-bit ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000e)]
        void Inicio([In, MarshalAs(UnmanagedType.BStr)] string strMensaje, [In] int lngMin, [In] int lngMax);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000f)]
        void Avanza();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030010)]
        void Fin([In, MarshalAs(UnmanagedType.BStr)] string strMensaje);
    }

    /// <summary>
    /// This interface has the same get/set pair and Refresh shape as _BarraArbol. DispIds are
    /// scoped to each interface, so the shared 0x68030004 does not clash, and Refresh here has its
    /// own DispId.
    /// </summary>
    [Guid("8420BB06-E94C-11D3-9775-0080C87B5514"), ComImport, TypeLibType((short) 0x10d0)]
    public interface _BarraHerramientas
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030004)]
        bool get_GrupoVisible([In] short Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030004), SpecialName]
        void set_GrupoVisible([In] short Index, [In] bool p1);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030011)]
        void Refresh();
    }

    /// <summary>
    /// This interface has the same accessor pair and Refresh as _BarraArbol, under its own GUID.
    /// </summary>
    [TypeLibType((short) 0x10d0), ComImport, Guid("8420BB1A-E94C-11D3-9775-0080C87B5514")]
    public interface _BarraListados
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030004), SpecialName]
        bool get_GrupoVisible([In] short Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030004), SpecialName]
        void set_GrupoVisible([In] short Index, [In] bool p1);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000c)]
        void Refresh();
    }

    /// <summary>
    /// This interface again has the accessor pair plus Refresh, under a fourth GUID.
    /// </summary>
    [Guid("8420BB20-E94C-11D3-9775-0080C87B5514"), TypeLibType((short) 0x10d0), ComImport]
    public interface _BarraVerticalMultilinea
    {
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030004)]
        bool get_GrupoVisible([In] short Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030004), SpecialName]
        void set_GrupoVisible([In] short Index, [In] bool p1);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000c)]
        void Refresh();
    }

    /// <summary>
    /// This control exposes only Refresh.
    /// </summary>
    [Guid("8420BB0C-E94C-11D3-9775-0080C87B5514"), ComImport, TypeLibType((short) 0x10d0)]
    public interface _BotonExplorer
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030009)]
        void Refresh();
    }

    /// <summary>
    /// This control exposes only Refresh, at a different DispId from _BotonExplorer.
    /// </summary>
    [ComImport, Guid("8420BB09-E94C-11D3-9775-0080C87B5514"), TypeLibType((short) 0x10d0)]
    public interface _BotonF8
    {
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Refresh();
    }

    [Guid("8420BB15-E94C-11D3-9775-0080C87B5514"), ComImport, TypeLibType((short) 0x10d0)]
    public interface _Calendario
    {
        /// <summary>
        /// dteFecha crosses as a COM DATE value and Estado as a VARIANT_BOOL.
        /// </summary>
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MarcarFeriado([In] DateTime dteFecha, [In] bool Estado);
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool EsFeriadoActual();
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short SemanaActual();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000a)]
        void MarcarFeriadoGrupo([In] bool Estado);
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Refresh();
    }

    [TypeLibType((short) 0x10d0), ComImport, Guid("8420BB03-E94C-11D3-9775-0080C87B5514")]
    public interface _PlantillaImpresión
    {
        /// <summary>
        /// MarshalAs(UnmanagedType.Struct) on an object return means a VARIANT comes back and is
        /// converted to whatever managed type it holds. Callers must therefore test or cast the
        /// result rather than assume a type. Limpia and Valor below return the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030006)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Inicializa();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030007)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Limpia();
        /// <summary>
        /// Both arguments are ref, so the caller must pass variables. Any value the COM side writes
        /// into numCampo or strValor is copied back into them after the call, and the result is
        /// again a VARIANT.
        /// </summary>
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GuardaValor(ref short numCampo, [MarshalAs(UnmanagedType.BStr)] ref string strValor);
        /// <summary>
        /// numCampo is passed by reference, so the caller's variable may be changed by the call.
        /// The string result comes back as a BSTR.
        /// </summary>
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string FormatoValor(ref short numCampo);
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LineaSalida();
        /// <summary>
        /// Valor takes the same by-reference numCampo as FormatoValor and GuardaValor, but returns
        /// a VARIANT instead of a string.
        /// </summary>
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Valor(ref short numCampo);
    }

    [Guid("8420BB00-E94C-11D3-9775-0080C87B5514"), TypeLibType((short) 0x10d0), ComImport]
    public interface _TextoFecha
    {
        /// <summary>
        /// Val_Fecha returns a 16-bit short.
        /// </summary>
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short Val_Fecha();
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Cls();
        /// <summary>
        /// Width and Height are ref floats, so the control can both read and overwrite them. Pass
        /// variables whose values may be replaced.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030017)]
        void Size(ref float Width, ref float Height);
    }

    [TypeLibType((short) 0x10d0), ComImport, Guid("8420BAFC-E94C-11D3-9775-0080C87B5514")]
    public interface _TextoNumérico
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003001b)]
        bool NumValido();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030020)]
        void Cls();
        [DispId(0x60030021), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Size(ref float Width, ref float Height);
        /// <summary>
        /// Both the input and the result cross as BSTRs.
        /// </summary>
        [DispId(0x60030025), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string FormatoBD([MarshalAs(UnmanagedType.BStr), In] string strTexto);
        /// <summary>
        /// dValor is sent as a VARIANT, so any value convertible to one can be passed; a null
        /// reference crosses as an empty VARIANT.
        /// </summary>
        [DispId(0x60030026), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string FormatoMiles([MarshalAs(UnmanagedType.Struct), In] object dValor);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030027)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string FormatoAlineado([In, MarshalAs(UnmanagedType.BStr)] string sValor);
    }

    /// <summary>
    /// This is a dispatch-only event interface. InterfaceIsIDispatch means each member is reached
    /// through IDispatch::Invoke by its DispId. DispIds 1 to 6, not declaration order, therefore
    /// tie each method to its event.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType((short) 0x1090), Guid("8420BB1F-E94C-11D3-9775-0080C87B5514")]
    public interface __BarraArbol
    {
        /// <summary>
        /// PreserveSig keeps the signature exactly as declared, so no returned HRESULT is turned
        /// into an exception. Button, Shift, x and y are all by reference, so a change made while
        /// handling the event is written back to the arguments the control passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void MouseDown(ref short Button, ref short Shift, ref float x, ref float y);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        void MouseMove(ref short Button, ref short Shift, ref float x, ref float y);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MouseUp(ref short Button, ref short Shift, ref float x, ref float y);
        /// <summary>
        /// Index is by reference, so a handler can alter the value the control passed in.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        void ClickBarra(ref short Index);
        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Cerrar();
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Ayuda();
    }

    /// <summary>
    /// ComVisible(false) hides this delegate from COM; it exists for managed wiring only. Its empty
    /// parameter list matches __BarraArbol.Ayuda, DispId 6.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraArbol_AyudaEventHandler();

    /// <summary>
    /// This delegate matches __BarraArbol.Cerrar, DispId 5.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraArbol_CerrarEventHandler();

    /// <summary>
    /// The ref short Index mirrors ClickBarra, so a handler gets the same by-reference argument the
    /// event carries.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraArbol_ClickBarraEventHandler(ref short Index);

    /// <summary>
    /// This delegate and the next two match MouseDown, MouseMove and MouseUp (DispIds 1 to 3). All
    /// three use the same four by-reference parameters.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraArbol_MouseDownEventHandler(ref short Button, ref short Shift, ref float x, ref float y);

    [ComVisible(false)]
    public delegate void __BarraArbol_MouseMoveEventHandler(ref short Button, ref short Shift, ref float x, ref float y);

    [ComVisible(false)]
    public delegate void __BarraArbol_MouseUpEventHandler(ref short Button, ref short Shift, ref float x, ref float y);

    /// <summary>
    /// This event interface has three parameterless events, dispatched by DispIds 1 to 3.
    /// </summary>
    [ComImport, Guid("8420BAFB-E94C-11D3-9775-0080C87B5514"), TypeLibType((short) 0x1090), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __BarraEstado
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void Click();
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Resize();
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Show();
    }

    /// <summary>
    /// This delegate and the next two match Click, Resize and Show in order. __BarraEstado has
    /// exactly three events and three delegates.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraEstado_ClickEventHandler();

    [ComVisible(false)]
    public delegate void __BarraEstado_ResizeEventHandler();

    [ComVisible(false)]
    public delegate void __BarraEstado_ShowEventHandler();

    /// <summary>
    /// This is the largest event interface, with fifteen events under DispIds 1 to 15. Only the
    /// three mouse events carry arguments; the rest are parameterless notifications.
    /// </summary>
    [ComImport, Guid("8420BB08-E94C-11D3-9775-0080C87B5514"), TypeLibType((short) 0x1090), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __BarraHerramientas
    {
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MouseDown(ref short Button, ref short Shift, ref float x, ref float y);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        void MouseMove(ref short Button, ref short Shift, ref float x, ref float y);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MouseUp(ref short Button, ref short Shift, ref float x, ref float y);
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void LeeTablaDesdeCero();
        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Desplegar();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
        void Limpiar();
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Refrescar();
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Borrar();
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Grabar();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
        void Principio();
        [DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Anterior();
        [DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Siguiente();
        [DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Final();
        /// <summary>
        /// Cerrar alone carries an extra TypeLibFunc flag that the other members lack. Dispatch
        /// still binds it by DispId 14.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14), TypeLibFunc((short) 0x200)]
        void Cerrar();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(15)]
        void Ayuda();
    }

    /// <summary>
    /// One delegate is declared per __BarraHerramientas event, fifteen in all, ordered by name
    /// rather than DispId. This one matches Anterior, DispId 11.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_AnteriorEventHandler();

    /// <summary>
    /// This delegate matches Ayuda, DispId 15.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_AyudaEventHandler();

    /// <summary>
    /// This delegate matches Borrar, DispId 8.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_BorrarEventHandler();

    /// <summary>
    /// This delegate matches Cerrar, DispId 14.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_CerrarEventHandler();

    /// <summary>
    /// This delegate matches Desplegar, DispId 5.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_DesplegarEventHandler();

    /// <summary>
    /// This delegate matches Final, DispId 13.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_FinalEventHandler();

    /// <summary>
    /// This delegate matches Grabar, DispId 9.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_GrabarEventHandler();

    /// <summary>
    /// This delegate matches LeeTablaDesdeCero, DispId 4.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_LeeTablaDesdeCeroEventHandler();

    /// <summary>
    /// This delegate matches Limpiar, DispId 6.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_LimpiarEventHandler();

    /// <summary>
    /// This delegate and the next two keep the by-reference Button, Shift, x and y of events 1 to
    /// 3, so handler edits reach the raising control.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_MouseDownEventHandler(ref short Button, ref short Shift, ref float x, ref float y);

    [ComVisible(false)]
    public delegate void __BarraHerramientas_MouseMoveEventHandler(ref short Button, ref short Shift, ref float x, ref float y);

    [ComVisible(false)]
    public delegate void __BarraHerramientas_MouseUpEventHandler(ref short Button, ref short Shift, ref float x, ref float y);

    /// <summary>
    /// This delegate matches Principio, DispId 10.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_PrincipioEventHandler();

    /// <summary>
    /// This delegate matches Refrescar, DispId 7.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_RefrescarEventHandler();

    /// <summary>
    /// This delegate matches Siguiente, DispId 12, and completes the fifteen __BarraHerramientas
    /// delegates.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BarraHerramientas_SiguienteEventHandler();
}
