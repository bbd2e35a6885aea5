/*
 * Connects .NET handlers for three events, Aceptar, Cancelar and Ayuda, to a COM object's
 * connection point. The constructor stores the object as an IConnectionPointContainer, and Init
 * runs lazily on the first add_ to find the connection point and create the helper list. Each add_
 * advises a new __BotonesHorizontal_SinkHelper holding just its delegate and records the cookie on
 * it. Each remove_ unadvises the first helper with an equal delegate of its kind. Removing the
 * last helper releases the connection point and resets both fields to null, so a later add_
 * initializes again. Every add_ and remove_ locks on the instance.
 */
namespace PrinoTo
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    /// <summary>
    /// Its add_ and remove_ pairs all share one connection point and one helper list.
    /// </summary>
    internal sealed class __BotonesHorizontal_EventProvider : __BotonesHorizontal_Event, IDisposable
    {
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one helper per active subscription. It is null until the first add_ and after the
        /// last remove_.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null here tells each add_ that Init must run first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up the connection point for the fixed interface identifier below and starts an
        /// empty helper list. It runs under the lock, and only while the connection point is null.
        /// </summary>
        private void Init()
        {
            IConnectionPoint point = null;
            Guid riid = new Guid(new byte[] { 
                20, 0xbb, 0x20, 0x84, 0x4c, 0xe9, 0xd3, 0x11, 0x97, 0x75, 0, 0x80, 200, 0x7b, 0x55, 20
             });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out point);
            this.m_ConnectionPoint = point;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Subscribes an Aceptar handler. Adding the same handler twice creates two helpers and two
        /// advises, which then need two removals.
        /// </summary>
        public void add_Aceptar(__BotonesHorizontal_AceptarEventHandler hAceptarDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __BotonesHorizontal_SinkHelper pUnkSink = new __BotonesHorizontal_SinkHelper();
                // Advise hooks the helper to the COM object and yields the cookie that
                // remove_Aceptar later passes to Unadvise. If Advise throws, nothing is added to
                // the list.
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                pUnkSink.m_dwCookie = num2;
                pUnkSink.m_AceptarDelegate = hAceptarDelegate;
                this.m_aEventSinkHelpers.Add(pUnkSink);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first helper whose Aceptar delegate equals the argument. Null or unknown
        /// handlers match nothing and change nothing.
        /// </summary>
        public void remove_Aceptar(__BotonesHorizontal_AceptarEventHandler hAceptarDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // The count taken before removal decides teardown. Example: with Aceptar and
                    // Ayuda helpers, removing Aceptar sees 2 and keeps the connection point, and
                    // removing Ayuda next sees 1 and releases it.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __BotonesHorizontal_SinkHelper helper = (__BotonesHorizontal_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_AceptarDelegate != null) && helper.m_AceptarDelegate.Equals(hAceptarDelegate))
                        {
                            // The loop breaks right after this, so the stale count is never used
                            // to index the shortened list.
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                // Releases the reference obtained in Init. The next add_ of any
                                // kind looks the connection point up again.
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Aceptar, but sets only the helper's Cancelar field.
        /// </summary>
        public void add_Cancelar(__BotonesHorizontal_CancelarEventHandler hCancelarDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __BotonesHorizontal_SinkHelper pUnkSink = new __BotonesHorizontal_SinkHelper();
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                pUnkSink.m_dwCookie = num2;
                pUnkSink.m_CancelarDelegate = hCancelarDelegate;
                this.m_aEventSinkHelpers.Add(pUnkSink);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Matches on the Cancelar field alone, so helpers for Aceptar or Ayuda are skipped even if
        /// they wrap the same method.
        /// </summary>
        public void remove_Cancelar(__BotonesHorizontal_CancelarEventHandler hCancelarDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __BotonesHorizontal_SinkHelper helper = (__BotonesHorizontal_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_CancelarDelegate != null) && helper.m_CancelarDelegate.Equals(hCancelarDelegate))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes an Ayuda handler through its own helper and cookie.
        /// </summary>
        public void add_Ayuda(__BotonesHorizontal_AyudaEventHandler hAyudaDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __BotonesHorizontal_SinkHelper pUnkSink = new __BotonesHorizontal_SinkHelper();
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                pUnkSink.m_dwCookie = num2;
                pUnkSink.m_AyudaDelegate = hAyudaDelegate;
                this.m_aEventSinkHelpers.Add(pUnkSink);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one Ayuda subscription, and tears down only if it was the last subscription of
        /// any kind.
        /// </summary>
        public void remove_Ayuda(__BotonesHorizontal_AyudaEventHandler hAyudaDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __BotonesHorizontal_SinkHelper helper = (__BotonesHorizontal_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_AyudaDelegate != null) && helper.m_AyudaDelegate.Equals(hAyudaDelegate))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Stores the container without any COM call. A non-container object makes the cast throw
        /// here, and a null one fails later inside Init.
        /// </summary>
        public __BotonesHorizontal_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }

        /// <summary>
        /// Only suppresses finalization. Advised helpers and the connection point stay as they are
        /// until the remove_ methods clear them.
        /// </summary>
        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }
    }
}
