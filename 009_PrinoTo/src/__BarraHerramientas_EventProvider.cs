/*
 * Lets .NET handlers subscribe to toolbar events raised by a COM object, through one COM
 * connection point. The constructor keeps the object as an IConnectionPointContainer, and nothing
 * connects until the first add_ call runs Init, which looks up the connection point by a fixed
 * interface GUID and creates the helper list. Each add_ method advises a new sink helper, stores
 * the returned cookie and the handler in one delegate field of that helper, and appends it to the
 * list. Each remove_ method unadvises the first helper holding an equal delegate of its kind; when
 * that helper was the last one, it releases the connection point and clears both fields so a later
 * add starts again through Init. Every add and remove method locks on the instance with Monitor,
 * so registrations from several threads are serialized.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Threading;

namespace PrinoTo
{
	/// <summary>
	/// There are fifteen add/remove pairs, one per event kind, all following the same pattern. A
	/// sink helper carries exactly one handler, so the list holds one helper per registration
	/// rather than one per event kind. Registering the same handler twice creates two helpers and
	/// two advisories, and each remove takes out only one of them.
	/// </summary>
	internal sealed class __BarraHerramientas_EventProvider : __BarraHerramientas_Event, IDisposable
	{
		/// <summary>
		/// This is set only by the constructor. It is read only by Init, to find the connection
		/// point again after a full release.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Holds the helpers in the order they were advised. It is null before the first add and
		/// after the last remove, and it is always null or non-null together with
		/// m_ConnectionPoint.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// A null value means nothing is connected yet or the connection was released; each add_
		/// method tests it to decide whether Init must run first.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// This is called only from the add_ methods, while they hold the lock and
		/// m_ConnectionPoint is null. If FindConnectionPoint throws, m_ConnectionPoint stays null,
		/// the caller's finally still exits the lock, and the next add tries again.
		/// </summary>
		private void Init()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
			// This fixed 16-byte value is the interface ID of the outgoing event interface that
			// the connection point is looked up by; the sink helper must implement that interface
			// for Advise to accept it.
			Guid guid = new Guid(new byte[] {8, 187, 32, 132, 76, 233, 211, 17, 151, 117, 0, 128, 200, 123, 85, 20});
			m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)connectionPoint;
			// A fresh list is safe here because Init runs only when the connection point is null,
			// and the remove methods null the list at the same moment, so no advised helper is
			// dropped.
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Builds a new sink helper, advises it so the COM object starts calling it, and stores the
		/// handler in m_MouseDownDelegate so that helper's mouse-down calls can reach the handler.
		/// </summary>
		public void add_MouseDown(__BarraHerramientas_MouseDownEventHandler handler)
		{
			// The lock covers the Init check as well, so two threads adding at once cannot both
			// find a null connection point and look it up twice.
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					// Advise returns a cookie that identifies this one subscription on the
					// connection point; remove_MouseDown needs it later to unadvise exactly this
					// helper.
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_MouseDownDelegate = handler;
					// The helper is appended only after Advise returned. If Advise throws, the
					// helper is not kept and the list is unchanged.
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Finds the first helper whose mouse-down delegate equals the handler, unadvises it by its
		/// cookie and drops it from the list. A handler that was never added, or was already
		/// removed, matches nothing and leaves all state unchanged.
		/// </summary>
		public void remove_MouseDown(__BarraHerramientas_MouseDownEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					// A null list means no handler is registered, so the method returns without
					// making any COM call.
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					// The count is read once before the loop. That is enough because the loop
					// breaks right after RemoveAt and never reads the shrunken list again.
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						// Helpers created by the other add_ methods leave this field null, so they
						// are skipped. Delegate equality compares target and method, so a new
						// delegate built from the same method on the same object still matches.
						if (barraHerramientas_SinkHelper.m_MouseDownDelegate != null && barraHerramientas_SinkHelper.m_MouseDownDelegate.Equals(handler))
						{
							// The helper is removed from the list before Unadvise. If Unadvise
							// then throws, the helper is already gone from the list while the COM
							// object may still hold it.
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							// The count was taken before removal, so count <= 1 means the list is
							// now empty. For example, with one handler count is 1 and the
							// connection is released; with two handlers count is 2 and the
							// connection stays.
							if (count <= 1)
							{
								// This drops the runtime callable wrapper's reference to the
								// connection point. Clearing both fields afterward lets the next
								// add_ call run Init and look it up again from the container.
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This is the same registration as add_MouseDown, but the handler goes into
		/// m_MouseMoveDelegate. Because each registration needs its own Advise call and cookie,
		/// adding and removing move handlers often means a COM round trip every time.
		/// </summary>
		public void add_MouseMove(__BarraHerramientas_MouseMoveEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_MouseMoveDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This mirrors remove_MouseDown but matches on m_MouseMoveDelegate. Helpers registered for
		/// other events are skipped even when they hold the same target object.
		/// </summary>
		public void remove_MouseMove(__BarraHerramientas_MouseMoveEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						// Only helpers created by add_MouseMove have this field set, so a
						// mouse-move handler can never unadvise a helper that belongs to another
						// event.
						if (barraHerramientas_SinkHelper.m_MouseMoveDelegate != null && barraHerramientas_SinkHelper.m_MouseMoveDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a mouse-up handler the same way and stores it in m_MouseUpDelegate. The
		/// cookie written to the helper is the only link between this list entry and the
		/// subscription on the COM side.
		/// </summary>
		public void add_MouseUp(__BarraHerramientas_MouseUpEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_MouseUpDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Removes one mouse-up registration. If other helpers are still in the list, the
		/// connection point stays alive even though none of them may handle mouse-up.
		/// </summary>
		public void remove_MouseUp(__BarraHerramientas_MouseUpEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_MouseUpDelegate != null && barraHerramientas_SinkHelper.m_MouseUpDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_LeeTablaDesdeCeroDelegate. Like every add_ method, it may
		/// be the call that connects for the first time, so it can throw from Init as well as from
		/// Advise.
		/// </summary>
		public void add_LeeTablaDesdeCero(__BarraHerramientas_LeeTablaDesdeCeroEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_LeeTablaDesdeCeroDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Removes the first matching LeeTablaDesdeCero registration; a second registration of the
		/// same handler stays advised until this is called again.
		/// </summary>
		public void remove_LeeTablaDesdeCero(__BarraHerramientas_LeeTablaDesdeCeroEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_LeeTablaDesdeCeroDelegate != null && barraHerramientas_SinkHelper.m_LeeTablaDesdeCeroDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_DesplegarDelegate, following the same lock, Init, Advise
		/// and append order as the other add_ methods.
		/// </summary>
		public void add_Desplegar(__BarraHerramientas_DesplegarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_DesplegarDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This finds the Desplegar registration with a linear search by index, which is why only
		/// the first match is taken out before the break.
		/// </summary>
		public void remove_Desplegar(__BarraHerramientas_DesplegarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_DesplegarDelegate != null && barraHerramientas_SinkHelper.m_DesplegarDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_LimpiarDelegate. The lock is released in the finally
		/// block, so a failed Advise leaves the provider usable.
		/// </summary>
		public void add_Limpiar(__BarraHerramientas_LimpiarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_LimpiarDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Removes one Limpiar registration. When it was the only helper left, this call also
		/// releases the shared connection point used by every other event kind.
		/// </summary>
		public void remove_Limpiar(__BarraHerramientas_LimpiarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_LimpiarDelegate != null && barraHerramientas_SinkHelper.m_LimpiarDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_RefrescarDelegate, creating a separate helper and cookie
		/// even when the same target object has already subscribed to other events.
		/// </summary>
		public void add_Refrescar(__BarraHerramientas_RefrescarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_RefrescarDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Removes the first Refrescar registration. The unlocked return paths still go through the
		/// finally block, so the Monitor is always exited.
		/// </summary>
		public void remove_Refrescar(__BarraHerramientas_RefrescarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_RefrescarDelegate != null && barraHerramientas_SinkHelper.m_RefrescarDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_BorrarDelegate in the same way as the other add_ methods.
		/// </summary>
		public void add_Borrar(__BarraHerramientas_BorrarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_BorrarDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This removes one Borrar registration, and it does nothing when the list was never
		/// created or has already been cleared.
		/// </summary>
		public void remove_Borrar(__BarraHerramientas_BorrarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_BorrarDelegate != null && barraHerramientas_SinkHelper.m_BorrarDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_GrabarDelegate; the stored cookie comes from this call's
		/// Advise, not from any earlier registration.
		/// </summary>
		public void add_Grabar(__BarraHerramientas_GrabarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_GrabarDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Removes one Grabar registration and unadvises it using the cookie recorded when that
		/// helper was added.
		/// </summary>
		public void remove_Grabar(__BarraHerramientas_GrabarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_GrabarDelegate != null && barraHerramientas_SinkHelper.m_GrabarDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_PrincipioDelegate. As with every event kind, the helper
		/// joins the single shared list.
		/// </summary>
		public void add_Principio(__BarraHerramientas_PrincipioEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_PrincipioDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Removes the first Principio registration. The position it held in the list does not
		/// matter, because lookups scan the whole list.
		/// </summary>
		public void remove_Principio(__BarraHerramientas_PrincipioEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_PrincipioDelegate != null && barraHerramientas_SinkHelper.m_PrincipioDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_AnteriorDelegate, connecting first through Init if no
		/// handler of any kind is currently registered.
		/// </summary>
		public void add_Anterior(__BarraHerramientas_AnteriorEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_AnteriorDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This removes one Anterior registration by delegate equality and releases the connection
		/// only when it empties the list.
		/// </summary>
		public void remove_Anterior(__BarraHerramientas_AnteriorEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_AnteriorDelegate != null && barraHerramientas_SinkHelper.m_AnteriorDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_SiguienteDelegate, following the same steps under the same
		/// instance lock.
		/// </summary>
		public void add_Siguiente(__BarraHerramientas_SiguienteEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_SiguienteDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This removes one Siguiente registration. A null handler never matches, because Equals on
		/// a stored non-null delegate returns false for null.
		/// </summary>
		public void remove_Siguiente(__BarraHerramientas_SiguienteEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_SiguienteDelegate != null && barraHerramientas_SinkHelper.m_SiguienteDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_FinalDelegate.
		/// </summary>
		public void add_Final(__BarraHerramientas_FinalEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_FinalDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Removes the first Final registration and unadvises it from the connection point.
		/// </summary>
		public void remove_Final(__BarraHerramientas_FinalEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_FinalDelegate != null && barraHerramientas_SinkHelper.m_FinalDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_CerrarDelegate, using the same pattern as the other add_
		/// methods.
		/// </summary>
		public void add_Cerrar(__BarraHerramientas_CerrarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_CerrarDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Removes one Cerrar registration; releasing the connection here affects subscriptions for
		/// every event kind only because the list is already empty at that point.
		/// </summary>
		public void remove_Cerrar(__BarraHerramientas_CerrarEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_CerrarDelegate != null && barraHerramientas_SinkHelper.m_CerrarDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This registers a handler in m_AyudaDelegate and is the last of the fifteen add_ methods.
		/// </summary>
		public void add_Ayuda(__BarraHerramientas_AyudaEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				try
				{
					if (m_ConnectionPoint == null)
					{
						Init();
					}
					__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = new __BarraHerramientas_SinkHelper();
					int dwCookie = 0;
					m_ConnectionPoint.Advise(barraHerramientas_SinkHelper, out dwCookie);
					barraHerramientas_SinkHelper.m_dwCookie = dwCookie;
					barraHerramientas_SinkHelper.m_AyudaDelegate = handler;
					m_aEventSinkHelpers.Add(barraHerramientas_SinkHelper);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// This removes one Ayuda registration with the same search, unadvise and release-on-empty
		/// steps as every other remove_ method.
		/// </summary>
		public void remove_Ayuda(__BarraHerramientas_AyudaEventHandler handler)
		{
			Monitor.Enter(this);
			checked
			{
				int count;
				try
				{
					if (m_aEventSinkHelpers == null)
					{
						return;
					}
					count = m_aEventSinkHelpers.Count;
					int num = 0;
					if (0 >= count)
					{
						return;
					}
					do
					{
						__BarraHerramientas_SinkHelper barraHerramientas_SinkHelper = (__BarraHerramientas_SinkHelper)m_aEventSinkHelpers[num];
						if (barraHerramientas_SinkHelper.m_AyudaDelegate != null && barraHerramientas_SinkHelper.m_AyudaDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(num);
							m_ConnectionPoint.Unadvise(barraHerramientas_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						num++;
					}
					while (num < count);
				}
				finally
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The cast throws InvalidCastException if the object does not implement
		/// IConnectionPointContainer. No connection is made here; that waits for the first add_
		/// call.
		/// </summary>
		public __BarraHerramientas_EventProvider(object container)
		{
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
		}

		/// <summary>
		/// This leaves the advised helpers and the connection point untouched; they are released
		/// only when the remove_ methods take out the last helper.
		/// </summary>
		public void Dispose()
		{
		}
	}
}
