/*
 * Receives calendar events through the __Calendario interface and relays each one to the matching
 * public delegate field, doing nothing when that field is null. The three date-change events pass
 * their string by reference, so handlers can read and replace it.
 */
namespace PrinoTo {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// FHidden hides the type in type-library browsers, and ClassInterfaceType.None means COM
    /// callers see only the __Calendario interface.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __Calendario_SinkHelper : __Calendario {
        
        public __Calendario_ClickEventHandler m_ClickDelegate;
        
        public __Calendario_DblClickEventHandler m_DblClickDelegate;
        
        public __Calendario_CambioDiaEventHandler m_CambioDiaDelegate;
        
        public __Calendario_CambioMesEventHandler m_CambioMesDelegate;
        
        public __Calendario_CambioAnoEventHandler m_CambioAnoDelegate;
        
        /// <summary>
        /// The constructor sets this to 0, and none of the methods in this class read it.
        /// </summary>
        public int m_dwCookie;
        
        public void Click() {
            if ((this.m_ClickDelegate != null)) {
                this.m_ClickDelegate();
            }
        }
        
        public void DblClick() {
            if ((this.m_DblClickDelegate != null)) {
                this.m_DblClickDelegate();
            }
        }
        
        /// <summary>
        /// Because valor is passed by ref into the delegate, a handler that assigns it changes the
        /// string the caller of CambioDia sees afterwards. With no handler, the string comes back
        /// unchanged.
        /// </summary>
        public void CambioDia(ref string valor) {
            if ((this.m_CambioDiaDelegate != null)) {
                this.m_CambioDiaDelegate(ref valor);
            }
        }
        
        /// <summary>
        /// Passes valor by ref in the same way as CambioDia, so the caller sees any value the
        /// handler assigns.
        /// </summary>
        public void CambioMes(ref string valor) {
            if ((this.m_CambioMesDelegate != null)) {
                this.m_CambioMesDelegate(ref valor);
            }
        }
        
        public void CambioAno(ref string valor) {
            if ((this.m_CambioAnoDelegate != null)) {
                this.m_CambioAnoDelegate(ref valor);
            }
        }
        
        internal __Calendario_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_ClickDelegate = null;
            this.m_DblClickDelegate = null;
            this.m_CambioDiaDelegate = null;
            this.m_CambioMesDelegate = null;
            this.m_CambioAnoDelegate = null;
        }
    }
}
