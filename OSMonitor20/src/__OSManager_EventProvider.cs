/*
 * Bridges .NET-style event subscription to a COM connection point, so callers can attach handlers
 * for eight OSManager events. Each add method lazily finds the connection point, creates a sink
 * helper, registers it with Advise and stores the returned cookie. Each remove method finds the
 * first helper holding that exact handler, unregisters it with Unadvise and drops it. All helpers
 * share one list and one connection point, guarded by a lock on this. When the last helper of any
 * kind goes, the connection point is released, and the next add starts over.
 */
using System;
using System.Runtime.InteropServices;
namespace OSMonitor20
{
	internal sealed partial class __OSManager_EventProvider : __OSManager_Event, IDisposable
	{
		/// <summary>
		/// Set only by the constructor and read only by Init to look up the connection point.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Holds every sink helper for all eight event kinds in one list. It is null before the
		/// first add and again after the last remove.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// Null means no connection is open. Every add method tests this field to decide whether
		/// Init must run first.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Finds the connection point for the source interface and starts an empty helper list.
		/// Callers run it under the lock, and only when m_ConnectionPoint is null.
		/// </summary>
		private void Init()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
			// The IID passed to FindConnectionPoint is the Guid attribute of the __OSManager type.
			Guid riid = typeof(__OSManager).GUID;
			m_ConnectionPointContainer.FindConnectionPoint(ref riid, out connectionPoint);
			m_ConnectionPoint = connectionPoint;
			// A new list is needed here because a remove that empties the list also sets it to
			// null.
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// Subscribes one TaskComplete handler through its own sink helper and cookie. Adding the
		/// same handler twice creates two helpers.
		/// </summary>
		public void add_TaskComplete(__OSManager_TaskCompleteEventHandler eventHandler)
		{
			// One lock on this covers every add and remove, because they all touch the same shared
			// list and connection point.
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__OSManager_SinkHelper sinkHelper = new __OSManager_SinkHelper();
				int pdwCookie = 0;
				// Advise runs before the helper is added to the list. If Advise throws, the list
				// is left unchanged.
				m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
				// The cookie is the only key Unadvise accepts later, so each helper keeps its own.
				sinkHelper.m_dwCookie = pdwCookie;
				// Only this delegate slot is filled and the other event slots stay null. That is
				// how each remove method tells which event a helper serves.
				sinkHelper.m_TaskCompleteDelegate = eventHandler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Unsubscribes the first helper whose TaskComplete delegate equals the given handler. An
		/// unknown handler is ignored.
		/// </summary>
		public void remove_TaskComplete(__OSManager_TaskCompleteEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				// Returns at once if no add has run yet, or if everything was already removed.
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				// The count covers helpers of every event kind, not just TaskComplete ones.
				int count = m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__OSManager_SinkHelper sinkHelper = (__OSManager_SinkHelper)m_aEventSinkHelpers[i];
					// Helpers created for other events have a null slot here and are skipped.
					if (sinkHelper.m_TaskCompleteDelegate == null || !sinkHelper.m_TaskCompleteDelegate.Equals(eventHandler))
					{
						continue;
					}
					// The helper leaves the list before Unadvise runs. If Unadvise throws, the
					// entry is already gone.
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					// Teardown depends on the count taken before RemoveAt. With 3 helpers the
					// count is 3, so the connection stays open. With 1 helper the count is 1, so
					// the connection point is released and both fields reset, and the next add
					// calls Init again.
					if (count <= 1)
					{
						if (Marshal.IsComObject(m_ConnectionPoint))
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					// Stops after one match, so a handler added twice needs two removes.
					break;
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a TaskError handler using the same Advise-and-cookie steps as
		/// add_TaskComplete.
		/// </summary>
		public void add_TaskError(__OSManager_TaskErrorEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__OSManager_SinkHelper sinkHelper = new __OSManager_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_TaskErrorDelegate = eventHandler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one TaskError helper, matching only on m_TaskErrorDelegate.
		/// </summary>
		public void remove_TaskError(__OSManager_TaskErrorEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__OSManager_SinkHelper sinkHelper = (__OSManager_SinkHelper)m_aEventSinkHelpers[i];
					if (sinkHelper.m_TaskErrorDelegate == null || !sinkHelper.m_TaskErrorDelegate.Equals(eventHandler))
					{
						continue;
					}
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					// Releases the connection point only when the shared list held a single helper
					// before this removal.
					if (count <= 1)
					{
						if (Marshal.IsComObject(m_ConnectionPoint))
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					break;
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a ShutDown handler. It calls Init first if nothing is connected.
		/// </summary>
		public void add_ShutDown(__OSManager_ShutDownEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__OSManager_SinkHelper sinkHelper = new __OSManager_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_ShutDownDelegate = eventHandler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first ShutDown helper equal to the handler and unadvises its cookie.
		/// </summary>
		public void remove_ShutDown(__OSManager_ShutDownEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__OSManager_SinkHelper sinkHelper = (__OSManager_SinkHelper)m_aEventSinkHelpers[i];
					if (sinkHelper.m_ShutDownDelegate == null || !sinkHelper.m_ShutDownDelegate.Equals(eventHandler))
					{
						continue;
					}
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					if (count <= 1)
					{
						if (Marshal.IsComObject(m_ConnectionPoint))
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					break;
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a Startup handler through a new sink helper, storing the cookie that Advise
		/// returns.
		/// </summary>
		public void add_Startup(__OSManager_StartupEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__OSManager_SinkHelper sinkHelper = new __OSManager_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_StartupDelegate = eventHandler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one Startup helper. The connection point is freed only if it was the last helper
		/// of any kind.
		/// </summary>
		public void remove_Startup(__OSManager_StartupEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__OSManager_SinkHelper sinkHelper = (__OSManager_SinkHelper)m_aEventSinkHelpers[i];
					if (sinkHelper.m_StartupDelegate == null || !sinkHelper.m_StartupDelegate.Equals(eventHandler))
					{
						continue;
					}
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					if (count <= 1)
					{
						if (Marshal.IsComObject(m_ConnectionPoint))
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					break;
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a Paused handler with the same lazy Init and Advise steps.
		/// </summary>
		public void add_Paused(__OSManager_PausedEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__OSManager_SinkHelper sinkHelper = new __OSManager_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_PausedDelegate = eventHandler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one Paused helper, skipping helpers whose Paused slot is null.
		/// </summary>
		public void remove_Paused(__OSManager_PausedEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__OSManager_SinkHelper sinkHelper = (__OSManager_SinkHelper)m_aEventSinkHelpers[i];
					if (sinkHelper.m_PausedDelegate == null || !sinkHelper.m_PausedDelegate.Equals(eventHandler))
					{
						continue;
					}
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					if (count <= 1)
					{
						if (Marshal.IsComObject(m_ConnectionPoint))
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					break;
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a Resumed handler through its own sink helper.
		/// </summary>
		public void add_Resumed(__OSManager_ResumedEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__OSManager_SinkHelper sinkHelper = new __OSManager_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_ResumedDelegate = eventHandler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first Resumed helper that matches and unadvises its cookie.
		/// </summary>
		public void remove_Resumed(__OSManager_ResumedEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__OSManager_SinkHelper sinkHelper = (__OSManager_SinkHelper)m_aEventSinkHelpers[i];
					if (sinkHelper.m_ResumedDelegate == null || !sinkHelper.m_ResumedDelegate.Equals(eventHandler))
					{
						continue;
					}
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					if (count <= 1)
					{
						if (Marshal.IsComObject(m_ConnectionPoint))
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					break;
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a RecordProcessed handler. Each call opens a separate Advise connection.
		/// </summary>
		public void add_RecordProcessed(__OSManager_RecordProcessedEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__OSManager_SinkHelper sinkHelper = new __OSManager_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_RecordProcessedDelegate = eventHandler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one RecordProcessed helper, matching only on m_RecordProcessedDelegate.
		/// </summary>
		public void remove_RecordProcessed(__OSManager_RecordProcessedEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__OSManager_SinkHelper sinkHelper = (__OSManager_SinkHelper)m_aEventSinkHelpers[i];
					if (sinkHelper.m_RecordProcessedDelegate == null || !sinkHelper.m_RecordProcessedDelegate.Equals(eventHandler))
					{
						continue;
					}
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					if (count <= 1)
					{
						if (Marshal.IsComObject(m_ConnectionPoint))
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					break;
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a TablePopulate handler with the shared lazy setup.
		/// </summary>
		public void add_TablePopulate(__OSManager_TablePopulateEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__OSManager_SinkHelper sinkHelper = new __OSManager_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_TablePopulateDelegate = eventHandler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes one TablePopulate helper and releases the connection point if the list had one
		/// entry.
		/// </summary>
		public void remove_TablePopulate(__OSManager_TablePopulateEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__OSManager_SinkHelper sinkHelper = (__OSManager_SinkHelper)m_aEventSinkHelpers[i];
					if (sinkHelper.m_TablePopulateDelegate == null || !sinkHelper.m_TablePopulateDelegate.Equals(eventHandler))
					{
						continue;
					}
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					if (count <= 1)
					{
						if (Marshal.IsComObject(m_ConnectionPoint))
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					break;
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Subscribes a StatusUpdate handler. Its helper joins the same list as every other event.
		/// </summary>
		public void add_StatusUpdate(__OSManager_StatusUpdateEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				__OSManager_SinkHelper sinkHelper = new __OSManager_SinkHelper();
				int pdwCookie = 0;
				m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
				sinkHelper.m_dwCookie = pdwCookie;
				sinkHelper.m_StatusUpdateDelegate = eventHandler;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes the first StatusUpdate helper equal to the handler.
		/// </summary>
		public void remove_StatusUpdate(__OSManager_StatusUpdateEventHandler eventHandler)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers == null)
				{
					return;
				}
				int count = m_aEventSinkHelpers.Count;
				for (int i = 0; i < count; i++)
				{
					__OSManager_SinkHelper sinkHelper = (__OSManager_SinkHelper)m_aEventSinkHelpers[i];
					if (sinkHelper.m_StatusUpdateDelegate == null || !sinkHelper.m_StatusUpdateDelegate.Equals(eventHandler))
					{
						continue;
					}
					m_aEventSinkHelpers.RemoveAt(i);
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					if (count <= 1)
					{
						if (Marshal.IsComObject(m_ConnectionPoint))
						{
							Marshal.ReleaseComObject(m_ConnectionPoint);
						}
						m_ConnectionPoint = null;
						m_aEventSinkHelpers = null;
					}
					break;
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Only stores the container, cast to IConnectionPointContainer. The cast throws if the
		/// object lacks that interface, and no connection point is looked up until the first add.
		/// </summary>
		public __OSManager_EventProvider(object ConnectionPointContainer)
		{
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)ConnectionPointContainer;
		}

		/// <summary>
		/// Runs the class's Finalize cleanup directly, then tells the garbage collector not to run
		/// the finalizer again for this object.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			GC.SuppressFinalize(this);
		}
	}
}
