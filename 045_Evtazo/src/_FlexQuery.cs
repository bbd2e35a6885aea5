/*
 * Declares the dual query interface that FlexQueryClass implements. Muestra runs with an optional
 * parameter string, get_ValorColumna reads a column by short index, and the Options pair gets or
 * sets a VARIANT by string key. Its DispIds match those on FlexQueryClass and FlexQuery___v0, so
 * late-bound and early-bound calls reach the same members.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Evtazo
{
    [ComImport, Guid("EDAA970A-852C-45E6-A79E-651E80986614"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _FlexQuery
    {
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        string Muestra([In, MarshalAs(UnmanagedType.BStr), Optional] string strParametros);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [SpecialName]
        [DispId(1745027073)]
        string get_ValorColumna([In] short Index);

        [return: MarshalAs(UnmanagedType.Struct)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027083)]
        object get_Options([In, MarshalAs(UnmanagedType.BStr)] string IdOption);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027083)]
        void set_Options([In, MarshalAs(UnmanagedType.BStr)] string IdOption, [In, MarshalAs(UnmanagedType.Struct)] object p1);
    }
}
