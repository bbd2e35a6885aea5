/*
 * Declares the dual about-box interface. Its only member, Mostrar, is forwarded to the COM object
 * under the same DispId that Mostrar carries in FlexAbout___v0.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Evtazo
{
    [ComImport, Guid("2B4992B7-AD28-44AE-88AC-84CC2C42D0DD"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _FlexAbout
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        void Mostrar();
    }
}
