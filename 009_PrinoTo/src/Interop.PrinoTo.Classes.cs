/*
 * Declares managed wrappers for COM controls. Each class is marked ComImport, so constructing one
 * asks the COM runtime to create the coclass named by its Guid. Every extern InternalCall method
 * is forwarded to that native object and does not run as managed code. Each class implements the
 * three interfaces it lists, the last being its event interface, while ComSourceInterfaces names
 * the outgoing interface that raises events. The two enums carry Guids that tie them to their
 * type-library definitions.
 */
namespace PrinoTo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    /// <summary>
    /// ClassInterface value 0 is ClassInterfaceType.None, so no managed class interface is
    /// generated and callers reach the control through its listed interfaces. TypeLibType 32 is the
    /// FControl flag. The event source string uses the ComSourceInterfaces format, where names are
    /// separated by a null character and the list ends with two.
    /// </summary>
    [ComImport()]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("PrinoTo.__BarraArbol\0\0")]
    [Guid("8420BB1E-E94C-11D3-9775-0080C87B5514")]
    [TypeLibType(((short)(32)))]
    public class BarraArbolClass : _BarraArbol, BarraArbol, __BarraArbol_Event
    {
        /// <summary>
        /// SpecialName and the DispId shared with set_GrupoVisible make this method and the next
        /// the getter and setter of one indexed property. COM therefore sees a single GrupoVisible
        /// member keyed by a short Index, and the setter passes the new value last, as p1.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027076)]
        public virtual extern bool get_GrupoVisible([In()] short Index);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027076)]
        public virtual extern void set_GrupoVisible([In()] short Index, [In()] bool p1);

        /// <summary>
        /// Refresh has a different DispId in several classes, for example 1610809356 here and
        /// 1610809353 in BarraEstadoClass. Each declaration must keep the number from its own
        /// class's type library.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        public virtual extern void Refresh();
    }
    
    [ComImport()]
    [Guid("8420BAFA-E94C-11D3-9775-0080C87B5514")]
    [ComSourceInterfaces("PrinoTo.__BarraEstado\0\0")]
    [TypeLibType(((short)(32)))]
    [ClassInterface(((short)(0)))]
    public class BarraEstadoClass : _BarraEstado, BarraEstado, __BarraEstado_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern void Refresh();

        /// <summary>
        /// strMensaje is marshalled as a COM BSTR, and lngMin and lngMax are passed as 32-bit ints.
        /// Avanza and Fin are separate dispatch calls, and these declarations enforce no order
        /// between the three.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        public virtual extern void Inicio([In()] [MarshalAs(UnmanagedType.BStr)] string strMensaje, [In()] int lngMin, [In()] int lngMax);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern void Avanza();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        public virtual extern void Fin([In()] [MarshalAs(UnmanagedType.BStr)] string strMensaje);
    }
    
    [ComImport()]
    [Guid("8420BB07-E94C-11D3-9775-0080C87B5514")]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("PrinoTo.__BarraHerramientas\0\0")]
    [TypeLibType(((short)(32)))]
    public class BarraHerramientasClass : _BarraHerramientas, BarraHerramientas, __BarraHerramientas_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027076)]
        public virtual extern bool get_GrupoVisible([In()] short Index);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027076)]
        public virtual extern void set_GrupoVisible([In()] short Index, [In()] bool p1);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        public virtual extern void Refresh();
    }
    
    [ComImport()]
    [ComSourceInterfaces("PrinoTo.__BarraListados\0\0")]
    [Guid("8420BB1B-E94C-11D3-9775-0080C87B5514")]
    [TypeLibType(((short)(32)))]
    [ClassInterface(((short)(0)))]
    public class BarraListadosClass : _BarraListados, BarraListados, __BarraListados_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027076)]
        public virtual extern bool get_GrupoVisible([In()] short Index);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027076)]
        public virtual extern void set_GrupoVisible([In()] short Index, [In()] bool p1);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        public virtual extern void Refresh();
    }
    
    [ComImport()]
    [Guid("8420BB21-E94C-11D3-9775-0080C87B5514")]
    [TypeLibType(((short)(32)))]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("PrinoTo.__BarraVerticalMultilinea\0\0")]
    public class BarraVerticalMultilineaClass : _BarraVerticalMultilinea, BarraVerticalMultilinea, __BarraVerticalMultilinea_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027076)]
        public virtual extern bool get_GrupoVisible([In()] short Index);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName()]
        [DispId(1745027076)]
        public virtual extern void set_GrupoVisible([In()] short Index, [In()] bool p1);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        public virtual extern void Refresh();
    }
    
    [ComImport()]
    [TypeLibType(((short)(32)))]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("PrinoTo.__BotonExplorer\0\0")]
    [Guid("8420BB0D-E94C-11D3-9775-0080C87B5514")]
    public class BotonExplorerClass : _BotonExplorer, BotonExplorer, __BotonExplorer_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern void Refresh();
    }
    
    [ComImport()]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("PrinoTo.__BotonF8\0\0")]
    [Guid("8420BB0A-E94C-11D3-9775-0080C87B5514")]
    [TypeLibType(((short)(32)))]
    public class BotonF8Class : _BotonF8, BotonF8, __BotonF8_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        public virtual extern void Refresh();
    }
    
    [ComImport()]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("PrinoTo.__Calendario\0\0")]
    [TypeLibType(((short)(32)))]
    [Guid("8420BB16-E94C-11D3-9775-0080C87B5514")]
    public class CalendarioClass : _Calendario, Calendario, __Calendario_Event
    {
        /// <summary>
        /// By default a System.DateTime is marshalled as an OLE Automation DATE, so dteFecha
        /// reaches the control as that type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        public virtual extern void MarcarFeriado([In()] System.DateTime dteFecha, [In()] bool Estado);

        /// <summary>
        /// In COM methods, bool arguments and returns are marshalled as VARIANT_BOOL by default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        public virtual extern bool EsFeriadoActual();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern short SemanaActual();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        public virtual extern void MarcarFeriadoGrupo([In()] bool Estado);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        public virtual extern void Refresh();
    }
    
    [ComImport()]
    [TypeLibType(((short)(32)))]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("PrinoTo.__PlantillaImpresión\0\0")]
    [Guid("8420BB04-E94C-11D3-9775-0080C87B5514")]
    public class PlantillaImpresiónClass : _PlantillaImpresión, PlantillaImpresión, __PlantillaImpresión_Event
    {
        /// <summary>
        /// UnmanagedType.Struct on an object return converts a COM VARIANT into a managed object.
        /// Callers must cast or test the runtime type of what Inicializa, Limpia, GuardaValor and
        /// Valor return.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Inicializa();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Limpia();

        /// <summary>
        /// Both arguments are passed by reference, in and out, so the control may overwrite the
        /// caller's numCampo and strValor. Reread them after the call, and pass copies of any
        /// values that must stay unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GuardaValor([In()] [Out()] ref short numCampo, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string strValor);

        /// <summary>
        /// FormatoValor and Valor also take numCampo by reference, so even these reads can change
        /// the caller's field number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string FormatoValor([In()] [Out()] ref short numCampo);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string LineaSalida();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Valor([In()] [Out()] ref short numCampo);
    }
    
    /// <summary>
    /// Holds three values, 0 to 2. Because the Guid ties the enum to its type-library definition,
    /// the numbers must stay as listed; the same holds for TiposObjCalen.
    /// </summary>
    [Guid("8420BB17-E94C-11D3-9775-0080C87B5514")]
    public enum TiposSeleccion
    {
        
        elvavelUnDia = 0,
        
        elvavelUnaSemana = 1,
        
        elvavelVariosDias = 2,
    }
    
    [Guid("8420BB18-E94C-11D3-9775-0080C87B5514")]
    public enum TiposObjCalen
    {
        
        elvavelCalendario = 0,
        
        elvavelAno = 1,
        
        elvavelMes = 2,
    }
    
    /// <summary>
    /// TypeLibType 36 adds the FLicensed flag (4) to FControl (32). This makes TextoFechaClass the
    /// only class here marked as a licensed control.
    /// </summary>
    [ComImport()]
    [TypeLibType(((short)(36)))]
    [Guid("8420BB01-E94C-11D3-9775-0080C87B5514")]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("PrinoTo.__TextoFecha\0\0")]
    public class TextoFechaClass : _TextoFecha, TextoFecha, __TextoFecha_Event
    {
        /// <summary>
        /// Val_Fecha returns a short, not a bool like NumValido in TextoNuméricoClass.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        public virtual extern short Val_Fecha();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809366)]
        public virtual extern void Cls();

        /// <summary>
        /// Width and Height are single-precision floats passed by reference, so the control can
        /// read the caller's values and write new ones back into the same variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809367)]
        public virtual extern void Size([In()] [Out()] ref float Width, [In()] [Out()] ref float Height);
    }
    
    [ComImport()]
    [TypeLibType(((short)(32)))]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("PrinoTo.__TextoNumérico\0\0")]
    [Guid("8420BAFD-E94C-11D3-9775-0080C87B5514")]
    public class TextoNuméricoClass : _TextoNumérico, TextoNumérico, __TextoNumérico_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809371)]
        public virtual extern bool NumValido();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809376)]
        public virtual extern void Cls();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809377)]
        public virtual extern void Size([In()] [Out()] ref float Width, [In()] [Out()] ref float Height);

        /// <summary>
        /// FormatoBD, like FormatoAlineado, takes and returns strings marshalled as BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809381)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string FormatoBD([In()] [MarshalAs(UnmanagedType.BStr)] string strTexto);

        /// <summary>
        /// dValor is marshalled as a VARIANT, so any managed value that COM can place in a VARIANT,
        /// such as a double or decimal, can be passed here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809382)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string FormatoMiles([In()] [MarshalAs(UnmanagedType.Struct)] object dValor);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809383)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string FormatoAlineado([In()] [MarshalAs(UnmanagedType.BStr)] string sValor);
    }
}
