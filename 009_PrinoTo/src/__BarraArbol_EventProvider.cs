/*
 * Connects .NET event handlers to a COM object's outgoing events. The constructor keeps the object
 * as an IConnectionPointContainer, and the first add_ call runs Init, which looks up one
 * connection point and starts a list of sink helpers. Each add_ method wraps its delegate in a new
 * __BarraArbol_SinkHelper, advises the connection point with it and stores the returned cookie on
 * that helper, so every subscription is a separate COM advise. Each remove_ method unadvises the
 * first helper holding an equal delegate of its kind. When it removes the last helper, it releases
 * the connection point and nulls both fields, so the next add_ starts over through Init. All add_
 * and remove_ calls lock on the instance, so the list, the cookies and the connection point change
 * together.
 */
namespace PrinoTo
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    /// <summary>
    /// Provides add_ and remove_ methods for six delegate kinds: MouseDown, MouseMove, MouseUp,
    /// ClickBarra, Cerrar and Ayuda. All of them share one connection point and one helper list.
    /// </summary>
    internal sealed class __BarraArbol_EventProvider : __BarraArbol_Event, IDisposable
    {
        /// <summary>
        /// The COM object whose connection point Init looks up on first use.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one __BarraArbol_SinkHelper per active subscription, in the order they were added.
        /// It is null before the first add_ and again after the last remove_, which is why every
        /// remove_ checks it for null before looping.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means either never initialized or fully torn down. The add_ methods test this
        /// field, not the list, to decide whether Init must run.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Asks the container for the connection point matching the fixed interface identifier
        /// below, then starts an empty helper list. It is only called under the instance lock, and
        /// only while the connection point is null.
        /// </summary>
        private void Init()
        {
            IConnectionPoint point = null;
            Guid riid = new Guid(new byte[] { 
                0x1f, 0xbb, 0x20, 0x84, 0x4c, 0xe9, 0xd3, 0x11, 0x97, 0x75, 0, 0x80, 200, 0x7b, 0x55, 20
             });
            // If the container has no connection point for that identifier, the failing HRESULT
            // surfaces as an exception through the interop layer. The exception propagates out of
            // the calling add_, whose finally still releases the lock.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out point);
            this.m_ConnectionPoint = point;
            // A fresh list is made each time. Init only runs when the connection point is null,
            // and after a full teardown the old list is already null too.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Subscribes one MouseDown handler. Every call adds a separate helper and advise, even for
        /// a delegate already added, so adding the same handler twice needs two remove_MouseDown
        /// calls.
        /// </summary>
        public void add_MouseDown(__BarraArbol_MouseDownEventHandler hMouseDownDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    // Runs on the first subscription, and again after the last remove_ released
                    // the connection point.
                    this.Init();
                }
                __BarraArbol_SinkHelper pUnkSink = new __BarraArbol_SinkHelper();
                // Advise registers the helper as a sink on the COM object and returns the cookie
                // that Unadvise needs later. If Advise throws, the helper never reaches the list,
                // and the finally still releases the lock.
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                pUnkSink.m_dwCookie = num2;
                // Only this delegate field is set, so this helper forwards MouseDown and leaves
                // its other delegate fields null.
                pUnkSink.m_MouseDownDelegate = hMouseDownDelegate;
                this.m_aEventSinkHelpers.Add(pUnkSink);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes at most one subscription: the first helper whose MouseDown delegate equals the
        /// argument, where delegate equality compares target and method. A handler that was never
        /// added, or a null argument, matches nothing, and the call returns with no change.
        /// </summary>
        public void remove_MouseDown(__BarraArbol_MouseDownEventHandler hMouseDownDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // count is read before the removal, so count <= 1 below means this helper was
                    // the only one left. Example: with one MouseDown helper and one Cerrar helper,
                    // removing MouseDown sees count 2 and keeps the connection point. Removing
                    // Cerrar afterwards sees count 1 and tears everything down.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __BarraArbol_SinkHelper helper = (__BarraArbol_SinkHelper) this.m_aEventSinkHelpers[i];
                        // Helpers created for the other five events have a null MouseDown field,
                        // and the null check skips them.
                        if ((helper.m_MouseDownDelegate != null) && helper.m_MouseDownDelegate.Equals(hMouseDownDelegate))
                        {
                            // The break after this removal stops the loop from indexing the now
                            // shorter list with the old count.
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                // Drops this wrapper's reference to the connection point. The next
                                // add_ of any kind calls Init and looks it up again.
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
        /// Same steps as add_MouseDown, but the handler goes into the helper's MouseMove field, so
        /// this helper forwards only MouseMove.
        /// </summary>
        public void add_MouseMove(__BarraArbol_MouseMoveEventHandler hMouseMoveDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __BarraArbol_SinkHelper pUnkSink = new __BarraArbol_SinkHelper();
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                pUnkSink.m_dwCookie = num2;
                pUnkSink.m_MouseMoveDelegate = hMouseMoveDelegate;
                this.m_aEventSinkHelpers.Add(pUnkSink);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Matches only on the MouseMove field, so a helper added through add_MouseDown is never
        /// removed here, even when it wraps the same method.
        /// </summary>
        public void remove_MouseMove(__BarraArbol_MouseMoveEventHandler hMouseMoveDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __BarraArbol_SinkHelper helper = (__BarraArbol_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_MouseMoveDelegate != null) && helper.m_MouseMoveDelegate.Equals(hMouseMoveDelegate))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            // The cookie saved at add time tells the COM object which of possibly
                            // several advises to cancel.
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
        /// Registers a MouseUp handler through its own helper and advise cookie. It shares the
        /// lazily created connection point with every other event kind.
        /// </summary>
        public void add_MouseUp(__BarraArbol_MouseUpEventHandler hMouseUpDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __BarraArbol_SinkHelper pUnkSink = new __BarraArbol_SinkHelper();
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                pUnkSink.m_dwCookie = num2;
                pUnkSink.m_MouseUpDelegate = hMouseUpDelegate;
                this.m_aEventSinkHelpers.Add(pUnkSink);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first helper with a set and equal MouseUp delegate. The teardown below fires
        /// only when no subscription of any of the six kinds remains.
        /// </summary>
        public void remove_MouseUp(__BarraArbol_MouseUpEventHandler hMouseUpDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __BarraArbol_SinkHelper helper = (__BarraArbol_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_MouseUpDelegate != null) && helper.m_MouseUpDelegate.Equals(hMouseUpDelegate))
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
        /// Subscribes a ClickBarra handler with a new helper whose only set delegate is the
        /// ClickBarra field.
        /// </summary>
        public void add_ClickBarra(__BarraArbol_ClickBarraEventHandler hParaClickBarraDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __BarraArbol_SinkHelper pUnkSink = new __BarraArbol_SinkHelper();
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                pUnkSink.m_dwCookie = num2;
                pUnkSink.m_ClickBarraDelegate = hParaClickBarraDelegate;
                this.m_aEventSinkHelpers.Add(pUnkSink);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Matches on the ClickBarra field alone. An unmatched handler leaves both the list and the
        /// connection point untouched.
        /// </summary>
        public void remove_ClickBarra(__BarraArbol_ClickBarraEventHandler hParaClickBarraDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __BarraArbol_SinkHelper helper = (__BarraArbol_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_ClickBarraDelegate != null) && helper.m_ClickBarraDelegate.Equals(hParaClickBarraDelegate))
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
        /// Subscribes a Cerrar handler. As with the other add_ methods, duplicates produce separate
        /// advises with distinct cookies.
        /// </summary>
        public void add_Cerrar(__BarraArbol_CerrarEventHandler hParaCerrarDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __BarraArbol_SinkHelper pUnkSink = new __BarraArbol_SinkHelper();
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                pUnkSink.m_dwCookie = num2;
                pUnkSink.m_CerrarDelegate = hParaCerrarDelegate;
                this.m_aEventSinkHelpers.Add(pUnkSink);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one Cerrar subscription. If other kinds are still subscribed, count stays above
        /// one and the connection point is kept.
        /// </summary>
        public void remove_Cerrar(__BarraArbol_CerrarEventHandler hParaCerrarDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __BarraArbol_SinkHelper helper = (__BarraArbol_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_CerrarDelegate != null) && helper.m_CerrarDelegate.Equals(hParaCerrarDelegate))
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
        /// Subscribes an Ayuda handler with its own helper and advise cookie.
        /// </summary>
        public void add_Ayuda(__BarraArbol_AyudaEventHandler hParaAyudaDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __BarraArbol_SinkHelper pUnkSink = new __BarraArbol_SinkHelper();
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                pUnkSink.m_dwCookie = num2;
                pUnkSink.m_AyudaDelegate = hParaAyudaDelegate;
                this.m_aEventSinkHelpers.Add(pUnkSink);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first equal Ayuda subscription. Removing the final remaining subscription of
        /// any kind releases the connection point.
        /// </summary>
        public void remove_Ayuda(__BarraArbol_AyudaEventHandler hParaAyudaDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __BarraArbol_SinkHelper helper = (__BarraArbol_SinkHelper) this.m_aEventSinkHelpers[i];
                        if ((helper.m_AyudaDelegate != null) && helper.m_AyudaDelegate.Equals(hParaAyudaDelegate))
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
        /// Stores the container and makes no COM call until the first add_. A null container passes
        /// the cast and only fails inside Init on the first add_. An object that does not implement
        /// IConnectionPointContainer makes the cast throw here.
        /// </summary>
        public __BarraArbol_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }

        /// <summary>
        /// Only calls GC.SuppressFinalize. It neither unadvises helpers nor releases the connection
        /// point; that happens solely through the remove_ methods.
        /// </summary>
        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }
    }
}
