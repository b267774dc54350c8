/*
 * Lets managed handlers subscribe to and unsubscribe from fifteen user-input events that a COM
 * object raises through the standard connection-point protocol. The constructor keeps only a weak
 * reference to the container. The first add_ call runs Init, which looks up one connection point
 * by a fixed interface identifier and creates the helper list. Each add_ call advises a new sink
 * helper that carries that single delegate and records its cookie; each remove_ call unadvises the
 * first helper whose field for that event equals the handler. When the last helper is removed, or
 * Dispose or the finalizer runs, the connection point is released and both fields return to null,
 * so a later add_ starts again from Init, with every add_ and remove_ method working under the
 * monitor of this instance.
 */
namespace Inventor
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using System.Collections;
    using System.Runtime.InteropServices.ComTypes;

	internal sealed partial class UserInputEventsSink_EventProvider : Inventor.UserInputEventsSink_Event, System.IDisposable
	{
		/// <summary>
		/// Runs from the add_ methods whenever no connection point is held; it reaches the
		/// container through the weak reference, so the container object must still be reachable
		/// when the first subscription is made.
		/// </summary>
		private void Init()
		{
			IConnectionPointContainer connectionPointContainer =  (IConnectionPointContainer) m_wkConnectionPointContainer.Target;

			// Fixed identifier of the outgoing event interface; FindConnectionPoint matches it
			// against the connection points the container exposes.
			Guid connectionPointGuid = new Guid(new byte[] { 205, 48, 31, 113, 11, 160, 21, 64, 147, 168, 57, 126, 200, 245, 162, 132 });
			IConnectionPoint cp = null;

			// The connection point comes back through cp and is stored, so later add_ calls skip
			// Init for as long as it stays non-null.
			connectionPointContainer.FindConnectionPoint(ref connectionPointGuid, out cp);
			m_ConnectionPoint = cp;

			// Each Init starts an empty list, and every release path nulls the list and the
			// connection point together, so the two are always rebuilt as a pair.
			m_aEventSinkHelpers = new ArrayList();
		}


		/// <summary>
		/// Subscribes one handler. Each call advises a new helper, so adding the same handler twice
		/// gives two helpers, two cookies and two list entries, and two removals are needed to undo
		/// it.
		/// </summary>
		public void add_OnStartCommand ( Inventor.UserInputEventsSink_OnStartCommandEventHandler value )
		{
			// lockTaken becomes true only once Monitor.Enter actually acquires the lock, so the
			// finally block never exits a monitor this thread does not hold.
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				// A null connection point means there was no subscription yet or the last one was
				// removed; Init then recreates both the connection point and the list.
				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				// Advise registers the helper as an event sink and returns a cookie that
				// identifies this one registration; the matching remove_ method later passes that
				// cookie to Unadvise.
				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				// This method sets only the start-command field on the helper, which is what lets
				// remove_OnStartCommand find it by that field alone.
				sinkHelper.m_OnStartCommandDelegate = value;


				// The helper is listed only after Advise returns, so if Advise throws, no entry
				// exists for a helper that was never registered.
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes one handler by scanning the list in insertion order and removing only the
		/// first helper whose start-command delegate equals value. A handler that was never added,
		/// or a null value, changes nothing.
		/// </summary>
		public void remove_OnStartCommand ( Inventor.UserInputEventsSink_OnStartCommandEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				// The list is null before the first add_ and after the last removal; either way
				// there is nothing to unsubscribe.
				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					// count is read before any removal, so the count == 1 test below means this
					// helper was the only entry and the list is now empty.
					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						// Delegate Equals compares target and method, or the whole invocation list
						// for a multicast delegate, so a new but equivalent delegate also matches.
						// Helpers made for other events fail the null check on this field.
						if ( sinkHelper.m_OnStartCommandDelegate != null && (sinkHelper.m_OnStartCommandDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							// The helper has already left the list; its stored cookie tells the
							// connection point which registration to drop.
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							// Example: after two start-command handlers are added, count is 2 when
							// the first is removed, so the connection point stays; removing the
							// second sees count 1 and releases it.
							if ( count == 1 )
							{
								// ReleaseComObject accepts only runtime callable wrappers, hence
								// the IsComObject check before it.
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								// With both fields null, the next add_ call runs Init again and
								// later remove_ calls stop at the null-list check.
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							// Stopping after one match removes one subscription per call; it also
							// prevents the loop from indexing past the end, since it still uses
							// the count taken before RemoveAt.
							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Follows the add_OnStartCommand pattern but fills the activate-command field. Helpers for
		/// every event share this one connection point and one list.
		/// </summary>
		public void add_OnActivateCommand ( Inventor.UserInputEventsSink_OnActivateCommandEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				// Every subscription gets its own cookie from the same connection point, whatever
				// event it is for.
				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnActivateCommandDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Matches only on the activate-command field, so this method cannot unadvise a helper
		/// created for a different event, even when helpers for several events are interleaved in
		/// the list.
		/// </summary>
		public void remove_OnActivateCommand ( Inventor.UserInputEventsSink_OnActivateCommandEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnActivateCommandDelegate != null && (sinkHelper.m_OnActivateCommandDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							// The release test uses the shared list. Example: with one
							// start-command helper and one activate-command helper listed, count
							// is 2, so removing either one keeps the connection point.
							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a terminate-command handler through a helper and cookie of its own.
		/// </summary>
		public void add_OnTerminateCommand ( Inventor.UserInputEventsSink_OnTerminateCommandEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				// The delegate is stored after Advise has returned, so the helper is registered
				// before this field is filled.
				sinkHelper.m_OnTerminateCommandDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first helper whose terminate-command delegate equals value and unadvises it
		/// with the cookie stored at subscription.
		/// </summary>
		public void remove_OnTerminateCommand ( Inventor.UserInputEventsSink_OnTerminateCommandEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnTerminateCommandDelegate != null && (sinkHelper.m_OnTerminateCommandDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							// count is the size before RemoveAt, so 1 means no helper for any
							// event remains and the shared connection point can go.
							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a stop-command handler. Adding the same handler again advises a second helper,
		/// and each one needs its own remove_OnStopCommand call.
		/// </summary>
		public void add_OnStopCommand ( Inventor.UserInputEventsSink_OnStopCommandEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnStopCommandDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Takes the same lock as the add_ methods, so a removal cannot run between another
		/// thread's Advise and its list Add.
		/// </summary>
		public void remove_OnStopCommand ( Inventor.UserInputEventsSink_OnStopCommandEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnStopCommandDelegate != null && (sinkHelper.m_OnStopCommandDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Fills the helper's context-menu-old field, which is separate from the field that
		/// add_OnContextMenu uses.
		/// </summary>
		public void add_OnContextMenuOld ( Inventor.UserInputEventsSink_OnContextMenuOldEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnContextMenuOldDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Only helpers created by add_OnContextMenuOld have this field set, so subscriptions made
		/// through add_OnContextMenu are left alone.
		/// </summary>
		public void remove_OnContextMenuOld ( Inventor.UserInputEventsSink_OnContextMenuOldEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnContextMenuOldDelegate != null && (sinkHelper.m_OnContextMenuOldDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a drag handler. If Init or Advise throws, the finally block still releases the
		/// monitor and no helper is added to the list.
		/// </summary>
		public void add_OnDrag ( Inventor.UserInputEventsSink_OnDragEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnDragDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// A handler that was never added runs the loop to count without a match, leaving the list
		/// and the connection point unchanged.
		/// </summary>
		public void remove_OnDrag ( Inventor.UserInputEventsSink_OnDragEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnDragDelegate != null && (sinkHelper.m_OnDragDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a context-menu handler using the same lazy Init, Advise, record-cookie and
		/// list steps as the other add_ methods.
		/// </summary>
		public void add_OnContextMenu ( Inventor.UserInputEventsSink_OnContextMenuEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnContextMenuDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Example: with three helpers listed and the match at index 1, RemoveAt(1) leaves two
		/// entries; count was 3, so only Unadvise runs and the connection point stays.
		/// </summary>
		public void remove_OnContextMenu ( Inventor.UserInputEventsSink_OnContextMenuEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnContextMenuDelegate != null && (sinkHelper.m_OnContextMenuDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a double-click handler. The lock covers Init as well, so two threads
		/// subscribing at once cannot both create a connection point.
		/// </summary>
		public void add_OnDoubleClick ( Inventor.UserInputEventsSink_OnDoubleClickEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnDoubleClickDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes the earliest matching double-click helper; later duplicates of the same
		/// handler stay advised until further calls remove them.
		/// </summary>
		public void remove_OnDoubleClick ( Inventor.UserInputEventsSink_OnDoubleClickEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnDoubleClickDelegate != null && (sinkHelper.m_OnDoubleClickDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a pre-select handler through a new helper with its own cookie.
		/// </summary>
		public void add_OnPreSelect ( Inventor.UserInputEventsSink_OnPreSelectEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnPreSelectDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Searches only the pre-select field, so a helper whose pre-select field was never set is
		/// skipped through the null check.
		/// </summary>
		public void remove_OnPreSelect ( Inventor.UserInputEventsSink_OnPreSelectEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnPreSelectDelegate != null && (sinkHelper.m_OnPreSelectDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a stop-pre-select handler. Its field is distinct from the pre-select field, so
		/// each event is removed through its own remove_ method.
		/// </summary>
		public void add_OnStopPreSelect ( Inventor.UserInputEventsSink_OnStopPreSelectEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnStopPreSelectDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one stop-pre-select subscription and releases the connection point only if that
		/// leaves the shared list empty.
		/// </summary>
		public void remove_OnStopPreSelect ( Inventor.UserInputEventsSink_OnStopPreSelectEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnStopPreSelectDelegate != null && (sinkHelper.m_OnStopPreSelectDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a select handler. The helper enters the list only once its cookie is recorded.
		/// </summary>
		public void add_OnSelect ( Inventor.UserInputEventsSink_OnSelectEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnSelectDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unadvises with the cookie saved by add_OnSelect, then releases the connection point if
		/// this was the last helper of any event.
		/// </summary>
		public void remove_OnSelect ( Inventor.UserInputEventsSink_OnSelectEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnSelectDelegate != null && (sinkHelper.m_OnSelectDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers an unselect handler with its own helper, cookie and list entry.
		/// </summary>
		public void add_OnUnSelect ( Inventor.UserInputEventsSink_OnUnSelectEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnUnSelectDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// A null value matches nothing, because Equals(null) is false on a non-null delegate.
		/// </summary>
		public void remove_OnUnSelect ( Inventor.UserInputEventsSink_OnUnSelectEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnUnSelectDelegate != null && (sinkHelper.m_OnUnSelectDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a radial marking menu handler through the shared connection point, creating it
		/// through Init first if needed.
		/// </summary>
		public void add_OnRadialMarkingMenu ( Inventor.UserInputEventsSink_OnRadialMarkingMenuEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnRadialMarkingMenuDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first radial marking menu helper equal to value, leaving all other
		/// subscriptions advised.
		/// </summary>
		public void remove_OnRadialMarkingMenu ( Inventor.UserInputEventsSink_OnRadialMarkingMenuEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnRadialMarkingMenuDelegate != null && (sinkHelper.m_OnRadialMarkingMenuDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a linear marking menu handler; every call adds exactly one helper and one
		/// Advise registration.
		/// </summary>
		public void add_OnLinearMarkingMenu ( Inventor.UserInputEventsSink_OnLinearMarkingMenuEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnLinearMarkingMenuDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Mirrors add_OnLinearMarkingMenu: one matching helper is taken out of the list, unadvised
		/// and, when it was the last, followed by the release.
		/// </summary>
		public void remove_OnLinearMarkingMenu ( Inventor.UserInputEventsSink_OnLinearMarkingMenuEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnLinearMarkingMenuDelegate != null && (sinkHelper.m_OnLinearMarkingMenuDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Registers a contextual mini toolbar handler in the same way as the other events.
		/// </summary>
		public void add_OnContextualMiniToolbar ( Inventor.UserInputEventsSink_OnContextualMiniToolbarEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_ConnectionPoint == null )
				{
					Init();
				}

				UserInputEventsSink_SinkHelper sinkHelper = new Inventor.UserInputEventsSink_SinkHelper();
				int cookie = 0;

				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;

				sinkHelper.m_OnContextualMiniToolbarDelegate = value;


				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes one contextual mini toolbar handler; once the list is null, further calls
		/// return without doing anything.
		/// </summary>
		public void remove_OnContextualMiniToolbar ( Inventor.UserInputEventsSink_OnContextualMiniToolbarEventHandler value )
		{
			bool lockTaken = false;
			try
			{
				System.Threading.Monitor.Enter(this, ref lockTaken);

				if ( m_aEventSinkHelpers != null )
				{
					UserInputEventsSink_SinkHelper sinkHelper;
					int n;

					int count = m_aEventSinkHelpers.Count;

					for (n=0; n < count;n++)
					{
						sinkHelper = (UserInputEventsSink_SinkHelper) m_aEventSinkHelpers[n];

						if ( sinkHelper.m_OnContextualMiniToolbarDelegate != null && (sinkHelper.m_OnContextualMiniToolbarDelegate.Equals ( value ) == true))
						{
							m_aEventSinkHelpers.RemoveAt(n);

							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

							if ( count == 1 )
							{
								if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}

							break;
						}
					}
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Holds the container only through a weak reference, so this provider does not keep it
		/// alive. The cast throws InvalidCastException at construction if the object does not
		/// implement IConnectionPointContainer, and nothing is advised until the first add_ call.
		/// </summary>
		public UserInputEventsSink_EventProvider(System.Object container)
		{
			m_wkConnectionPointContainer = new System.WeakReference((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) container);
		}
		
		/// <summary>
		/// Disconnects every helper still advised, releases the connection point and clears the list.
		/// </summary>
		~UserInputEventsSink_EventProvider()
		{
			bool lockTaken = false;
			try
			{
				// Taking the same lock as the add_ and remove_ methods keeps a call made through
				// Dispose from interleaving with a subscription change on another thread.
				System.Threading.Monitor.Enter(this, ref lockTaken);
				// A null connection point means nothing was subscribed or everything was already
				// released, so running this again, or after the last removal, does nothing.
				if ( m_ConnectionPoint != null )
				{
					// The list is non-null whenever the connection point is, because Init sets
					// both and each release path nulls both.
					foreach ( UserInputEventsSink_SinkHelper sinkHelper in m_aEventSinkHelpers )
					{
						// Each remaining helper is unadvised with its own cookie, one registration
						// at a time.
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					}
					if (System.Runtime.InteropServices.Marshal.IsComObject(m_ConnectionPoint)) System.Runtime.InteropServices.Marshal.ReleaseComObject ( m_ConnectionPoint );
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
			finally
			{
				if (lockTaken) System.Threading.Monitor.Exit(this);
			}
		}

		public void Dispose()
		{
			// C# cannot call a destructor directly, so Dispose runs the finalizer body by invoking
			// the declared non-public Finalize method through reflection; that is where the
			// unadvise and release happen.
			typeof(UserInputEventsSink_EventProvider).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.DeclaredOnly).Invoke(this, null);
			// SuppressFinalize then stops the runtime from running the same cleanup a second time
			// when the object is collected.
			System.GC.SuppressFinalize(this);

		}

		/// <summary>
		/// Weak reference to the connection point container given to the constructor; Init reads
		/// its Target each time it runs.
		/// </summary>
		private System.WeakReference	m_wkConnectionPointContainer;
		/// <summary>
		/// One sink helper for each active subscription, in the order the subscriptions were added.
		/// It is null before the first add_ and after a release.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Connection point shared by all fifteen events. Null means Init must run before the next
		/// Advise.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
	}
}
