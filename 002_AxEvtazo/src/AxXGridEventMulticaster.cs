/*
 * Adapts callbacks from the Evtazo.__XGrid interface into calls on the AxXGrid passed to the
 * constructor. Each callback takes one of two paths. Callbacks with arguments wrap them in their
 * own __XGrid_ event object, pass it with the parent as sender to the matching RaiseOn method, and
 * copy its fields back into the ref parameters once that call returns. Callbacks without arguments
 * pass a new System.EventArgs instead. The parent reference is the only shared state, and the
 * mouse and key callbacks use grid-specific event types rather than the date control's ones.
 */
using System;

namespace AxEvtazo
{
	#region AxXGridEventMulticaster class


	/// <summary>
	/// Receives the grid control's events through the Evtazo.__XGrid interface and forwards each
	/// one to the owning AxXGrid. For ref parameters, any value a handler changes on the event
	/// object is copied back, so the control gets the changed value.
	/// </summary>
	public class AxXGridEventMulticaster : Evtazo.__XGrid
	{
        /// <summary>
        /// Assigned once in the constructor and dereferenced by every callback, so it must be
        /// non-null before the grid raises anything.
        /// </summary>
        private AxXGrid parent;

		public AxXGridEventMulticaster(AxXGrid parent)
		{
		    this.parent = parent;
		}

		
            
        
        
        /// <summary>
        /// All four values return to the caller after the raise, so a handler can rewrite value or
        /// change cancel. For example, if a handler turns value "abc" into "ABC", the caller
        /// receives "ABC".
        /// </summary>
        public virtual void CellValidate(ref int row, ref short col, ref string value, ref short cancel)
        {
            __XGrid_CellValidateEvent e = new __XGrid_CellValidateEvent(row, col, value, cancel);
            parent.RaiseOnCellValidate(parent, e);
            row = e.row;
            col = e.col;
            value = e.value;
            cancel = e.cancel;
        }
        

        
            
        
        
        /// <summary>
        /// Row, column and value go out and come back in that order; a handler's change to any of
        /// them reaches the caller only once RaiseOnUpdateEvent has returned.
        /// </summary>
        public virtual void Update(ref int row, ref short col, ref string value)
        {
            __XGrid_UpdateEvent e = new __XGrid_UpdateEvent(row, col, value);
            parent.RaiseOnUpdateEvent(parent, e);
            row = e.row;
            col = e.col;
            value = e.value;
        }
        

        
            
        
        
        /// <summary>
        /// Carries no row data; handlers get only the sender and an empty EventArgs.
        /// </summary>
        public virtual void RowChange()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnRowChange(parent, e);
        }
        

        
            
        
        
        /// <summary>
        /// Both fields are read back only after RaiseOnRequestEdit finishes, so if several handlers
        /// are attached, the caller sees the last values written to e.cancel and e.keyAscii.
        /// </summary>
        public virtual void RequestEdit(ref short cancel, ref short keyAscii)
        {
            __XGrid_RequestEditEvent e = new __XGrid_RequestEditEvent(cancel, keyAscii);
            parent.RaiseOnRequestEdit(parent, e);
            cancel = e.cancel;
            keyAscii = e.keyAscii;
        }
        

        
            
        
        
        /// <summary>
        /// The caller's row, column and value are passed in, and whatever a handler leaves in
        /// e.value is returned. For example, row 3, col 2 and value "" become "x" if a handler
        /// assigns "x".
        /// </summary>
        public virtual void Fetch(ref int row, ref short col, ref string value)
        {
            __XGrid_FetchEvent e = new __XGrid_FetchEvent(row, col, value);
            parent.RaiseOnFetch(parent, e);
            row = e.row;
            col = e.col;
            value = e.value;
        }
        

        
            
        
        
