/*
 * Turns callbacks that arrive through the Evtazo.__XDate interface into calls on the AxXDate
 * passed to the constructor. Each callback packs its arguments into a matching __XDate_ event
 * object, or a new System.EventArgs when there are none. It then hands that object, with the
 * parent as sender, to one of the parent's RaiseOn methods, and writes fields back only after that
 * call returns. The parent reference is the only state.
 */
using System;

namespace AxEvtazo
{
	#region AxXDateEventMulticaster class


	/// <summary>
	/// Forwards the date control's events from the Evtazo.__XDate interface to the owning
	/// AxXDate. After each handler runs, ref values are copied back from the event object so the
	/// control receives any change.
	/// </summary>
	public class AxXDateEventMulticaster : Evtazo.__XDate
	{
        /// <summary>
        /// Set once in the constructor and read by every callback; it must be non-null before the
        /// first event arrives, because no method checks it.
        /// </summary>
        private AxXDate parent;

		public AxXDateEventMulticaster(AxXDate parent)
		{
		    this.parent = parent;
		}

		
            
        
        
        /// <summary>
        /// The copy-back runs after the raise, so if a handler changes e.x from 12.5 to 0, the
        /// caller's x becomes 0. If the raise throws, all four ref values keep what they had on
        /// entry.
        /// </summary>
        public virtual void MouseUp(ref short button, ref short shift, ref float x, ref float y)
        {
            __XDate_MouseUpEvent e = new __XDate_MouseUpEvent(button, shift, x, y);
            parent.RaiseOnMouseUpEvent(parent, e);
            button = e.button;
            shift = e.shift;
            x = e.x;
            y = e.y;
        }
        

        
            
        
        
        /// <summary>
        /// Same round trip as MouseUp, but with the move event type and RaiseOnMouseMoveEvent.
        /// </summary>
        public virtual void MouseMove(ref short button, ref short shift, ref float x, ref float y)
        {
            __XDate_MouseMoveEvent e = new __XDate_MouseMoveEvent(button, shift, x, y);
            parent.RaiseOnMouseMoveEvent(parent, e);
            button = e.button;
            shift = e.shift;
            x = e.x;
            y = e.y;
        }
        

        
            
        
        
        public virtual void MouseDown(ref short button, ref short shift, ref float x, ref float y)
        {
            __XDate_MouseDownEvent e = new __XDate_MouseDownEvent(button, shift, x, y);
            parent.RaiseOnMouseDownEvent(parent, e);
            button = e.button;
            shift = e.shift;
            x = e.x;
            y = e.y;
        }
        

        
            
        
        
        /// <summary>
        /// Both key code and shift state are written back, so a handler may replace either before
        /// the control continues.
        /// </summary>
        public virtual void KeyUp(ref short keyCode, ref short shift)
        {
            __XDate_KeyUpEvent e = new __XDate_KeyUpEvent(keyCode, shift);
            parent.RaiseOnKeyUpEvent(parent, e);
            keyCode = e.keyCode;
            shift = e.shift;
        }
        

        
            
        
        
        /// <summary>
        /// If a handler sets e.keyAscii from 97 to 65, the caller's keyAscii becomes 65; if no
        /// handler touches it, 97 is written back unchanged.
        /// </summary>
        public virtual void KeyPress(ref short keyAscii)
        {
            __XDate_KeyPressEvent e = new __XDate_KeyPressEvent(keyAscii);
            parent.RaiseOnKeyPressEvent(parent, e);
            keyAscii = e.keyAscii;
        }
        

        
            
        
        
        public virtual void KeyDown(ref short keyCode, ref short shift)
        {
            __XDate_KeyDownEvent e = new __XDate_KeyDownEvent(keyCode, shift);
            parent.RaiseOnKeyDownEvent(parent, e);
            keyCode = e.keyCode;
            shift = e.shift;
        }
        

        
            
        
        
        /// <summary>
        /// There is no parameter to return, so the empty EventArgs carries no data and nothing is
        /// copied back.
        /// </summary>
        public virtual void DblClick()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnDblClick(parent, e);
        }
        

        
            
        
        
        public virtual void Click()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnClickEvent(parent, e);
        }
        

        
	} // class AxXDateEventMulticaster
	#endregion // AxXDateEventMulticaster class
}
