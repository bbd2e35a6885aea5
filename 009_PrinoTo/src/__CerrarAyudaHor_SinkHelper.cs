/*
 * Relays the Cerrar and Ayuda events from the __CerrarAyudaHor interface to two optional public
 * delegates, calling nothing when a delegate is unset.
 */
namespace PrinoTo {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __CerrarAyudaHor_SinkHelper : __CerrarAyudaHor {
        
        public __CerrarAyudaHor_CerrarEventHandler m_CerrarDelegate;
        
        public __CerrarAyudaHor_AyudaEventHandler m_AyudaDelegate;
        
        public int m_dwCookie;
        
        public void Cerrar() {
            if ((this.m_CerrarDelegate != null)) {
                this.m_CerrarDelegate();
            }
        }
        
        public void Ayuda() {
            if ((this.m_AyudaDelegate != null)) {
                this.m_AyudaDelegate();
            }
        }
        
        /// <summary>
        /// The constructor is internal, so only this assembly can create these sinks, and each one
        /// starts with no handlers and a zero cookie.
        /// </summary>
        internal __CerrarAyudaHor_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_CerrarDelegate = null;
            this.m_AyudaDelegate = null;
        }
    }
}
