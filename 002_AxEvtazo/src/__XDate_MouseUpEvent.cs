/*
 * Carries the button, shift state and x and y position of a mouse-up event as public fields. The
 * constructor copies its four arguments one to one.
 */
namespace AxEvtazo {
    using Evtazo;


    /// <summary>
    ///Base class for event args.
    ///</summary>
    
    public  class __XDate_MouseUpEvent {
        
        public short button;
        
        public short shift;
        
        public float x;
        
        public float y;
        
        public __XDate_MouseUpEvent( short button,  short shift,  float x,  float y) {
    	    this.button = button;
    	    this.shift = shift;
    	    this.x = x;
    	    this.y = y;
        }
    }
}
