namespace AxEvtazo {
    using Evtazo;


    /// <summary>
    ///Base class for event args.
    ///</summary>
    
    public  class __XDate_KeyPressEvent {
        
        /// <summary>
        /// The character code that the control reports, held as a short.
        /// </summary>
        public short keyAscii;
        
        public __XDate_KeyPressEvent(short keyAscii) {
    	    this.keyAscii = keyAscii;
        }
    }
}
