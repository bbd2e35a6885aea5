/*
 * Declares the creatable COM class for the query component. Its extern methods have no managed
 * bodies, and each call is forwarded to the COM object under the DispId it carries.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Evtazo
{
    [ComImport, Guid("9A94DC42-BD6E-4B73-9B9C-F91F6DE229BB"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class FlexQueryClass : _FlexQuery, FlexQuery
    {
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Muestra([In, MarshalAs(UnmanagedType.BStr), Optional] string strParametros);

        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [SpecialName]
        public virtual extern string get_ValorColumna([In] short Index);

        /// <summary>
        /// get_Options and set_Options share one DispId and together form a string-keyed property
        /// whose value travels as a VARIANT. They are written as SpecialName methods rather than as
        /// an indexer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [SpecialName]
        [DispId(1745027083)]
        public virtual extern object get_Options([In, MarshalAs(UnmanagedType.BStr)] string IdOption);

        [DispId(1745027083)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern void set_Options([In, MarshalAs(UnmanagedType.BStr)] string IdOption, [In, MarshalAs(UnmanagedType.Struct)] object p1);
    }
}
