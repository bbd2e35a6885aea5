// The coclass and event interfaces that the interop types name: each coclass interface joins the control's
// default interface with its event interface; the event interfaces tie the source interface to its provider.
using System.Runtime.InteropServices;

namespace PrinoTo
{
    /// <summary>
    /// ComImport with CoClass lets C# code write new BarraArbol(), which the compiler turns into
    /// creating a BarraArbolClass. The Guid is the IID of this interface. Every coclass interface
    /// below follows the same pattern with its own default, event and class types.
    /// </summary>
    [ComImport, Guid("8420BB1D-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(BarraArbolClass))]
    public interface BarraArbol : _BarraArbol, __BarraArbol_Event { }
    [ComImport, Guid("8420BAF9-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(BarraEstadoClass))]
    public interface BarraEstado : _BarraEstado, __BarraEstado_Event { }
    [ComImport, Guid("8420BB06-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(BarraHerramientasClass))]
    public interface BarraHerramientas : _BarraHerramientas, __BarraHerramientas_Event { }
    [ComImport, Guid("8420BB1A-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(BarraListadosClass))]
    public interface BarraListados : _BarraListados, __BarraListados_Event { }
    [ComImport, Guid("8420BB20-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(BarraVerticalMultilineaClass))]
    public interface BarraVerticalMultilinea : _BarraVerticalMultilinea, __BarraVerticalMultilinea_Event { }
    [ComImport, Guid("8420BB0C-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(BotonExplorerClass))]
    public interface BotonExplorer : _BotonExplorer, __BotonExplorer_Event { }
    [ComImport, Guid("8420BB09-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(BotonF8Class))]
    public interface BotonF8 : _BotonF8, __BotonF8_Event { }
    [ComImport, Guid("8420BB15-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(CalendarioClass))]
    public interface Calendario : _Calendario, __Calendario_Event { }
    [ComImport, Guid("8420BB03-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(PlantillaImpresiónClass))]
    public interface PlantillaImpresión : _PlantillaImpresión, __PlantillaImpresión_Event { }
    [ComImport, Guid("8420BB00-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(TextoFechaClass))]
    public interface TextoFecha : _TextoFecha, __TextoFecha_Event { }
    [ComImport, Guid("8420BAFC-E94C-11D3-9775-0080C87B5514"), CoClass(typeof(TextoNuméricoClass))]
    public interface TextoNumérico : _TextoNumérico, __TextoNumérico_Event { }
    /// <summary>
    /// ComEventInterface tells the runtime that adding a handler through this interface goes to
    /// __BarraArbol_EventProvider. That provider is built over the object's connection point
    /// container and connects to the __BarraArbol source interface.
    /// </summary>
    [ComEventInterface(typeof(__BarraArbol), typeof(__BarraArbol_EventProvider))]
    public interface __BarraArbol_Event { }
    /// <summary>
    /// Unlike __BarraArbol_Event, this interface carries no ComEventInterface attribute, so it
    /// names no source interface or provider here. The same holds for the other event interfaces
    /// below that lack the attribute.
    /// </summary>
    public interface __BarraEstado_Event { }
    [ComEventInterface(typeof(__BarraHerramientas), typeof(__BarraHerramientas_EventProvider))]
    public interface __BarraHerramientas_Event { }
    public interface __BarraListados_Event { }
    public interface __BarraVerticalMultilinea_Event { }
    /// <summary>
    /// Its provider keeps one connection point and one sink helper list for all seven event kinds.
    /// It connects on the first add and releases the connection point on the last remove of any
    /// kind.
    /// </summary>
    [ComEventInterface(typeof(__BotonExplorer), typeof(__BotonExplorer_EventProvider))]
    public interface __BotonExplorer_Event { }
    [ComEventInterface(typeof(__BotonF8), typeof(__BotonF8_EventProvider))]
    public interface __BotonF8_Event { }
    [ComEventInterface(typeof(__BotonesHorizontal), typeof(__BotonesHorizontal_EventProvider))]
    public interface __BotonesHorizontal_Event { }
    /// <summary>
    /// The BotonesVertical provider serves Aceptar, Cancelar and Ayuda through one shared
    /// connection point, which it looks up only when the first handler is added.
    /// </summary>
    [ComEventInterface(typeof(__BotonesVertical), typeof(__BotonesVertical_EventProvider))]
    public interface __BotonesVertical_Event { }
    [ComEventInterface(typeof(__Calendario), typeof(__Calendario_EventProvider))]
    public interface __Calendario_Event { }
    [ComEventInterface(typeof(__CerrarAyudaVert), typeof(__CerrarAyudaVert_EventProvider))]
    public interface __CerrarAyudaVert_Event { }
    [ComEventInterface(typeof(__HorasMinutos), typeof(__HorasMinutos_EventProvider))]
    public interface __HorasMinutos_Event { }
    [ComEventInterface(typeof(__PlantillaImpresión), typeof(__PlantillaImpresión_EventProvider))]
    public interface __PlantillaImpresión_Event { }
    public interface __TextoFecha_Event { }
    public interface __TextoNumérico_Event { }
    /// <summary>
    /// InterfaceIsIDispatch makes calls on this interface go through IDispatch by dispatch ID
    /// rather than through a vtable, so member order does not affect binding.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __HorasMinutos { }
    /// <summary>
    /// Same dispatch-only binding. __PlantillaImpresión_Event names this interface as the source
    /// its provider connects to.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __PlantillaImpresión { }
}
