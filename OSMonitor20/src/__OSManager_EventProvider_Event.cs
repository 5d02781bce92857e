/*
 * Completes the event provider. Each event of __OSManager_Event gets explicit add and remove
 * accessors that pass the delegate to the matching add_ or remove_ method. Finalize undoes every
 * advise that is still open in one step.
 */
using System;
using System.Runtime.InteropServices;
namespace OSMonitor20
{
	internal sealed partial class __OSManager_EventProvider
	{
		/// <summary>
		/// These are explicit interface implementations, so the events are reachable only through
		/// an __OSManager_Event reference, such as the field OSManagerClass keeps. Adding the same
		/// delegate twice creates two sinks.
		/// </summary>
		event __OSManager_TaskCompleteEventHandler __OSManager_Event.TaskComplete
		{
			add { add_TaskComplete(value); }
			remove { remove_TaskComplete(value); }
		}

		event __OSManager_TaskErrorEventHandler __OSManager_Event.TaskError
		{
			add { add_TaskError(value); }
			remove { remove_TaskError(value); }
		}

		event __OSManager_ShutDownEventHandler __OSManager_Event.ShutDown
		{
			add { add_ShutDown(value); }
			remove { remove_ShutDown(value); }
		}

		event __OSManager_StartupEventHandler __OSManager_Event.Startup
		{
			add { add_Startup(value); }
			remove { remove_Startup(value); }
		}

		event __OSManager_PausedEventHandler __OSManager_Event.Paused
		{
			add { add_Paused(value); }
			remove { remove_Paused(value); }
		}

		event __OSManager_ResumedEventHandler __OSManager_Event.Resumed
		{
			add { add_Resumed(value); }
			remove { remove_Resumed(value); }
		}

		event __OSManager_RecordProcessedEventHandler __OSManager_Event.RecordProcessed
		{
			add { add_RecordProcessed(value); }
			remove { remove_RecordProcessed(value); }
		}

		event __OSManager_TablePopulateEventHandler __OSManager_Event.TablePopulate
		{
			add { add_TablePopulate(value); }
			remove { remove_TablePopulate(value); }
		}

		event __OSManager_StatusUpdateEventHandler __OSManager_Event.StatusUpdate
		{
			add { add_StatusUpdate(value); }
			remove { remove_StatusUpdate(value); }
		}

		/// <summary>
		/// Called by Dispose: unadvises every sink still listed and lets go of the connection
		/// point, as the last remove does. A plain method, as Dispose can't call a destructor.
		/// </summary>
		public void Finalize()
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				// A null connection point means nothing is attached or teardown has already run. A
				// second Dispose returns here.
				if (m_ConnectionPoint == null)
				{
					return;
				}
				// Each cookie from Advise is released in list order while the lock is held, so no
				// add or remove can change the list during the loop.
				foreach (__OSManager_SinkHelper sinkHelper in m_aEventSinkHelpers)
				{
					m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
				}
				if (Marshal.IsComObject(m_ConnectionPoint))
				{
					Marshal.ReleaseComObject(m_ConnectionPoint);
				}
				m_ConnectionPoint = null;
				// This leaves the same state as the last remove, so a later add runs Init and
				// advises again.
				m_aEventSinkHelpers = null;
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
	}
}
