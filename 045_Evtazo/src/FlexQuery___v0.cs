/*
 * Declares a COM interface for a query component that takes an RDO connection, a query file name,
 * a title and a SELECT statement, and then runs Muestra with an optional parameter string and
 * returns a string. Column values are read by short index through get_ValorColumna or the Columna
 * indexer, and Options holds string-keyed VARIANT values. All members are InternalCall stubs
 * forwarded to the COM object.
 */
using RDO;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Evtazo
{
    [ComImport, Guid("C7FFB4AF-47AA-438C-96CB-FBE889159DE4"), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface FlexQuery___v0
    {
        /// <summary>
        /// This property has no getter, so a connection handed over cannot be read back through
        /// this interface. The connection is marshaled as a COM interface pointer.
        /// </summary>
        [DispId(1745027078)]
        rdoConnection Conexion
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: MarshalAs(UnmanagedType.Interface)]
            [param: In]
            [DispId(1745027078)]
            set;
        }

        [DispId(1745027077)]
        string ArchivoQuery
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027077)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027077)]
            set;
        }

        /// <summary>
        /// strParametros is marked Optional, so callers may leave it out. Both the argument and the
        /// result cross as BSTR.
        /// </summary>
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Muestra([In, MarshalAs(UnmanagedType.BStr), Optional] string strParametros);

        [DispId(1745027076)]
        string Titulo
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027076)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027076)]
            set;
        }

        [DispId(1745027075)]
        string SelectSQL
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027075)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027075)]
            set;
        }

        /// <summary>
        /// get_ValorColumna and the Columna indexer both take a short index but carry different
        /// DispIds, so they are separate members on the COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [SpecialName]
        [DispId(1745027073)]
        string get_ValorColumna([In] short Index);

        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(1745027083)]
        object get_Options([In, MarshalAs(UnmanagedType.BStr)] string IdOption);

        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027083)]
        void set_Options([In, MarshalAs(UnmanagedType.BStr)] string IdOption, [In, MarshalAs(UnmanagedType.Struct)] object p1);

        /// <summary>
        /// IndexerName makes this indexer appear to .NET as Columna, and it has a setter as well as
        /// a getter.
        /// </summary>
        [IndexerName("Columna")]
        [DispId(1745027074)]
        string this[[In] short Index]
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027074)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027074)]
            set;
        }
    }
}
