/*
 * Receives the events of the __BotonF8 interface and forwards each one to a matching delegate
 * field, so managed handlers are attached by assigning those fields. Every event method checks its
 * field and does nothing while it is null. Otherwise it calls the delegate with the same arguments
 * by reference, letting a handler's changes flow back to the caller. Beyond the delegates, the
 * sink holds only a cookie.
 */
using System.Runtime.InteropServices;

namespace PrinoTo
{
    /// <summary>
    /// SinkHelper class that provides sink/event functionality for the __BotonF8 coclass.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
    public sealed class __BotonF8_SinkHelper : __BotonF8
    {
        /// <summary>
        /// Stays null until a handler is assigned; invoking a combined delegate calls all its
        /// handlers.
        /// </summary>
        public __BotonF8_ClickEventHandler m_ClickDelegate = null;

        public __BotonF8_KeyDownEventHandler m_KeyDownDelegate = null;

        public __BotonF8_KeyPressEventHandler m_KeyPressDelegate = null;

        public __BotonF8_KeyUpEventHandler m_KeyUpDelegate = null;

        public __BotonF8_MouseDownEventHandler m_MouseDownDelegate = null;

        public __BotonF8_MouseMoveEventHandler m_MouseMoveDelegate = null;

        public __BotonF8_MouseUpEventHandler m_MouseUpDelegate = null;

        /// <summary>
        /// Initialized to 0; this class never reads or writes it again.
        /// </summary>
        public int m_dwCookie = 0;

        /// <summary>
        /// Only code inside this assembly can construct the sink.
        /// </summary>
        internal __BotonF8_SinkHelper()
        {
        }

        public void Click()
        {
            if (this.m_ClickDelegate != null)
            {
                this.m_ClickDelegate();
            }
        }

        public void KeyDown(ref short a, ref short b)
        {
            if (this.m_KeyDownDelegate != null)
            {
                this.m_KeyDownDelegate(ref a, ref b);
            }
        }

        public void KeyPress(ref short a)
        {
            if (this.m_KeyPressDelegate != null)
            {
                // a is passed by reference, so a handler may replace the value the caller sees.
                this.m_KeyPressDelegate(ref a);
            }
        }

        public void KeyUp(ref short a, ref short b)
        {
            if (this.m_KeyUpDelegate != null)
            {
                this.m_KeyUpDelegate(ref a, ref b);
            }
        }

        public void MouseDown(ref short a, ref short b, ref float c, ref float d)
        {
            if (this.m_MouseDownDelegate != null)
            {
                // Forwards the two short and two float values unchanged, in the order received.
                this.m_MouseDownDelegate(ref a, ref b, ref c, ref d);
            }
        }

        public void MouseMove(ref short a, ref short b, ref float c, ref float d)
        {
            if (this.m_MouseMoveDelegate != null)
            {
                this.m_MouseMoveDelegate(ref a, ref b, ref c, ref d);
            }
        }

        public void MouseUp(ref short a, ref short b, ref float c, ref float d)
        {
            if (this.m_MouseUpDelegate != null)
            {
                this.m_MouseUpDelegate(ref a, ref b, ref c, ref d);
            }
        }
    }
}
