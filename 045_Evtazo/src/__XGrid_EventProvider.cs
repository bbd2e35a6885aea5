/*
 * Bridges COM connection-point events from a grid object to .NET delegates. The constructor keeps
 * the event source as an IConnectionPointContainer. The first add_ call for any event runs Init,
 * which finds the connection point for one fixed interface id and creates the shared list of sink
 * helpers. Every add_ method advises a new helper that carries just that one delegate and records
 * its cookie. Each remove_ method finds the first helper holding an equal delegate and unadvises
 * it; when that was the last helper, it releases the connection point so the next add starts over.
 * All list and connection-point access runs under a lock on the instance.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;

namespace Evtazo
{
	internal sealed partial class __XGrid_EventProvider : __XGrid_Event, IDisposable
	{
		/// <summary>
		/// Set once by the constructor's cast; Init asks it for the connection point, so it must be
		/// valid before any handler is added.
		/// </summary>
		private IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Holds one helper per successful add_ call, in subscription order. It is null until Init
		/// runs, and null again after the last helper is removed, which every remove_ method reads
		/// as nothing subscribed.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// A null value means not connected: add_ methods test it to decide whether Init must run,
		/// and the last successful removal resets it to null after releasing it.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Called only from add_ methods, while the instance lock is held and m_ConnectionPoint is
		/// null. It safely replaces the list with an empty one because the last removal nulls both
		/// fields together.
		/// </summary>
		private void Init()
		{
			IConnectionPoint result = null;
			// Interface id of the outgoing event interface, built from its 16 bytes;
			// FindConnectionPoint takes it by ref because the COM signature requires that.
			Guid iid = new Guid(new byte[16]
			{
				154, 0, 233, 40, 191, 176, 212, 17, 145, 104,
				0, 128, 173, 136, 128, 21
			});
			// If the container has no such connection point, the COM call fails and the exception
			// leaves the calling add_ method before either field is set.
			m_ConnectionPointContainer.FindConnectionPoint(ref iid, out result);
			// Stored only after the lookup returns, so a failed lookup leaves the provider
			// disconnected and the next add_ call retries Init.
			m_ConnectionPoint = (IConnectionPoint)result;
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Subscribes by giving the connection point a sink object of its own for this one handler.
		/// Adding the same handler twice therefore yields two helpers with two cookies, each
		/// needing its own remove_Click call.
		/// </summary>
		public void add_Click(__XGrid_ClickEventHandler handler)
		{
			// Locking on the instance serializes this method with every other add_ and remove_
			// method, so the null test, Init and the append happen as one step.
			Monitor.Enter(this);
			try
			{
				// Connection is lazy: the first subscription, or the first after everything was
				// removed, creates the connection point and a fresh list.
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				// Advise returns the cookie that identifies this sink; it is kept on the helper
				// because Unadvise later needs exactly this value.
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				// The helper is appended only after Advise returns, so an Advise that throws
				// leaves no helper in the list and the handler unregistered.
				sinkHelper.m_ClickDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				// Released in finally so an exception from Init or Advise does not leave the
				// instance locked.
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes the first helper whose Click delegate equals handler. A null handler, or
		/// one that was never added, changes nothing.
		/// </summary>
		public void remove_Click(__XGrid_ClickEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				// A null list means Init never ran or the last helper was already removed, so
				// there is nothing to unadvise.
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				// count is read before any removal. The loop breaks right after RemoveAt, so it
				// never reads the indices that the removal shifted.
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				// Guards a list that exists but is empty, for example after Init succeeded and
				// Advise then threw; the do-while would otherwise read element 0.
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						// Delegate equality compares target and method, so a new delegate built
						// from the same instance method still matches. The null test passes over
						// helpers whose Click field is unset.
						if (sinkHelper.m_ClickDelegate != null && sinkHelper.m_ClickDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							// The cookie saved at subscription time detaches exactly this sink
							// from the connection point.
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							// count is the size before RemoveAt, so this holds only when the
							// removed helper was the last one. With 3 helpers, count is 3 and the
							// list drops to 2, so the connection point is kept.
							if (count <= 1)
							{
								// Releasing the runtime callable wrapper and nulling both fields
								// returns the provider to its initial state, so the next add_ call
								// runs Init again.
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							// Only the first match is removed; a handler added twice needs two
							// calls.
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Follows the same path as add_Click, but the handler goes into the helper's DblClick
		/// field, which is the field remove_DblClick searches.
		/// </summary>
		public void add_DblClick(__XGrid_DblClickEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				// Every subscription, for whatever event, gets its own Advise on the one shared
				// connection point; with Click and DblClick each added once, the list holds two
				// helpers.
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_DblClickDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Matches only on the DblClick field, so a helper created by add_Click is never removed
		/// here, even if it wraps the same method.
		/// </summary>
		public void remove_DblClick(__XGrid_DblClickEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_DblClickDelegate != null && sinkHelper.m_DblClickDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							// With one Click helper and one DblClick helper, count is 2 here, so
							// removing the DblClick handler leaves the connection point open for
							// the Click sink.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// KeyDown subscription takes the same lock, lazy Init and list as every other add_ method;
		/// only the field that receives the handler differs.
		/// </summary>
		public void add_KeyDown(__XGrid_KeyDownEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_KeyDownDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// If no helper's KeyDown field equals handler, the do-while visits all count entries and
		/// exits with the list and connection unchanged.
		/// </summary>
		public void remove_KeyDown(__XGrid_KeyDownEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_KeyDownDelegate != null && sinkHelper.m_KeyDownDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Once connected, Init is skipped, so KeyPress sinks share the connection point opened by
		/// earlier subscriptions for any event.
		/// </summary>
		public void add_KeyPress(__XGrid_KeyPressEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_KeyPressDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// The scan runs linearly from index 0. With helpers for Click, KeyPress and KeyUp, it
		/// matches index 1, removes it, and the list shrinks to two entries.
		/// </summary>
		public void remove_KeyPress(__XGrid_KeyPressEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_KeyPressDelegate != null && sinkHelper.m_KeyPressDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// If Advise throws, the exception propagates with the list unchanged, and the finally
		/// block still releases the lock.
		/// </summary>
		public void add_KeyUp(__XGrid_KeyUpEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_KeyUpDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// A list that exists but is empty (count 0) skips the loop and keeps the connection point;
		/// only a removal made when count was 1 releases it.
		/// </summary>
		public void remove_KeyUp(__XGrid_KeyUpEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_KeyUpDelegate != null && sinkHelper.m_KeyUpDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Each MouseDown handler gets its own helper, so two different handlers produce two
		/// helpers, two cookies and two list entries.
		/// </summary>
		public void add_MouseDown(__XGrid_MouseDownEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_MouseDownDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removing one of two MouseDown handlers unadvises only the matching helper's cookie and
		/// leaves the other MouseDown sink connected.
		/// </summary>
		public void remove_MouseDown(__XGrid_MouseDownEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_MouseDownDelegate != null && sinkHelper.m_MouseDownDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Each call allocates a helper and makes one COM Advise, so every add/remove pair for
		/// MouseMove costs one Advise and one Unadvise.
		/// </summary>
		public void add_MouseMove(__XGrid_MouseMoveEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_MouseMoveDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Breaking right after the match keeps the loop from reading positions that RemoveAt has
		/// shifted down by one.
		/// </summary>
		public void remove_MouseMove(__XGrid_MouseMoveEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_MouseMoveDelegate != null && sinkHelper.m_MouseMoveDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// The handler is not checked for null; a null handler still gets an advised helper whose
		/// MouseUp field is null, which no remove_MouseUp call can match.
		/// </summary>
		public void add_MouseUp(__XGrid_MouseUpEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_MouseUpDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// After the last helper goes, the list is null, so later remove_ calls for any event
		/// return at the null check without touching COM.
		/// </summary>
		public void remove_MouseUp(__XGrid_MouseUpEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_MouseUpDelegate != null && sinkHelper.m_MouseUpDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Append handlers go through the same connection point that Init found, the one every
		/// other add_ method advises.
		/// </summary>
		public void add_Append(__XGrid_AppendEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_AppendDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Nulls both fields together with the release, keeping the list null whenever the
		/// connection point is null after a call completes.
		/// </summary>
		public void remove_Append(__XGrid_AppendEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_AppendDelegate != null && sinkHelper.m_AppendDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// The helper is appended only after a successful Advise, so list order matches
		/// subscription order across all events.
		/// </summary>
		public void add_CheckRows(__XGrid_CheckRowsEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_CheckRowsDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// With a single CheckRows helper, count is 1: the helper is removed, its sink unadvised
		/// and the connection point released, and a later add_ call reconnects through Init.
		/// </summary>
		public void remove_CheckRows(__XGrid_CheckRowsEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_CheckRowsDelegate != null && sinkHelper.m_CheckRowsDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// ClickButton handlers go into their own helper field, so remove_Click never detaches
		/// them.
		/// </summary>
		public void add_ClickButton(__XGrid_ClickButtonEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_ClickButtonDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Equals on a multicast delegate compares whole invocation lists, so a combined delegate
		/// matches only one built from the same list in the same order.
		/// </summary>
		public void remove_ClickButton(__XGrid_ClickButtonEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_ClickButtonDelegate != null && sinkHelper.m_ClickButtonDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Fetch subscriptions wait on the same instance lock, so a remove_ call on another thread
		/// finishes before this one checks m_ConnectionPoint.
		/// </summary>
		public void add_Fetch(__XGrid_FetchEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_FetchDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unadvise and the release also run under the lock, so no add_ call can slip in between
		/// detaching the last sink and nulling the connection point.
		/// </summary>
		public void remove_Fetch(__XGrid_FetchEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_FetchDelegate != null && sinkHelper.m_FetchDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// The cookie needed for removal is kept only on the helper and never returned to the
		/// caller.
		/// </summary>
		public void add_RequestEdit(__XGrid_RequestEditEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_RequestEditDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Searches by handler rather than by cookie because callers hold only the delegate they
		/// passed to add_RequestEdit.
		/// </summary>
		public void remove_RequestEdit(__XGrid_RequestEditEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_RequestEditDelegate != null && sinkHelper.m_RequestEditDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// A RowChange handler added before any other event triggers Init here, then advises as
		/// usual.
		/// </summary>
		public void add_RowChange(__XGrid_RowChangeEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_RowChangeDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// After adding handler A twice, one call removes index 0 and keeps the connection because
		/// count was 2; a second call removes the remaining helper and releases the connection.
		/// </summary>
		public void remove_RowChange(__XGrid_RowChangeEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_RowChangeDelegate != null && sinkHelper.m_RowChangeDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Same connect-then-advise sequence; the Update handler is stored on the new helper only
		/// after its cookie is known.
		/// </summary>
		public void add_Update(__XGrid_UpdateEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_UpdateDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Helpers for other events stay in the list and remain advised; only the first helper
		/// whose Update field matches is detached.
		/// </summary>
		public void remove_Update(__XGrid_UpdateEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_UpdateDelegate != null && sinkHelper.m_UpdateDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// CellValidate subscriptions share the list with every other event, so they count toward
		/// the total that decides when the connection point is released.
		/// </summary>
		public void add_CellValidate(__XGrid_CellValidateEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__XGrid_SinkHelper sinkHelper = new __XGrid_SinkHelper();
				m_ConnectionPoint.Advise(sinkHelper, out var cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_CellValidateDelegate = handler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removing the last CellValidate handler releases the connection point only when no helper
		/// for any other event remains.
		/// </summary>
		public void remove_CellValidate(__XGrid_CellValidateEventHandler handler)
		{
			Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				int index = 0;
				if (0 < count)
				{
					do
					{
						__XGrid_SinkHelper sinkHelper = (__XGrid_SinkHelper)m_aEventSinkHelpers[index];
						if (sinkHelper.m_CellValidateDelegate != null && sinkHelper.m_CellValidateDelegate.Equals(handler))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
						index++;
					}
					while (index < count);
				}
			}
			finally
			{
				Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Casts the event source at once, so an object that is not a connection-point container
		/// fails here with InvalidCastException; no connection is made until the first add_ call.
		/// </summary>
		public __XGrid_EventProvider(object container)
		{
			m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}

		public void Dispose()
		{
			// Finalize is virtual, so invoking object's Finalize through reflection dispatches to
			// the most derived override this instance's type has.
			typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
			// Stops the garbage collector from running the finalizer again after Dispose has
			// already invoked it.
			GC.SuppressFinalize(this);
		}
	}
}
