/*
 * Two sink classes take calls through the __TextoNumérico and __CerrarAyudaVert interfaces and
 * pass each one to the matching public delegate field. When that field is null, the call returns
 * without doing anything, so an event with no handler is dropped. Both constructors set every
 * delegate to null and m_dwCookie to 0.
 */
namespace PrinoTo
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// With ClassInterfaceType.None no class interface is generated for COM, so COM callers reach
    /// this object only through __TextoNumérico; FHidden hides the type from type-library browsers.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __TextoNumérico_SinkHelper : __TextoNumérico
    {
        public __TextoNumérico_MouseMoveEventHandler m_MouseMoveDelegate;

        public __TextoNumérico_ChangeEventHandler m_ChangeDelegate;

        public __TextoNumérico_ClickEventHandler m_ClickDelegate;

        public __TextoNumérico_KeyDownEventHandler m_KeyDownDelegate;

        public __TextoNumérico_KeyPressEventHandler m_KeyPressDelegate;

        public __TextoNumérico_KeyUpEventHandler m_KeyUpDelegate;

        public int m_dwCookie;

        public void MouseMove(ref short Índice, ref short Botón, ref float x, ref float y)
        {
            if ((m_MouseMoveDelegate != null))
            {
                // The four arguments are passed by reference, so any value the handler assigns is
                // seen by the caller after this call.
                m_MouseMoveDelegate(ref Índice, ref Botón, ref x, ref y);
                return;
            }
        }

        public void Change()
        {
            if ((m_ChangeDelegate != null))
            {
                m_ChangeDelegate();
                return;
            }
        }

        public void Click()
        {
            if ((m_ClickDelegate != null))
            {
                m_ClickDelegate();
                return;
            }
        }

        public void KeyDown(ref short KeyCode, ref short Shift)
        {
            if ((m_KeyDownDelegate != null))
            {
                m_KeyDownDelegate(ref KeyCode, ref Shift);
                return;
            }
        }

        public void KeyPress(ref short KeyAscii)
        {
            if ((m_KeyPressDelegate != null))
            {
                // Because KeyAscii is passed by ref, a handler that sets it to 0 hands 0 back to
                // the caller instead of the original key code.
                m_KeyPressDelegate(ref KeyAscii);
                return;
            }
        }

        public void KeyUp(ref short KeyCode, ref short Shift)
        {
            if ((m_KeyUpDelegate != null))
            {
                m_KeyUpDelegate(ref KeyCode, ref Shift);
                return;
            }
        }

        /// <summary>
        /// The constructor is internal, so only code in this assembly can create a sink; the fields
        /// start empty until that code fills them.
        /// </summary>
        internal __TextoNumérico_SinkHelper()
        {
            m_dwCookie = 0;
            m_MouseMoveDelegate = null;
            m_ChangeDelegate = null;
            m_ClickDelegate = null;
            m_KeyDownDelegate = null;
            m_KeyPressDelegate = null;
            m_KeyUpDelegate = null;
        }
    }

    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __CerrarAyudaVert_SinkHelper : __CerrarAyudaVert
    {
        public __CerrarAyudaVert_CerrarEventHandler m_CerrarDelegate;

        public __CerrarAyudaVert_AyudaEventHandler m_AyudaDelegate;

        public int m_dwCookie;

        public void Cerrar()
        {
            if ((m_CerrarDelegate != null))
            {
                m_CerrarDelegate();
                return;
            }
        }

        public void Ayuda()
        {
            if ((m_AyudaDelegate != null))
            {
                m_AyudaDelegate();
                return;
            }
        }

        internal __CerrarAyudaVert_SinkHelper()
        {
            m_dwCookie = 0;
            m_CerrarDelegate = null;
            m_AyudaDelegate = null;
        }
    }
}
