/*
 * Bridges COM connection-point events from two sources to .NET delegates, with one provider class
 * per source, each built around an object that must implement IConnectionPointContainer. The first
 * subscription to any event looks up a single connection point by interface ID. Every add_ call
 * then creates a fresh sink helper, advises it on that point, stores the returned cookie and the
 * handler in it, and keeps it in a shared list. A remove_ call finds the first helper whose
 * delegate for that event equals the handler, unadvises its cookie and drops it; removing the only
 * remaining helper releases the connection point and clears the list, so the next add_ looks it up
 * again. All add and remove calls lock on the provider instance, so registrations for different
 * events on one provider run one at a time.
 */
namespace PrinoTo {
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Security.Permissions;
    using System.Threading;
    using System.Windows.Forms;
    
    
    #pragma warning disable 1591

    internal sealed partial class __Calendario_EventProvider : __Calendario_Event
    , IDisposable {
        
        /// <summary>
        /// Source object handed to the constructor; kept for the provider's whole lifetime so Init
        /// can look up the connection point again after it has been released.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Sink helpers currently advised, one per add_ call across all events of this provider;
        /// null before the first add_ and again after the last helper is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Connection point for this provider's event interface; null means nothing is advised and
        /// the next add_ must call Init first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point and starts an empty helper list, so both become non-null
        /// together. Callers invoke it only under the instance lock and only while
        /// m_ConnectionPoint is null.
        /// </summary>
        private void Init() {
            IConnectionPoint pCP = null;
            // Interface ID requested from the container; it differs from the one built in
            // __BotonF8_EventProvider.Init, so each provider binds to its own event interface.
            Guid tmp = new Guid(0x8420BB19, ((ushort)(0xE94C)), ((ushort)(0x11D3)), ((byte)(0x97)), ((byte)(0x75)), ((byte)(0x00)), ((byte)(0x80)), ((byte)(0xC8)), ((byte)(0x7B)), ((byte)(0x55)), ((byte)(0x14)));
            // If the lookup throws, the two assignments below do not run, m_ConnectionPoint stays
            // null, and the next add_ call retries Init.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            m_ConnectionPoint = ((IConnectionPoint)(pCP));
            m_aEventSinkHelpers = new ArrayList();
        }
        
        /// <summary>
        /// Subscribes a Click handler by ensuring the connection point exists and then advising a
        /// new sink helper that carries only this delegate. Every call makes its own helper and COM
        /// registration, so adding the same handler twice gives two helpers and two cookies, and it
        /// takes two remove_Click calls to detach both.
        /// </summary>
        public void add_Click(__Calendario_ClickEventHandler handler) {
            // Locks on the provider instance itself; the same lock guards every add_ and remove_
            // in this class, because they all share the connection point and the helper list.
            Monitor.Enter(this);
            try {
                // Lazy setup: true on the first subscription and again after the last helper has
                // been removed and the connection point released.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __Calendario_SinkHelper helper = new __Calendario_SinkHelper();
                int cookie = 0;
                // Registers the helper as a sink with the COM source; the out cookie identifies
                // this one registration and is what Unadvise takes later. If Advise throws, the
                // helper never reaches the list and the finally block still releases the lock.
                m_ConnectionPoint.Advise(helper, out cookie);
                // Kept on the helper so remove_ can detach exactly this registration without
                // touching any other.
                helper.m_dwCookie = cookie;
                helper.m_ClickDelegate = handler;
                // Holding the helper in the list keeps it reachable and lets remove_ find it; list
                // order only decides which duplicate is matched first.
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes a Click handler by matching delegates, not cookies; a handler that was
        /// never added, or a call made before any add_, changes nothing.
        /// </summary>
        public void remove_Click(__Calendario_ClickEventHandler handler) {
            Monitor.Enter(this);
            try {
                // Null before the first add_ and after the last helper was removed; in that state
                // there is nothing to unadvise.
                if ((this.m_aEventSinkHelpers != null)) {
                    // Count is read once before the loop; the loop breaks right after a RemoveAt,
                    // so the shrinking list is never indexed with the old bound.
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __Calendario_SinkHelper helper = ((__Calendario_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Helpers made for other events have no Click delegate assigned here and
                        // are skipped. Delegate Equals compares target and method, so a new
                        // delegate wrapping the same method on the same object still matches.
                        if (((helper.m_ClickDelegate != null) 
                                    && helper.m_ClickDelegate.Equals(handler))) {
                            // Only the first matching helper is removed because of the break
                            // below; duplicate subscriptions need one remove_Click each.
                            m_aEventSinkHelpers.RemoveAt(index);
                            // Detaches the COM sink using the cookie that Advise returned for this
                            // helper.
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // helperCount is the size before removal, so 1 means the list is now
                            // empty. Example: after add_Click and add_DblClick, remove_Click sees
                            // 2 and keeps the connection point; a later remove_DblClick sees 1,
                            // releases it and nulls both fields.
                            if ((helperCount == 1)) {
                                // Drops the runtime wrapper's reference to the connection point;
                                // the two null assignments then return the provider to its initial
                                // state, so a later add_ runs Init again.
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same scheme as add_Click, but the new helper carries only the DblClick delegate; it
        /// shares the list and connection point with every other event of this provider.
        /// </summary>
        public void add_DblClick(__Calendario_DblClickEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __Calendario_SinkHelper helper = new __Calendario_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_DblClickDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Mirror of remove_Click for DblClick: helpers registered for other events have no
        /// DblClick delegate assigned here and never match.
        /// </summary>
        public void remove_DblClick(__Calendario_DblClickEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __Calendario_SinkHelper helper = ((__Calendario_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_DblClickDelegate != null) 
                                    && helper.m_DblClickDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // The release happens only when this was the last helper of any event,
                            // not merely the last DblClick one.
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a CambioDia handler in its own helper and COM registration, looking up the
        /// connection point first if no helper exists yet.
        /// </summary>
        public void add_CambioDia(__Calendario_CambioDiaEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __Calendario_SinkHelper helper = new __Calendario_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_CambioDiaDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first helper whose CambioDia delegate equals the handler; all other helpers,
        /// including other CambioDia ones, stay advised.
        /// </summary>
        public void remove_CambioDia(__Calendario_CambioDiaEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __Calendario_SinkHelper helper = ((__Calendario_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_CambioDiaDelegate != null) 
                                    && helper.m_CambioDiaDelegate.Equals(handler))) {
                            // The helper leaves the list before Unadvise runs; if Unadvise throws,
                            // the finally block still releases the lock and the list no longer
                            // holds that helper.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// CambioMes subscription; the steps match the other add_ methods, and only the helper
        /// field that receives the delegate differs.
        /// </summary>
        public void add_CambioMes(__Calendario_CambioMesEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __Calendario_SinkHelper helper = new __Calendario_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_CambioMesDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one CambioMes subscription, matched by delegate equality against each helper's
        /// CambioMes field.
        /// </summary>
        public void remove_CambioMes(__Calendario_CambioMesEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __Calendario_SinkHelper helper = ((__Calendario_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_CambioMesDelegate != null) 
                                    && helper.m_CambioMesDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Last helper gone: the provider goes back to having no connection
                            // point, exactly as right after construction.
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// CambioAno subscription, advised as its own sink so it can be removed without disturbing
        /// the other events.
        /// </summary>
        public void add_CambioAno(__Calendario_CambioAnoEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __Calendario_SinkHelper helper = new __Calendario_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_CambioAnoDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one CambioAno subscription; a null or unknown handler finds no match and leaves
        /// everything as it was.
        /// </summary>
        public void remove_CambioAno(__Calendario_CambioAnoEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __Calendario_SinkHelper helper = ((__Calendario_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_CambioAnoDelegate != null) 
                                    && helper.m_CambioAnoDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Casts the source to a connection point container and keeps it; an object that does not
        /// support the interface makes the cast throw InvalidCastException. No connection point is
        /// looked up until the first add_.
        /// </summary>
        public __Calendario_EventProvider(object container) : 
                base() {
            m_ConnectionPointContainer = ((IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Only suppresses finalization; it does not unadvise helpers or release the connection
        /// point, which happens only when a remove_ call takes out the last helper.
        /// </summary>
        public void Dispose() {
            GC.SuppressFinalize(this);
        }
    }
    internal sealed partial class __BotonF8_EventProvider : __BotonF8_Event
    , IDisposable {
        
        /// <summary>
        /// Source object for this provider, used by Init each time the connection point has to be
        /// looked up.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Advised __BotonF8_SinkHelper instances for every event of this provider; null whenever
        /// no subscription exists.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Connection point for this provider's event interface; its null state is what triggers
        /// Init in each add_ method.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Same lazy lookup as in the calendar provider, done against this provider's own interface
        /// ID and with its own helper list.
        /// </summary>
        private void Init() {
            IConnectionPoint pCP = null;
            // Interface ID requested from the container for this provider's event interface.
            Guid tmp = new Guid(0x8420BB0B, ((ushort)(0xE94C)), ((ushort)(0x11D3)), ((byte)(0x97)), ((byte)(0x75)), ((byte)(0x00)), ((byte)(0x80)), ((byte)(0xC8)), ((byte)(0x7B)), ((byte)(0x55)), ((byte)(0x14)));
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            m_ConnectionPoint = ((IConnectionPoint)(pCP));
            m_aEventSinkHelpers = new ArrayList();
        }
        
        /// <summary>
        /// Subscribes a Click handler through a __BotonF8_SinkHelper. It is independent of
        /// __Calendario_EventProvider.add_Click, since each provider has its own container,
        /// connection point and list.
        /// </summary>
        public void add_Click(__BotonF8_ClickEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonF8_SinkHelper helper = new __BotonF8_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ClickDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes one Click registration of this provider; calendar Click handlers live in
        /// the other class's list and are never searched here.
        /// </summary>
        public void remove_Click(__BotonF8_ClickEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    // Linear scan over all helpers of every event; the delegate field test below
                    // picks the ones for Click.
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __BotonF8_SinkHelper helper = ((__BotonF8_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_ClickDelegate != null) 
                                    && helper.m_ClickDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Releases the connection point only if this removal emptied the list
                            // of all events, for example a lone KeyDown helper keeps it alive
                            // after the last Click is gone.
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// KeyDown subscription: one new helper, one Advise call, and the cookie stored before the
        /// helper joins the list.
        /// </summary>
        public void add_KeyDown(__BotonF8_KeyDownEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonF8_SinkHelper helper = new __BotonF8_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_KeyDownDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first KeyDown helper whose delegate equals the handler, unadvising it by its
        /// cookie.
        /// </summary>
        public void remove_KeyDown(__BotonF8_KeyDownEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __BotonF8_SinkHelper helper = ((__BotonF8_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_KeyDownDelegate != null) 
                                    && helper.m_KeyDownDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// KeyPress subscription following the same lazy Init, Advise and list steps as the other
        /// add_ methods.
        /// </summary>
        public void add_KeyPress(__BotonF8_KeyPressEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonF8_SinkHelper helper = new __BotonF8_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_KeyPressDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one KeyPress registration; if none matches, the loop ends without changing the
        /// list or the connection point.
        /// </summary>
        public void remove_KeyPress(__BotonF8_KeyPressEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __BotonF8_SinkHelper helper = ((__BotonF8_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_KeyPressDelegate != null) 
                                    && helper.m_KeyPressDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// KeyUp subscription; each call adds a separate COM registration even for a handler
        /// already added.
        /// </summary>
        public void add_KeyUp(__BotonF8_KeyUpEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonF8_SinkHelper helper = new __BotonF8_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_KeyUpDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first matching KeyUp helper and detaches its sink from the COM source.
        /// </summary>
        public void remove_KeyUp(__BotonF8_KeyUpEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __BotonF8_SinkHelper helper = ((__BotonF8_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_KeyUpDelegate != null) 
                                    && helper.m_KeyUpDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// MouseDown subscription held in its own helper, so it can be removed independently of the
        /// other mouse and key events.
        /// </summary>
        public void add_MouseDown(__BotonF8_MouseDownEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonF8_SinkHelper helper = new __BotonF8_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseDownDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one MouseDown registration matched by delegate equality.
        /// </summary>
        public void remove_MouseDown(__BotonF8_MouseDownEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __BotonF8_SinkHelper helper = ((__BotonF8_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_MouseDownDelegate != null) 
                                    && helper.m_MouseDownDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// MouseMove subscription; like all add_ methods here it runs under the instance lock while
        /// touching the shared list.
        /// </summary>
        public void add_MouseMove(__BotonF8_MouseMoveEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonF8_SinkHelper helper = new __BotonF8_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseMoveDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one MouseMove registration, releasing the connection point only if no helper of
        /// any event remains.
        /// </summary>
        public void remove_MouseMove(__BotonF8_MouseMoveEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __BotonF8_SinkHelper helper = ((__BotonF8_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_MouseMoveDelegate != null) 
                                    && helper.m_MouseMoveDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// MouseUp subscription, created through the same lazy lookup and Advise sequence.
        /// </summary>
        public void add_MouseUp(__BotonF8_MouseUpEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonF8_SinkHelper helper = new __BotonF8_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseUpDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one MouseUp registration by delegate match and its stored cookie.
        /// </summary>
        public void remove_MouseUp(__BotonF8_MouseUpEventHandler handler) {
            Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < helperCount); index = (index + 1)) {
                        __BotonF8_SinkHelper helper = ((__BotonF8_SinkHelper)(m_aEventSinkHelpers[index]));
                        if (((helper.m_MouseUpDelegate != null) 
                                    && helper.m_MouseUpDelegate.Equals(handler))) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((helperCount == 1)) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Stores the source as a connection point container; the cast throws if the object does
        /// not support that interface, and nothing else happens until the first add_.
        /// </summary>
        public __BotonF8_EventProvider(object container) : 
                base() {
            m_ConnectionPointContainer = ((IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Only suppresses finalization; advised helpers remain registered until the remove_
        /// methods take them out.
        /// </summary>
        public void Dispose() {
            GC.SuppressFinalize(this);
        }
    }
    #pragma warning restore 1591
}