        /// <summary>
        /// Carries no data; nothing is written back.
        /// </summary>
        public virtual void ClickButton()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnClickButton(parent, e);
        }
        

        
            
        
        
        /// <summary>
        /// Both counts round-trip. If requestRows is 50 and curRows is 10, and a handler sets
        /// e.curRows to 50, the caller ends with 50 and 50.
        /// </summary>
        public virtual void CheckRows(ref int requestRows, ref int curRows)
        {
            __XGrid_CheckRowsEvent e = new __XGrid_CheckRowsEvent(requestRows, curRows);
            parent.RaiseOnCheckRows(parent, e);
            requestRows = e.requestRows;
            curRows = e.curRows;
        }
        

        
            
        
        
        public virtual void Append()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnAppend(parent, e);
        }
        

        
            
        
        
        /// <summary>
        /// Works like the date control's MouseUp, but uses __XGrid_MouseUpEvent. If the raise
        /// throws, the four ref values stay as they came in.
        /// </summary>
        public virtual void MouseUp(ref short button, ref short shift, ref float x, ref float y)
        {
            __XGrid_MouseUpEvent e = new __XGrid_MouseUpEvent(button, shift, x, y);
            parent.RaiseOnMouseUpEvent(parent, e);
            button = e.button;
            shift = e.shift;
            x = e.x;
            y = e.y;
        }
        

        
            
        
        
        /// <summary>
        /// Same round trip, routed to RaiseOnMouseMoveEvent.
        /// </summary>
        public virtual void MouseMove(ref short button, ref short shift, ref float x, ref float y)
        {
            __XGrid_MouseMoveEvent e = new __XGrid_MouseMoveEvent(button, shift, x, y);
            parent.RaiseOnMouseMoveEvent(parent, e);
            button = e.button;
            shift = e.shift;
            x = e.x;
            y = e.y;
        }
        

        
            
        
        
        /// <summary>
        /// Same round trip, routed to RaiseOnMouseDownEvent.
        /// </summary>
        public virtual void MouseDown(ref short button, ref short shift, ref float x, ref float y)
        {
            __XGrid_MouseDownEvent e = new __XGrid_MouseDownEvent(button, shift, x, y);
            parent.RaiseOnMouseDownEvent(parent, e);
            button = e.button;
            shift = e.shift;
            x = e.x;
            y = e.y;
        }
        

        
            
        
        
        public virtual void KeyUp(ref short keyCode, ref short shift)
        {
            __XGrid_KeyUpEvent e = new __XGrid_KeyUpEvent(keyCode, shift);
            parent.RaiseOnKeyUpEvent(parent, e);
            keyCode = e.keyCode;
            shift = e.shift;
        }
        

        
            
        
        
        /// <summary>
        /// A handler may replace e.keyAscii, and the new value is what the caller sees once this
        /// returns.
        /// </summary>
        public virtual void KeyPress(ref short keyAscii)
        {
            __XGrid_KeyPressEvent e = new __XGrid_KeyPressEvent(keyAscii);
            parent.RaiseOnKeyPressEvent(parent, e);
            keyAscii = e.keyAscii;
        }
        

        
            
        
        
        /// <summary>
        /// Key code and shift are both written back after RaiseOnKeyDownEvent returns.
        /// </summary>
        public virtual void KeyDown(ref short keyCode, ref short shift)
        {
            __XGrid_KeyDownEvent e = new __XGrid_KeyDownEvent(keyCode, shift);
            parent.RaiseOnKeyDownEvent(parent, e);
            keyCode = e.keyCode;
            shift = e.shift;
        }
        

        
            
        
        
        public virtual void DblClick()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnDblClick(parent, e);
        }
        

        
            
        
        
        /// <summary>
        /// Routed to RaiseOnClickEvent, while the double-click above goes to RaiseOnDblClick;
        /// neither copies anything back.
        /// </summary>
        public virtual void Click()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnClickEvent(parent, e);
        }
        

        
	} // class AxXGridEventMulticaster
	#endregion // AxXGridEventMulticaster class
}
