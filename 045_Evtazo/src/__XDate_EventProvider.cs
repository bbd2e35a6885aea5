/*
 * Connects COM connection-point events to .NET delegates. Each add method wraps one delegate in a
 * new __XDate_SinkHelper and registers it with the event source, which is found through the host's
 * IConnectionPointContainer. Each remove method undoes one such registration. The connection point
 * and the helper list are created lazily by Init on the first add, and are released and cleared
 * when the last helper is removed. Every add and remove locks the provider, so the three fields
 * only change under that lock. The eight event kinds follow one pattern and differ only in which
 * helper delegate field they fill and compare.
 */
namespace Evtazo {
    
    
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
    [System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal sealed partial class __XDate_EventProvider : __XDate_Event, System.IDisposable {
        
        /// <summary>
        /// The host object seen as a connection-point container. It is set once in the constructor
        /// and read only by Init to look up the connection point.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds one __XDate_SinkHelper per successful add call, in order of registration. It is
        /// null before the first add and again after the last helper is removed, and the remove
        /// methods test for that null.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// The connection point that every helper is advised on. It is null until the first add and
        /// is reset to null after the last remove, so the next add runs Init again.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        ///Initialize the __XDate_EventProvider
        ///</summary>
        private void Init() {
            // Init is called only while m_ConnectionPoint is null, so it starts a fresh, empty
            // helper list rather than reusing an old one.
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // The interface identifier of the outgoing event interface whose connection point is
            // requested from the container.
            System.Guid g = new System.Guid(new byte[] {
                        170,
                        119,
                        139,
                        4,
                        162,
                        149,
                        46,
                        76,
                        184,
                        140,
                        3,
                        85,
                        56,
                        62,
                        141,
                        214});
            // Asks the container for the connection point that matches g; the result comes back
            // through the out parameter and is then stored.
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out pCP);
            m_ConnectionPoint = pCP;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        ///Add an event handler ___XDate_Event_Click to the event source.
        ///</summary>
        public void add_Click(__XDate_ClickEventHandler handler) {
            // Locking on the provider instance serializes all add and remove calls, so the lazy
            // Init and the list changes cannot interleave across threads.
            lock(this) {
                // Runs on the first registration, or on the first one after the last handler was
                // removed, to build the connection point and the list.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // Each handler gets its own helper and its own Advise connection, even if the same
                // delegate is added more than once.
                __XDate_SinkHelper helper = new __XDate_SinkHelper();
                int cookie = 0;
                // Advise hands the helper to the COM source and returns a cookie for this one
                // connection, which Unadvise needs later. If Advise throws, the helper never
                // reaches the list.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_ClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        ///Remove an event handler ___XDate_Event_Click from the event source.
        ///</summary>
        public void remove_Click(__XDate_ClickEventHandler handler) {
            // Removes only the first helper whose Click delegate equals handler, by delegate
            // equality (same method and target). A delegate that was added twice must be removed
            // twice. If nothing matches, the call does nothing.
            lock(this) {
                // A null list means no handler is registered, either because none was ever added
                // or because the last one was removed.
                if ((this.m_aEventSinkHelpers != null)) {
                    // helperCount is read before RemoveAt, so it still counts the helper being
                    // removed: a value of 1 means the list is about to become empty.
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if ((0 < helperCount)) {
                        do {
                            __XDate_SinkHelper helper = ((__XDate_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            // Helpers created by other add methods leave this delegate null and
                            // are skipped.
                            if (((helper.m_ClickDelegate != null) 
                                        && helper.m_ClickDelegate.Equals(handler))) {
                                // The helper leaves the list before Unadvise. The loop breaks
                                // right after either way, so the shifted indices are never read.
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Example: with three helpers and a match at index 1, helperCount
                                // is 3. The helper is unadvised and the loop ends, leaving two
                                // helpers connected.
                                if ((helperCount > 1)) {
                                    break;
                                }
                                // Example: with one helper, helperCount is 1. After unadvising it,
                                // the connection point's runtime wrapper is released and both
                                // fields are cleared, so the next add calls Init for a new
                                // connection point.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            i = (i + 1);
                        }
                        while ((i < helperCount));
                    }
                }
            }
        }
        
        /// <summary>
        ///Add an event handler ___XDate_Event_DblClick to the event source.
        ///</summary>
        public void add_DblClick(__XDate_DblClickEventHandler handler) {
            lock(this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // Same steps as add_Click, but the handler is stored in m_DblClickDelegate, which
                // only remove_DblClick compares.
                __XDate_SinkHelper helper = new __XDate_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_DblClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        ///Remove an event handler ___XDate_Event_DblClick from the event source.
        ///</summary>
        public void remove_DblClick(__XDate_DblClickEventHandler handler) {
            lock(this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if ((0 < helperCount)) {
                        do {
                            __XDate_SinkHelper helper = ((__XDate_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            // Only helpers created by add_DblClick have this field set, so Click
                            // registrations are never matched here.
                            if (((helper.m_DblClickDelegate != null) 
                                        && helper.m_DblClickDelegate.Equals(handler))) {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // Other helpers still use the connection point, so it stays open.
                                if ((helperCount > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            i = (i + 1);
                        }
                        while ((i < helperCount));
                    }
                }
            }
        }
        
        /// <summary>
        ///Add an event handler ___XDate_Event_KeyDown to the event source.
        ///</summary>
        public void add_KeyDown(__XDate_KeyDownEventHandler handler) {
            lock(this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // Each KeyDown registration opens a separate COM connection with its own cookie.
                __XDate_SinkHelper helper = new __XDate_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_KeyDownDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        ///Remove an event handler ___XDate_Event_KeyDown from the event source.
        ///</summary>
        public void remove_KeyDown(__XDate_KeyDownEventHandler handler) {
            lock(this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if ((0 < helperCount)) {
                        do {
                            __XDate_SinkHelper helper = ((__XDate_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            // Matches on m_KeyDownDelegate only; an equal delegate later in the
                            // list stays registered.
                            if (((helper.m_KeyDownDelegate != null) 
                                        && helper.m_KeyDownDelegate.Equals(handler))) {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((helperCount > 1)) {
                                    break;
                                }
                                // Reached only when the removed helper was the last one; the list
                                // and connection point are then rebuilt on the next add.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            i = (i + 1);
                        }
                        while ((i < helperCount));
                    }
                }
            }
        }
        
        /// <summary>
        ///Add an event handler ___XDate_Event_KeyPress to the event source.
        ///</summary>
        public void add_KeyPress(__XDate_KeyPressEventHandler handler) {
            lock(this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // The helper carries just the KeyPress delegate; its other delegate fields stay
                // unset.
                __XDate_SinkHelper helper = new __XDate_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_KeyPressDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        ///Remove an event handler ___XDate_Event_KeyPress from the event source.
        ///</summary>
        public void remove_KeyPress(__XDate_KeyPressEventHandler handler) {
            lock(this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if ((0 < helperCount)) {
                        do {
                            __XDate_SinkHelper helper = ((__XDate_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if (((helper.m_KeyPressDelegate != null) 
                                        && helper.m_KeyPressDelegate.Equals(handler))) {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                // The stored cookie identifies exactly this helper's connection,
                                // so the other registrations remain advised.
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((helperCount > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            i = (i + 1);
                        }
                        while ((i < helperCount));
                    }
                }
            }
        }
        
        /// <summary>
        ///Add an event handler ___XDate_Event_KeyUp to the event source.
        ///</summary>
        public void add_KeyUp(__XDate_KeyUpEventHandler handler) {
            lock(this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // Init has already run, or just ran above, so m_aEventSinkHelpers is non-null when
                // the helper is added below.
                __XDate_SinkHelper helper = new __XDate_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_KeyUpDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        ///Remove an event handler ___XDate_Event_KeyUp from the event source.
        ///</summary>
        public void remove_KeyUp(__XDate_KeyUpEventHandler handler) {
            lock(this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if ((0 < helperCount)) {
                        do {
                            __XDate_SinkHelper helper = ((__XDate_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if (((helper.m_KeyUpDelegate != null) 
                                        && helper.m_KeyUpDelegate.Equals(handler))) {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((helperCount > 1)) {
                                    break;
                                }
                                // Clearing m_aEventSinkHelpers as well as the connection point
                                // makes the next remove call return at once until something is
                                // added again.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            i = (i + 1);
                        }
                        while ((i < helperCount));
                    }
                }
            }
        }
        
        /// <summary>
        ///Add an event handler ___XDate_Event_MouseDown to the event source.
        ///</summary>
        public void add_MouseDown(__XDate_MouseDownEventHandler handler) {
            lock(this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // One helper per MouseDown handler; removing it later needs the same delegate
                // instance or an equal one.
                __XDate_SinkHelper helper = new __XDate_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseDownDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        ///Remove an event handler ___XDate_Event_MouseDown from the event source.
        ///</summary>
        public void remove_MouseDown(__XDate_MouseDownEventHandler handler) {
            lock(this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if ((0 < helperCount)) {
                        do {
                            __XDate_SinkHelper helper = ((__XDate_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if (((helper.m_MouseDownDelegate != null) 
                                        && helper.m_MouseDownDelegate.Equals(handler))) {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // helperCount still includes the helper just removed, so a value
                                // greater than 1 means others remain.
                                if ((helperCount > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            i = (i + 1);
                        }
                        while ((i < helperCount));
                    }
                }
            }
        }
        
        /// <summary>
        ///Add an event handler ___XDate_Event_MouseMove to the event source.
        ///</summary>
        public void add_MouseMove(__XDate_MouseMoveEventHandler handler) {
            lock(this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // MouseMove follows the same lazy setup, so the first handler of any kind creates
                // the shared connection point.
                __XDate_SinkHelper helper = new __XDate_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseMoveDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        ///Remove an event handler ___XDate_Event_MouseMove from the event source.
        ///</summary>
        public void remove_MouseMove(__XDate_MouseMoveEventHandler handler) {
            lock(this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if ((0 < helperCount)) {
                        do {
                            __XDate_SinkHelper helper = ((__XDate_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if (((helper.m_MouseMoveDelegate != null) 
                                        && helper.m_MouseMoveDelegate.Equals(handler))) {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                // Unadvise uses the cookie recorded when add_MouseMove advised
                                // this helper.
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((helperCount > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            i = (i + 1);
                        }
                        while ((i < helperCount));
                    }
                }
            }
        }
        
        /// <summary>
        ///Add an event handler ___XDate_Event_MouseUp to the event source.
        ///</summary>
        public void add_MouseUp(__XDate_MouseUpEventHandler handler) {
            lock(this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // The cookie is stored on the helper right after Advise so that remove_MouseUp can
                // find it by delegate.
                __XDate_SinkHelper helper = new __XDate_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseUpDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        ///Remove an event handler ___XDate_Event_MouseUp from the event source.
        ///</summary>
        public void remove_MouseUp(__XDate_MouseUpEventHandler handler) {
            lock(this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperCount = this.m_aEventSinkHelpers.Count;
                    int i = 0;
                    if ((0 < helperCount)) {
                        do {
                            __XDate_SinkHelper helper = ((__XDate_SinkHelper)(this.m_aEventSinkHelpers[i]));
                            if (((helper.m_MouseUpDelegate != null) 
                                        && helper.m_MouseUpDelegate.Equals(handler))) {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if ((helperCount > 1)) {
                                    break;
                                }
                                // Runs only when no helpers of any event kind remain, because all
                                // kinds share this one list.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            i = (i + 1);
                        }
                        while ((i < helperCount));
                    }
                }
            }
        }
        
        /// <summary>
        ///Construct an __XDate_EventProvider from the host object
        ///</summary>
        public __XDate_EventProvider(System.Object host) {
            // The cast queries the host for IConnectionPointContainer and throws if the host does
            // not provide it. A null host passes the cast, and the failure shows up in Init on the
            // first add.
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(host));
        }
        
        /// <summary>
        ///Implements IDisposable.Dispose
        ///</summary>
        public void Dispose() {
            // Dispose only tells the garbage collector to skip finalization. Connections opened by
            // the add methods are closed only by the matching remove calls.
            System.GC.SuppressFinalize(this);
        }
    }
}
