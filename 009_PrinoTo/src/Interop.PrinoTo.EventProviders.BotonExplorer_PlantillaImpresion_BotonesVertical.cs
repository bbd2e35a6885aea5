/*
 * Connects .NET delegates to events raised by COM objects through the standard connection-point
 * protocol, for three source kinds. Each provider wraps a source object cast to
 * IConnectionPointContainer and looks up one connection point, by a fixed interface GUID, only
 * when the first handler is added. Every add_ call creates a new sink helper, advises it on that
 * connection point, stores the returned cookie and the delegate on it, and keeps it in a list
 * shared by all event kinds of that provider. Every remove_ call finds the first helper holding an
 * equal delegate, unadvises it by cookie and drops it; removing the list's last helper releases
 * the connection point and resets both fields, so a later add starts over through Init. Add and
 * remove on one provider are serialized by locking the provider itself.
 */
#pragma warning disable 1591

namespace PrinoTo {
    using System.Runtime.InteropServices;
    using System;
    
    
    [ComVisible(false)]
    sealed partial class __BotonExplorer_EventProvider : __BotonExplorer_Event, IDisposable {
        
        /// <summary>
        /// The event source seen as a connection-point container; set once by the constructor and
        /// used only by Init to find the connection point.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// One sink helper per successful add_ call, whatever the event kind, so Click, KeyDown and
        /// mouse helpers sit side by side here. It is null before the first add and again after the
        /// last helper is removed, which is why remove_ methods test it for null first.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null means no connection is open; add_ methods test this field, not the list, to decide
        /// whether Init must run.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Opens the connection to the source: asks the container for the connection point of one
        /// outgoing interface and creates an empty helper list. If FindConnectionPoint reports a
        /// failure it surfaces as an exception, m_ConnectionPoint stays null and the list is not
        /// created, so the next add_ call simply tries Init again.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint = null;
            // The byte array is the interface identifier passed to FindConnectionPoint; it is
            // built with the Guid(byte[]) constructor, so the array must keep exactly 16 bytes in
            // this order.
            System.Guid tempGuid = new System.Guid(new byte[] {14, 187, 32, 132, 76, 233, 211, 17, 151, 117, 0, 128, 200, 123, 85, 20});
            // The GUID is passed by ref because the ComTypes signature declares it that way; the
            // method only reads it.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tempGuid, out tempConnectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(tempConnectionPoint));
            // A fresh list is created on every Init, so helpers from an earlier, fully released
            // connection are never mixed with new ones.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle Click events.
        /// </summary>
        public void add_Click(__BotonExplorer_ClickEventHandler handler) {
            // Locking the provider keeps Init, Advise and the list update of one add from
            // interleaving with another add or a remove on the same provider.
            lock (this) {
                // Lazy connect: the first handler of any kind triggers Init, and so does the first
                // handler after everything was removed.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // A new helper per call, even for a delegate already added, so adding the same
                // handler twice gives two advised helpers and two deliveries per event.
                __BotonExplorer_SinkHelper helper = new __BotonExplorer_SinkHelper();
                int cookie = 0;
                // The cookie returned by Advise is the only key Unadvise accepts later, so it must
                // be kept on the helper that was advised.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                // Only the Click slot of this helper is filled; the other delegate fields stay
                // unset, which lets remove_ methods of other kinds skip it by their null checks.
                helper.m_ClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle Click events.
        /// </summary>
        public void remove_Click(__BotonExplorer_ClickEventHandler handler) {
            // Same lock as the add_ methods, so a remove cannot see a half-built helper or a list
            // that Init is replacing.
            lock (this) {
                // With no list there is nothing advised; a remove before any add, or after the
                // last helper was released, is a no-op.
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    // Count is read before the loop and compared with 1 after RemoveAt, so it
                    // means "this was the only helper in the list" of any kind. Example: helpers
                    // [Click A, KeyDown B] give count 2, so removing A keeps the connection point;
                    // then removing B sees count 1 and releases it.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonExplorer_SinkHelper helper = ((__BotonExplorer_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        // Delegate Equals matches on target and method, so a handler built again
                        // from the same method on the same object still matches. Only the first
                        // matching helper is taken, so one remove undoes one add; an unmatched
                        // handler leaves everything unchanged.
                        if (((helper.m_ClickDelegate != null) 
                                    && helper.m_ClickDelegate.Equals(handler))) {
                            // The helper is dropped from the list before Unadvise; the loop breaks
                            // right after, so the shifted indexes are never read.
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // The last helper is gone, so the connection point's runtime callable
                            // wrapper is released and both fields are nulled; the next add_ call
                            // reconnects through Init.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Stopping here is required: the list has shrunk but count still holds
                            // the old size, so continuing could index past the end.
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle KeyDown events.
        /// </summary>
        public void add_KeyDown(__BotonExplorer_KeyDownEventHandler handler) {
            // KeyDown registration follows the same lock, lazy Init, Advise and cookie steps as
            // add_Click, filling only the KeyDown slot of its own helper.
            lock (this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonExplorer_SinkHelper helper = new __BotonExplorer_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                // Set after Advise succeeded; if Advise throws, the helper is not kept in the list
                // and the handler is not registered.
                helper.m_KeyDownDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle KeyDown events.
        /// </summary>
        public void remove_KeyDown(__BotonExplorer_KeyDownEventHandler handler) {
            // Removal for KeyDown mirrors remove_Click but tests only the KeyDown slot, so a
            // helper created for another event kind is never taken by mistake.
            lock (this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonExplorer_SinkHelper helper = ((__BotonExplorer_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        if (((helper.m_KeyDownDelegate != null) 
                                    && helper.m_KeyDownDelegate.Equals(handler))) {
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // As for every kind, this tests the size of the shared list, not the
                            // number of KeyDown handlers.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle KeyPress events.
        /// </summary>
        public void add_KeyPress(__BotonExplorer_KeyPressEventHandler handler) {
            // KeyPress registration: one helper and one connection cookie per call, stored in the
            // list shared with the other event kinds.
            lock (this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonExplorer_SinkHelper helper = new __BotonExplorer_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_KeyPressDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle KeyPress events.
        /// </summary>
        public void remove_KeyPress(__BotonExplorer_KeyPressEventHandler handler) {
            // Removes the earliest added helper whose KeyPress delegate equals the handler; later
            // duplicates stay advised.
            lock (this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonExplorer_SinkHelper helper = ((__BotonExplorer_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        if (((helper.m_KeyPressDelegate != null) 
                                    && helper.m_KeyPressDelegate.Equals(handler))) {
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Reached only when this KeyPress helper was the sole entry left of
                            // any kind.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle KeyUp events.
        /// </summary>
        public void add_KeyUp(__BotonExplorer_KeyUpEventHandler handler) {
            // KeyUp registration, with the same steps and the same lazy reconnect after a full
            // release.
            lock (this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonExplorer_SinkHelper helper = new __BotonExplorer_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_KeyUpDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle KeyUp events.
        /// </summary>
        public void remove_KeyUp(__BotonExplorer_KeyUpEventHandler handler) {
            // Removal for KeyUp; it does nothing when the list is null or no helper holds an equal
            // KeyUp delegate.
            lock (this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonExplorer_SinkHelper helper = ((__BotonExplorer_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        if (((helper.m_KeyUpDelegate != null) 
                                    && helper.m_KeyUpDelegate.Equals(handler))) {
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Releasing here ends the connection for every kind, which is correct
                            // only because the list held nothing else.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle MouseDown events.
        /// </summary>
        public void add_MouseDown(__BotonExplorer_MouseDownEventHandler handler) {
            // MouseDown registration, sharing the single connection point that all helpers of this
            // provider are advised on.
            lock (this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonExplorer_SinkHelper helper = new __BotonExplorer_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseDownDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle MouseDown events.
        /// </summary>
        public void remove_MouseDown(__BotonExplorer_MouseDownEventHandler handler) {
            // Removal for MouseDown, matching on the MouseDown slot only and unadvising by the
            // helper's own cookie.
            lock (this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonExplorer_SinkHelper helper = ((__BotonExplorer_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        if (((helper.m_MouseDownDelegate != null) 
                                    && helper.m_MouseDownDelegate.Equals(handler))) {
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // The sole remaining helper was removed, so the provider returns to
                            // its initial unconnected state.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle MouseMove events.
        /// </summary>
        public void add_MouseMove(__BotonExplorer_MouseMoveEventHandler handler) {
            // MouseMove registration; each call costs one Advise on the source, however often the
            // same handler is added.
            lock (this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonExplorer_SinkHelper helper = new __BotonExplorer_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseMoveDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle MouseMove events.
        /// </summary>
        public void remove_MouseMove(__BotonExplorer_MouseMoveEventHandler handler) {
            // Removal for MouseMove, taking the first equal delegate found in list order, which is
            // the order of the add_ calls.
            lock (this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonExplorer_SinkHelper helper = ((__BotonExplorer_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        if (((helper.m_MouseMoveDelegate != null) 
                                    && helper.m_MouseMoveDelegate.Equals(handler))) {
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Same last-helper release as the other kinds; count is the list size
                            // read before RemoveAt.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle MouseUp events.
        /// </summary>
        public void add_MouseUp(__BotonExplorer_MouseUpEventHandler handler) {
            // MouseUp registration, the last of this provider's event kinds.
            lock (this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonExplorer_SinkHelper helper = new __BotonExplorer_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_MouseUpDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle MouseUp events.
        /// </summary>
        public void remove_MouseUp(__BotonExplorer_MouseUpEventHandler handler) {
            // Removal for MouseUp, with the same null-list guard and first-match rule.
            lock (this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonExplorer_SinkHelper helper = ((__BotonExplorer_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        if (((helper.m_MouseUpDelegate != null) 
                                    && helper.m_MouseUpDelegate.Equals(handler))) {
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // After this release m_ConnectionPoint is null again, so the next add_
                            // of any kind calls Init.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Only stores the source; no connection point is looked up until the first add_. The cast
        /// makes a source that does not implement IConnectionPointContainer fail here rather than
        /// later.
        /// </summary>
        public __BotonExplorer_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Only suppresses finalization; helpers still in the list stay advised until the matching
        /// remove_ calls run.
        /// </summary>
        public void Dispose() {
            System.GC.SuppressFinalize(this);
        }
    }
}
namespace PrinoTo {
    using System.Runtime.InteropServices;
    using System;
    
    
    [ComVisible(false)]
    sealed partial class __PlantillaImpresión_EventProvider : __PlantillaImpresión_Event, IDisposable {
        
        /// <summary>
        /// The event source seen as a connection-point container, stored by the constructor and
        /// read only by Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Helper list for this provider; created by Init and null until then.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null until Init runs; it holds the connection point found for this provider's interface.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up this provider's connection point and starts an empty helper list; a failing
        /// lookup throws and leaves the field null.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint = null;
            // The interface identifier for this source kind, built from 16 bytes with the
            // Guid(byte[]) constructor; it differs from the other providers' identifiers only in
            // its first byte.
            System.Guid tempGuid = new System.Guid(new byte[] {5, 187, 32, 132, 76, 233, 211, 17, 151, 117, 0, 128, 200, 123, 85, 20});
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tempGuid, out tempConnectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(tempConnectionPoint));
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Stores the container without contacting it further; the cast fails at construction if
        /// the object is not a connection-point container.
        /// </summary>
        public __PlantillaImpresión_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Suppresses finalization and does nothing else.
        /// </summary>
        public void Dispose() {
            System.GC.SuppressFinalize(this);
        }
    }
}
namespace PrinoTo {
    using System.Runtime.InteropServices;
    using System;
    
    
    [ComVisible(false)]
    sealed partial class __BotonesVertical_EventProvider : __BotonesVertical_Event, IDisposable {
        
        /// <summary>
        /// The source seen as a connection-point container, set by the constructor and used by
        /// Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds one helper per add_ call for Aceptar, Cancelar and Ayuda alike; null before the
        /// first add and after the last remove.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null while unconnected; add_ methods check it to decide whether to call Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Finds the connection point for this source's outgoing interface and starts a new helper
        /// list, the same two steps as in the other providers.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint = null;
            // Identifier of the outgoing interface for this source kind, again 16 bytes in the
            // order the Guid(byte[]) constructor expects.
            System.Guid tempGuid = new System.Guid(new byte[] {17, 187, 32, 132, 76, 233, 211, 17, 151, 117, 0, 128, 200, 123, 85, 20});
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tempGuid, out tempConnectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(tempConnectionPoint));
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle Aceptar events.
        /// </summary>
        public void add_Aceptar(__BotonesVertical_AceptarEventHandler handler) {
            // Aceptar registration: lock, lazy Init, Advise a new helper, then keep its cookie and
            // delegate in the shared list.
            lock (this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonesVertical_SinkHelper helper = new __BotonesVertical_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                // The cookie is stored before the helper enters the list so every listed helper
                // can always be unadvised.
                helper.m_dwCookie = cookie;
                helper.m_AceptarDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle Aceptar events.
        /// </summary>
        public void remove_Aceptar(__BotonesVertical_AceptarEventHandler handler) {
            // Removal for Aceptar; a null list or no equal delegate leaves the provider unchanged.
            lock (this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonesVertical_SinkHelper helper = ((__BotonesVertical_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        if (((helper.m_AceptarDelegate != null) 
                                    && helper.m_AceptarDelegate.Equals(handler))) {
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Only the last helper of any kind triggers the release, so Cancelar
                            // or Ayuda handlers keep the connection open.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle Cancelar events.
        /// </summary>
        public void add_Cancelar(__BotonesVertical_CancelarEventHandler handler) {
            // Cancelar registration, advising one new helper per call even for a repeated handler.
            lock (this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonesVertical_SinkHelper helper = new __BotonesVertical_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_CancelarDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle Cancelar events.
        /// </summary>
        public void remove_Cancelar(__BotonesVertical_CancelarEventHandler handler) {
            // Removes the earliest added helper whose Cancelar delegate equals the handler.
            lock (this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonesVertical_SinkHelper helper = ((__BotonesVertical_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        if (((helper.m_CancelarDelegate != null) 
                                    && helper.m_CancelarDelegate.Equals(handler))) {
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // With this helper gone the list would be empty, so the connection
                            // point is released and the fields reset for a later Init.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Adds a delegate to the list of people wishing to handle Ayuda events.
        /// </summary>
        public void add_Ayuda(__BotonesVertical_AyudaEventHandler handler) {
            // Ayuda registration, the third event kind sharing this provider's connection point
            // and list.
            lock (this) {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __BotonesVertical_SinkHelper helper = new __BotonesVertical_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_AyudaDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        
        /// <summary>
        /// Removes a  delegate from the list of people wishing to handle Ayuda events.
        /// </summary>
        public void remove_Ayuda(__BotonesVertical_AyudaEventHandler handler) {
            // Removal for Ayuda, guarded against a list that was never created or was already
            // reset.
            lock (this) {
                if ((this.m_aEventSinkHelpers != null)) {
                    int helperIndex = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (helperIndex < count); 
                    helperIndex = (helperIndex + 1)) {
                        __BotonesVertical_SinkHelper helper = ((__BotonesVertical_SinkHelper)(this.m_aEventSinkHelpers[helperIndex]));
                        if (((helper.m_AyudaDelegate != null) 
                                    && helper.m_AyudaDelegate.Equals(handler))) {
                            this.m_aEventSinkHelpers.RemoveAt(helperIndex);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Same last-helper release as the other kinds, based on the list size
                            // read before RemoveAt.
                            if ((count == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Exits at once, since the list has shrunk while the loop bound has
                            // not.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Stores the container only; Init runs later, on the first add_ call.
        /// </summary>
        public __BotonesVertical_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Suppresses finalization only; advised helpers are unadvised only by their remove_ calls.
        /// </summary>
        public void Dispose() {
            System.GC.SuppressFinalize(this);
        }
    }
}
