/*
 * Sealed, COM-hidden implementation of __PlantillaImpresión whose only state is a public cookie
 * initialized to zero.
 */
using System.Runtime.InteropServices;

namespace PrinoTo
{
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __PlantillaImpresión_SinkHelper : __PlantillaImpresión
    {
        public int m_dwCookie;

        internal __PlantillaImpresión_SinkHelper()
        {
            m_dwCookie = 0;
        }
    }
}
