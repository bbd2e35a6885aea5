/*
 * Wraps a COM event source as a connection point container, looks up one connection point by a
 * fixed interface ID, and keeps a list for sink helpers.
 */
namespace PrinoTo
{
    using System;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;

    internal sealed partial class __HorasMinutos_EventProvider : __HorasMinutos_Event, IDisposable
    {
        private IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            IConnectionPoint point = null;
            // The byte array forms the interface ID that FindConnectionPoint looks for in the
            // container.
            Guid gUID = new Guid(new byte[] { 
                0x27, 0xbb, 0x20, 0x84, 0x4c, 0xe9, 0xd3, 0x11, 0x97, 0x75, 0, 0x80, 200, 0x7b, 0x55, 20
             });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref gUID, out point);
            this.m_ConnectionPoint = (IConnectionPoint)point;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public __HorasMinutos_EventProvider(object RCWofEventSource)
        {
            // Init dereferences this field, so the constructor must run first; a non-container
            // object makes this cast throw.
            this.m_ConnectionPointContainer = (IConnectionPointContainer)RCWofEventSource;
        }

        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }
    }
}
