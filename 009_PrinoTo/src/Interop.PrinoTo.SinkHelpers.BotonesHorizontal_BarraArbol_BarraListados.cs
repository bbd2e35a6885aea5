/*
 * Adapts calls on three interfaces into delegate calls, one sealed class per interface. Each class
 * keeps one public delegate field per interface method, and each method runs its delegate only
 * when that field is set, so unset callbacks are silently ignored. Outside code assigns or
 * combines the fields; nothing here does. Mouse and index arguments go through by reference, so a
 * handler's changes reach the caller. Each class also carries an int cookie that starts at 0 and
 * is never read in these classes.
 */
using System.Runtime.InteropServices;

namespace PrinoTo
{
    /// <summary>
    /// FHidden hides the type in type library browsers, and ClassInterfaceType.None stops a class
    /// interface being generated, so COM clients see only the implemented interface.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __BotonesHorizontal_SinkHelper : __BotonesHorizontal
    {
        /// <summary>
        /// These fields are public and may hold combined delegates; invoking one runs every handler
        /// in its invocation list in order.
        /// </summary>
        public __BotonesHorizontal_AceptarEventHandler m_AceptarDelegate;
        public __BotonesHorizontal_CancelarEventHandler m_CancelarDelegate;
        public __BotonesHorizontal_AyudaEventHandler m_AyudaDelegate;
        /// <summary>
        /// Set to 0 by the constructor and otherwise left for outside code to read or write.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// The null check makes a call with no handler a no-op; invoking a null delegate would
        /// throw NullReferenceException instead.
        /// </summary>
        public void Aceptar()
        {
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

        /// <summary>
        /// The constructor is internal, so only code in this assembly can create the helper, and
        /// every callback starts unset.
        /// </summary>
        internal __BotonesHorizontal_SinkHelper()
        {
            m_dwCookie = 0;
            m_AceptarDelegate = null;
            m_CancelarDelegate = null;
            m_AyudaDelegate = null;
        }
    }

    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __BarraArbol_SinkHelper : __BarraArbol
    {
        public __BarraArbol_MouseDownEventHandler m_MouseDownDelegate;
        public __BarraArbol_MouseMoveEventHandler m_MouseMoveDelegate;
        public __BarraArbol_MouseUpEventHandler m_MouseUpDelegate;
        public __BarraArbol_ClickBarraEventHandler m_ClickBarraDelegate;
        public __BarraArbol_CerrarEventHandler m_CerrarDelegate;
        public __BarraArbol_AyudaEventHandler m_AyudaDelegate;
        public int m_dwCookie;

        /// <summary>
        /// Passing button, shift, x and y by ref lets the handler rewrite them: if it sets x to
        /// 5.0, the caller reads 5.0 after the call. With combined handlers, each one sees the
        /// value left by the one before.
        /// </summary>
        public void MouseDown(ref short button, ref short shift, ref float x, ref float y)
        {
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

        /// <summary>
        /// The index is also passed by ref, so a handler may change which index the caller ends up
        /// with.
        /// </summary>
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

        /// <summary>
        /// All six callbacks start null, so every method here does nothing until outside code
        /// assigns its field.
        /// </summary>
        internal __BarraArbol_SinkHelper()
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

    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __BarraListados_SinkHelper : __BarraListados
    {
        public __BarraListados_MouseDownEventHandler m_MouseDownDelegate;
        public __BarraListados_MouseMoveEventHandler m_MouseMoveDelegate;
        public __BarraListados_MouseUpEventHandler m_MouseUpDelegate;
        public __BarraListados_ClickBarraEventHandler m_ClickBarraDelegate;
        public __BarraListados_CerrarEventHandler m_CerrarDelegate;
        public __BarraListados_AyudaEventHandler m_AyudaDelegate;
        public int m_dwCookie;

        /// <summary>
        /// Forwards by ref just as the previous helper does, so the caller sees any change the
        /// handler makes to the four values.
        /// </summary>
        public void MouseDown(ref short button, ref short shift, ref float x, ref float y)
        {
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

        /// <summary>
        /// Does nothing when no handler is set, and the index then comes back unchanged.
        /// </summary>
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

        /// <summary>
        /// Cookie 0 and all six callbacks start unset.
        /// </summary>
        internal __BarraListados_SinkHelper()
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
