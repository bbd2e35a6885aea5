/*
 * Declares the grid control as a COM class whose Clear, Refresh and RefreshRow are forwarded to
 * the COM object under the same DispIds as on _XGrid. Its events come from the __XGrid source
 * interface named in ComSourceInterfaces, and RefreshRow's row defaults to 0.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Evtazo
{
    [ComImport, Guid("28E90097-B0BF-11D4-9168-0080AD888015"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("Evtazo.__XGrid\0\0"), TypeLibType(TypeLibTypeFlags.FControl)]
    public class XGridClass : _XGrid, XGrid, __XGrid_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        public virtual extern void Clear();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        public virtual extern void Refresh();

        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RefreshRow([In, Optional, DefaultParameterValue(0)] int row);
    }
}
