/*
 * Declares a COM interface through which managed code reads and writes an about-box object's
 * title, description, three short version parts and a version string, shows it with Mostrar, and
 * reads or writes named option values. Every member is an InternalCall stub, so the runtime
 * forwards each call to the COM object and no managed code runs.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Evtazo
{
    /// <summary>
    /// The Guid identifies this interface to COM, so it must stay as written, and the declaration
    /// order fixes each member's vtable slot, so members must not be reordered.
    /// </summary>
    [ComImport, Guid("2A8E3D0A-8AA8-4DBC-B085-E8885795413E"), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface FlexAbout___v0
    {
        /// <summary>
        /// The getter and setter share one DispId, so late-bound callers reach a single property,
        /// and the string crosses as a BSTR in both directions.
        /// </summary>
        [DispId(1073938432)]
        string ApTitulo
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(1073938432)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1073938432)]
            set;
        }

        [DispId(1073938433)]
        string ApDescripcion
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(1073938433)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1073938433)]
            set;
        }

        /// <summary>
        /// The version parts are 16-bit shorts, so only values from -32768 to 32767 can be passed.
        /// </summary>
        [DispId(1073938434)]
        short ApVerMayor
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1073938434)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1073938434)]
            [param: In]
            set;
        }

        [DispId(1073938435)]
        short ApVerMenor
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1073938435)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1073938435)]
            [param: In]
            set;
        }

        [DispId(1073938436)]
        short ApRevision
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1073938436)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1073938436)]
            [param: In]
            set;
        }

        [DispId(1073938437)]
        string SisNumVer
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(1073938437)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1073938437)]
            set;
        }

        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Mostrar();

        /// <summary>
        /// IndexerName exposes this indexer to .NET as Options. It is keyed by a string, and its
        /// value is marshaled as a VARIANT, so it can hold any type the COM side accepts.
        /// </summary>
        [IndexerName("Options")]
        [DispId(1745027073)]
        object this[[In, MarshalAs(UnmanagedType.BStr)] string IdOption]
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [DispId(1745027073)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            [DispId(1745027073)]
            set;
        }
    }
}
