/*
 * Receives status-bar events through the __BarraEstado interface and forwards each one to the
 * matching public delegate field. Callers subscribe by assigning m_ClickDelegate, m_ResizeDelegate
 * or m_ShowDelegate.
 */
namespace PrinoTo {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// FHidden keeps the type out of type-library browsers, and ClassInterfaceType.None generates
    /// no class interface, so COM callers reach it only through __BarraEstado.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __BarraEstado_SinkHelper : __BarraEstado {
        
        public __BarraEstado_ClickEventHandler m_ClickDelegate;
        
        public __BarraEstado_ResizeEventHandler m_ResizeDelegate;
        
        public __BarraEstado_ShowEventHandler m_ShowDelegate;
        
        public int m_dwCookie;
        
        public void Click() {
            // Without this null check, a Click with no handler would throw a
            // NullReferenceException; with it, the event is simply ignored.
            if ((this.m_ClickDelegate != null)) {
                this.m_ClickDelegate();
            }
        }
        
        public void Resize() {
            if ((this.m_ResizeDelegate != null)) {
                this.m_ResizeDelegate();
            }
        }
        
        public void Show() {
            if ((this.m_ShowDelegate != null)) {
                this.m_ShowDelegate();
            }
        }
        
        internal __BarraEstado_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_ClickDelegate = null;
            this.m_ResizeDelegate = null;
            this.m_ShowDelegate = null;
        }
    }
}
