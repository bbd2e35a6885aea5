/*
 * Forwards each of six incoming events (mouse move, change, click, key down, key up, key press)
 * from the PrinoTo.__TextoFecha interface to its matching public delegate field. When that field
 * is null, the event is ignored. Code in the same assembly creates the instance, assigns the
 * wanted delegates, and keeps an int cookie beside them.
 */
namespace PrinoTo
{
    /// <summary>
    /// With ClassInterfaceType.None, COM callers see only the implemented interface and no class
    /// interface. FHidden marks the type hidden in type library browsers.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __TextoFecha_SinkHelper : PrinoTo.__TextoFecha
    {
        public PrinoTo.__TextoFecha_MouseMoveEventHandler m_MouseMoveDelegate;
        public PrinoTo.__TextoFecha_ChangeEventHandler m_ChangeDelegate;
        public PrinoTo.__TextoFecha_ClickEventHandler m_ClickDelegate;
        public PrinoTo.__TextoFecha_KeyDownEventHandler m_KeyDownDelegate;
        public PrinoTo.__TextoFecha_KeyUpEventHandler m_KeyUpDelegate;
        public PrinoTo.__TextoFecha_KeyPressEventHandler m_KeyPressDelegate;
        public int m_dwCookie;
        /// <summary>
        /// The arguments are passed by ref into the delegate, so a handler's changes to a, b, c or
        /// d reach the caller.
        /// </summary>
        public void MouseMove(ref short a, ref short b, ref float c, ref float d)
        {
            if ((this.m_MouseMoveDelegate != null))
            {
                this.m_MouseMoveDelegate(ref a, ref b, ref c, ref d);
            }
        }
        public void Change()
        {
            if ((this.m_ChangeDelegate != null))
            {
                this.m_ChangeDelegate();
            }
        }
        public void Click()
        {
            if ((this.m_ClickDelegate != null))
            {
                this.m_ClickDelegate();
            }
        }
        public void KeyDown(ref short a, ref short b)
        {
            if ((this.m_KeyDownDelegate != null))
            {
                this.m_KeyDownDelegate(ref a, ref b);
            }
        }
        public void KeyUp(ref short a, ref short b)
        {
            if ((this.m_KeyUpDelegate != null))
            {
                this.m_KeyUpDelegate(ref a, ref b);
            }
        }
        public void KeyPress(ref short a)
        {
            if ((this.m_KeyPressDelegate != null))
            {
                this.m_KeyPressDelegate(ref a);
            }
        }
        /// <summary>
        /// The constructor starts with every delegate null and the cookie at zero, so all six
        /// methods do nothing until a delegate is assigned.
        /// </summary>
        internal __TextoFecha_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_MouseMoveDelegate = null;
            this.m_ChangeDelegate = null;
            this.m_ClickDelegate = null;
            this.m_KeyDownDelegate = null;
            this.m_KeyUpDelegate = null;
            this.m_KeyPressDelegate = null;
        }
    }
}
