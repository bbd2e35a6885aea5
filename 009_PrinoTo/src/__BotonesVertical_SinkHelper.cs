/*
 * Routes the Aceptar, Cancelar and Ayuda callbacks of __BotonesVertical to matching delegate
 * fields. Each delegate is invoked only when set and is otherwise ignored. The constructor starts
 * every delegate as null and the cookie at zero.
 */
using System.Runtime.InteropServices;

namespace PrinoTo
{
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __BotonesVertical_SinkHelper : __BotonesVertical
    {
        public __BotonesVertical_AceptarEventHandler m_AceptarDelegate;

        public __BotonesVertical_CancelarEventHandler m_CancelarDelegate;

        public __BotonesVertical_AyudaEventHandler m_AyudaDelegate;

        /// <summary>
        /// Starts at zero and is never read by this class itself.
        /// </summary>
        public int m_dwCookie;

        public void Aceptar()
        {
            // An unassigned delegate turns the callback into a no-op instead of an exception.
            if (m_AceptarDelegate != null)
            {
                m_AceptarDelegate();
                return;
            }
        }

        public void Cancelar()
        {
            if (m_CancelarDelegate != null)
            {
                m_CancelarDelegate();
                return;
            }
        }

        public void Ayuda()
        {
            if (m_AyudaDelegate != null)
            {
                m_AyudaDelegate();
                return;
            }
        }

        internal __BotonesVertical_SinkHelper()
        {
            m_dwCookie = 0;
            m_AceptarDelegate = null;
            m_CancelarDelegate = null;
            m_AyudaDelegate = null;
        }
    }
}
