/*
 * Forwards the six callbacks of the __BarraVerticalMultilinea interface to optional delegate
 * fields, so a caller can subscribe to each one separately. Each method checks its own delegate
 * and invokes it, passing ref arguments straight through, so any change a handler makes to button,
 * shift, x, y or index reaches the caller. With no delegate set, the call does nothing. The
 * constructor clears every delegate and sets the cookie to zero.
 */
using System.Runtime.InteropServices;

namespace PrinoTo
{
    /// <summary>
    /// ClassInterfaceType.None means COM clients see only the implemented interface and no
    /// generated class interface, and FHidden hides the type from type library browsers.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __BarraVerticalMultilinea_SinkHelper : __BarraVerticalMultilinea
    {
        public __BarraVerticalMultilinea_MouseDownEventHandler m_MouseDownDelegate;

        public __BarraVerticalMultilinea_MouseMoveEventHandler m_MouseMoveDelegate;

        public __BarraVerticalMultilinea_MouseUpEventHandler m_MouseUpDelegate;

        public __BarraVerticalMultilinea_ClickBarraEventHandler m_ClickBarraDelegate;

        public __BarraVerticalMultilinea_CerrarEventHandler m_CerrarDelegate;

        public __BarraVerticalMultilinea_AyudaEventHandler m_AyudaDelegate;

        public int m_dwCookie;

        public void MouseDown(ref short button, ref short shift, ref float x, ref float y)
        {
            // A null delegate means nobody subscribed, so the event is dropped instead of throwing
            // a NullReferenceException.
            if (m_MouseDownDelegate != null)
            {
                m_MouseDownDelegate(ref button, ref shift, ref x, ref y);
                return;
            }
        }

        public void MouseMove(ref short button, ref short shift, ref float x, ref float y)
        {
            if (m_MouseMoveDelegate != null)
            {
                m_MouseMoveDelegate(ref button, ref shift, ref x, ref y);
                return;
            }
        }

        public void MouseUp(ref short button, ref short shift, ref float x, ref float y)
        {
            if (m_MouseUpDelegate != null)
            {
                m_MouseUpDelegate(ref button, ref shift, ref x, ref y);
                return;
            }
        }

        public void ClickBarra(ref short index)
        {
            if (m_ClickBarraDelegate != null)
            {
                m_ClickBarraDelegate(ref index);
                return;
            }
        }

        public void Cerrar()
        {
            if (m_CerrarDelegate != null)
            {
                m_CerrarDelegate();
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

        internal __BarraVerticalMultilinea_SinkHelper()
        {
            m_dwCookie = 0;
            m_MouseDownDelegate = null;
            m_MouseMoveDelegate = null;
            m_MouseUpDelegate = null;
            m_ClickBarraDelegate = null;
            m_CerrarDelegate = null;
            m_AyudaDelegate = null;
        }
    }
}
