/*
 * Holds the key code and shift state sent with a key-down event, as public fields that only the
 * constructor sets.
 */
namespace AxEvtazo {
    using Evtazo;


    /// <summary>
    ///Base class for event args.
    ///</summary>
    
    public  class __XDate_KeyDownEvent {
        
        public short keyCode;
        
        public short shift;
        
        public __XDate_KeyDownEvent( short keyCode,  short shift) {
    	    this.keyCode = keyCode;
    	    this.shift = shift;
        }
    }
}
