/*
 * Two sealed sink classes receive calls made through the __XDate and __XGrid interfaces and hand
 * each call to a matching public delegate field. Every interface method works the same way: if its
 * delegate field is non-null, it is invoked with the same arguments; otherwise the call returns
 * without doing anything. Arguments are passed by reference all the way through, so whatever a
 * handler writes into them is what the caller of the interface method sees afterward. Both classes
 * start with every delegate null and the int field m_dwCookie at 0, and can only be constructed
 * from within the same assembly.
 */
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace Evtazo
{
    /// <summary>
    /// ClassInterfaceType.None stops COM from generating a class interface, so only the implemented
    /// __XDate interface is exposed. FHidden marks the type as hidden in type library browsers.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __XDate_SinkHelper : __XDate
    {
        /// <summary>
        /// Each delegate field backs exactly one interface method of the same name, and a null
        /// field makes that event a silent no-op. Assigning a field replaces any earlier handler
        /// rather than adding to it.
        /// </summary>
        public __XDate_ClickEventHandler m_ClickDelegate;

        public __XDate_DblClickEventHandler m_DblClickDelegate;

        public __XDate_KeyDownEventHandler m_KeyDownDelegate;

        public __XDate_KeyPressEventHandler m_KeyPressDelegate;

        public __XDate_KeyUpEventHandler m_KeyUpDelegate;

        public __XDate_MouseDownEventHandler m_MouseDownDelegate;

        public __XDate_MouseMoveEventHandler m_MouseMoveDelegate;

        public __XDate_MouseUpEventHandler m_MouseUpDelegate;

        /// <summary>
        /// The constructor sets this to 0, and no method in this class reads or changes it, so its
        /// value is only what outside code stores in it.
        /// </summary>
        public int m_dwCookie;

        public void Click()
        {
            if (this.m_ClickDelegate != null)
            {
                this.m_ClickDelegate();
                return;
            }
        }

        public void DblClick()
        {
            if (this.m_DblClickDelegate != null)
            {
                this.m_DblClickDelegate();
                return;
            }
        }

        /// <summary>
        /// The ref parameters reach the handler as references, not copies: if a handler sets a to
        /// 7, the caller's variable holds 7 when KeyDown returns. With no handler, a and b come
        /// back unchanged.
        /// </summary>
        public void KeyDown(ref short a, ref short b)
        {
            if (this.m_KeyDownDelegate != null)
            {
                this.m_KeyDownDelegate(ref a, ref b);
                return;
            }
        }

        public void KeyPress(ref short a)
        {
            if (this.m_KeyPressDelegate != null)
            {
                this.m_KeyPressDelegate(ref a);
                return;
            }
        }

        public void KeyUp(ref short a, ref short b)
        {
            if (this.m_KeyUpDelegate != null)
            {
                this.m_KeyUpDelegate(ref a, ref b);
                return;
            }
        }

        /// <summary>
        /// Mouse events carry two short and two float values, all by reference, and follow the same
        /// forward-or-ignore shape as the key events.
        /// </summary>
        public void MouseDown(ref short a, ref short b, ref float c, ref float d)
        {
            if (this.m_MouseDownDelegate != null)
            {
                this.m_MouseDownDelegate(ref a, ref b, ref c, ref d);
                return;
            }
        }

        public void MouseMove(ref short a, ref short b, ref float c, ref float d)
        {
            if (this.m_MouseMoveDelegate != null)
            {
                this.m_MouseMoveDelegate(ref a, ref b, ref c, ref d);
                return;
            }
        }

        public void MouseUp(ref short a, ref short b, ref float c, ref float d)
        {
            if (this.m_MouseUpDelegate != null)
            {
                this.m_MouseUpDelegate(ref a, ref b, ref c, ref d);
                return;
            }
        }

        /// <summary>
        /// The constructor is internal, so only code in this assembly can create a helper. The
        /// explicit null and zero assignments match the field defaults and leave every event inert
        /// until a delegate is assigned.
        /// </summary>
        internal __XDate_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ClickDelegate = null;
            this.m_DblClickDelegate = null;
            this.m_KeyDownDelegate = null;
            this.m_KeyPressDelegate = null;
            this.m_KeyUpDelegate = null;
            this.m_MouseDownDelegate = null;
            this.m_MouseMoveDelegate = null;
            this.m_MouseUpDelegate = null;
        }
    }

    /// <summary>
    /// Uses the same attributes and dispatch pattern as the date helper, implementing __XGrid with
    /// the eight shared input events plus eight grid events.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __XGrid_SinkHelper : __XGrid
    {
        public __XGrid_ClickEventHandler m_ClickDelegate;

        public __XGrid_DblClickEventHandler m_DblClickDelegate;

        public __XGrid_KeyDownEventHandler m_KeyDownDelegate;

        public __XGrid_KeyPressEventHandler m_KeyPressDelegate;

        public __XGrid_KeyUpEventHandler m_KeyUpDelegate;

        public __XGrid_MouseDownEventHandler m_MouseDownDelegate;

        public __XGrid_MouseMoveEventHandler m_MouseMoveDelegate;

        public __XGrid_MouseUpEventHandler m_MouseUpDelegate;

        /// <summary>
        /// From here on, the fields serve the grid-only events: Append, CheckRows, ClickButton,
        /// Fetch, RequestEdit, RowChange, Update and CellValidate.
        /// </summary>
        public __XGrid_AppendEventHandler m_AppendDelegate;

        public __XGrid_CheckRowsEventHandler m_CheckRowsDelegate;

        public __XGrid_ClickButtonEventHandler m_ClickButtonDelegate;

        public __XGrid_FetchEventHandler m_FetchDelegate;

        public __XGrid_RequestEditEventHandler m_RequestEditDelegate;

        public __XGrid_RowChangeEventHandler m_RowChangeDelegate;

        public __XGrid_UpdateEventHandler m_UpdateDelegate;

        public __XGrid_CellValidateEventHandler m_CellValidateDelegate;

        /// <summary>
        /// Like the date helper's cookie, this starts at 0 and is not touched by this class's
        /// methods.
        /// </summary>
        public int m_dwCookie;

        public void Click()
        {
            if (this.m_ClickDelegate != null)
            {
                this.m_ClickDelegate();
                return;
            }
        }

        public void DblClick()
        {
            if (this.m_DblClickDelegate != null)
            {
                this.m_DblClickDelegate();
                return;
            }
        }

        public void KeyDown(ref short a, ref short b)
        {
            if (this.m_KeyDownDelegate != null)
            {
                this.m_KeyDownDelegate(ref a, ref b);
                return;
            }
        }

        public void KeyPress(ref short a)
        {
            if (this.m_KeyPressDelegate != null)
            {
                this.m_KeyPressDelegate(ref a);
                return;
            }
        }

        public void KeyUp(ref short a, ref short b)
        {
            if (this.m_KeyUpDelegate != null)
            {
                this.m_KeyUpDelegate(ref a, ref b);
                return;
            }
        }

        public void MouseDown(ref short a, ref short b, ref float c, ref float d)
        {
            if (this.m_MouseDownDelegate != null)
            {
                this.m_MouseDownDelegate(ref a, ref b, ref c, ref d);
                return;
            }
        }

        public void MouseMove(ref short a, ref short b, ref float c, ref float d)
        {
            if (this.m_MouseMoveDelegate != null)
            {
                this.m_MouseMoveDelegate(ref a, ref b, ref c, ref d);
                return;
            }
        }

        public void MouseUp(ref short a, ref short b, ref float c, ref float d)
        {
            if (this.m_MouseUpDelegate != null)
            {
                this.m_MouseUpDelegate(ref a, ref b, ref c, ref d);
                return;
            }
        }

        public void Append()
        {
            if (this.m_AppendDelegate != null)
            {
                this.m_AppendDelegate();
                return;
            }
        }

        /// <summary>
        /// Both int arguments go to the handler by reference, and a handler that leaves them alone
        /// returns them unchanged.
        /// </summary>
        public void CheckRows(ref int a, ref int b)
        {
            if (this.m_CheckRowsDelegate != null)
            {
                this.m_CheckRowsDelegate(ref a, ref b);
                return;
            }
        }

        public void ClickButton()
        {
            if (this.m_ClickButtonDelegate != null)
            {
                this.m_ClickButtonDelegate();
                return;
            }
        }

        /// <summary>
        /// Because c is a ref string, a handler can assign a new string and the caller receives
        /// that new reference: if c starts as "x" and the handler sets it to "y", the caller sees
        /// "y". Without a handler, all three values are returned as they were passed.
        /// </summary>
        public void Fetch(ref int a, ref short b, ref string c)
        {
            if (this.m_FetchDelegate != null)
            {
                this.m_FetchDelegate(ref a, ref b, ref c);
                return;
            }
        }

        public void RequestEdit(ref short a, ref short b)
        {
            if (this.m_RequestEditDelegate != null)
            {
                this.m_RequestEditDelegate(ref a, ref b);
                return;
            }
        }

        public void RowChange()
        {
            if (this.m_RowChangeDelegate != null)
            {
                this.m_RowChangeDelegate();
                return;
            }
        }

        /// <summary>
        /// Update takes the same arguments as Fetch (an int, a short and a string, all by
        /// reference), so a handler's writes propagate back to the caller in the same way.
        /// </summary>
        public void Update(ref int a, ref short b, ref string c)
        {
            if (this.m_UpdateDelegate != null)
            {
                this.m_UpdateDelegate(ref a, ref b, ref c);
                return;
            }
        }

        /// <summary>
        /// CellValidate adds a fourth ref short, d, after Fetch's three arguments. The handler may
        /// change any of the four, and the caller reads them after the call.
        /// </summary>
        public void CellValidate(ref int a, ref short b, ref string c, ref short d)
        {
            if (this.m_CellValidateDelegate != null)
            {
                this.m_CellValidateDelegate(ref a, ref b, ref c, ref d);
                return;
            }
        }

        /// <summary>
        /// Resets all sixteen delegate fields and the cookie, so a new grid helper ignores every
        /// event until its fields are assigned.
        /// </summary>
        internal __XGrid_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ClickDelegate = null;
            this.m_DblClickDelegate = null;
            this.m_KeyDownDelegate = null;
            this.m_KeyPressDelegate = null;
            this.m_KeyUpDelegate = null;
            this.m_MouseDownDelegate = null;
            this.m_MouseMoveDelegate = null;
            this.m_MouseUpDelegate = null;
            this.m_AppendDelegate = null;
            this.m_CheckRowsDelegate = null;
            this.m_ClickButtonDelegate = null;
            this.m_FetchDelegate = null;
            this.m_RequestEditDelegate = null;
            this.m_RowChangeDelegate = null;
            this.m_UpdateDelegate = null;
            this.m_CellValidateDelegate = null;
        }
    }
}
