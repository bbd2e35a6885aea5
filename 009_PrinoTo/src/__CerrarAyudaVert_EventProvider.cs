/*
 * Connects .NET handlers for two events, Cerrar and Ayuda, to a COM object's connection point,
 * found lazily by Init on the first add_. Each subscription gets its own
 * __CerrarAyudaVert_SinkHelper, advised separately, with its cookie kept on the helper. Removal
 * unadvises the first helper with an equal delegate of the matching kind. Emptying the list
 * releases the connection point and nulls both fields so the next add_ starts fresh. Every add_
 * and remove_ locks on the instance.
 */
namespace PrinoTo
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    /// <summary>
    /// Both event pairs share one connection point and one helper list.
    /// </summary>
    internal sealed class __CerrarAyudaVert_EventProvider : __CerrarAyudaVert_Event, IDisposable
    {
        private IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null until the first add_ and after the last remove_; the add_ methods test it to decide
        /// whether Init must run.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Finds the connection point for the fixed identifier below and creates an empty helper
        /// list. It runs under the lock, and only while the connection point is null.
        /// </summary>
        private void Init()
        {
            IConnectionPoint point = null;
            Guid riid = new Guid(new byte[] { 
                0x2d, 0xbb, 0x20, 0x84, 0x4c, 0xe9, 0xd3, 0x11, 0x97, 0x75, 0, 0x80, 200, 0x7b, 0x55, 20
             });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out point);
            this.m_ConnectionPoint = point;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Subscribes a Cerrar handler. Each call is a separate advise, so duplicates need matching
        /// removals.
        /// </summary>
        public void add_Cerrar(__CerrarAyudaVert_CerrarEventHandler hParaCerrarDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __CerrarAyudaVert_SinkHelper pUnkSink = new __CerrarAyudaVert_SinkHelper();
                this.m_ConnectionPoint.Advise(pUnkSink, out num2);
                // The cookie returned by Advise is kept so remove_Cerrar can cancel exactly this
                // advise.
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
        /// Removes the first helper with an equal Cerrar delegate. Null or unknown handlers match
        /// nothing.
        /// </summary>
        public void remove_Cerrar(__CerrarAyudaVert_CerrarEventHandler hParaCerrarDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Read before removal, so count <= 1 means this was the only helper left. For
                    // example, with one Cerrar and one Ayuda helper, the first removal keeps the
                    // connection point and the second releases it.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __CerrarAyudaVert_SinkHelper helper = (__CerrarAyudaVert_SinkHelper) this.m_aEventSinkHelpers[i];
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
        /// Same steps as add_Cerrar, but sets only the helper's Ayuda field.
        /// </summary>
        public void add_Ayuda(__CerrarAyudaVert_AyudaEventHandler hAyudaDelegate)
        {
            Monitor.Enter(this);
            try
            {
                int num2;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __CerrarAyudaVert_SinkHelper pUnkSink = new __CerrarAyudaVert_SinkHelper();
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
        /// Matches on the Ayuda field alone, and tears down only when no subscription of either
        /// kind remains.
        /// </summary>
        public void remove_Ayuda(__CerrarAyudaVert_AyudaEventHandler hAyudaDelegate)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __CerrarAyudaVert_SinkHelper helper = (__CerrarAyudaVert_SinkHelper) this.m_aEventSinkHelpers[i];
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
        /// Stores the container and defers all COM calls to Init. A non-container object throws at
        /// this cast.
        /// </summary>
        public __CerrarAyudaVert_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }

        /// <summary>
        /// Only calls GC.SuppressFinalize. It neither unadvises helpers nor releases the connection
        /// point.
        /// </summary>
        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }
    }
}
