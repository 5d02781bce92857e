// Stands in for the OSManager class of the OSMonitor20 COM server, which can't be had here. It
// runs the tasks of tasks.txt, copied beside the program, itself: one record at a fixed short time
// each. The service's state is kept in SharedDataClass, so that it outlives one run of OSRun.
// It is its own connection point for __OSManager, and its events hand their handlers to an
// __OSManager_EventProvider made on itself, as the COM runtime does for a COM object.
namespace OSMonitor20 {
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    public class OSManagerClass : OSManager, IConnectionPointContainer, IConnectionPoint {

        private const int vbObjectError = unchecked((int)0x80040000);
        private const int CONNECT_E_NOCONNECTION = vbObjectError + 0x200;
        // Errors of the stand-in's own; the low byte of each is not 0, as an exit status on Linux
        // keeps only that byte.
        private const int ERC_INVALID_STATE = vbObjectError + 2;
        private const int ERC_UNKNOWN_TASK = vbObjectError + 3;
        private const int ERC_CANCELLED = vbObjectError + 4;
        private const int RECORD_MILLISECONDS = 100;

        private readonly SharedDataClass m_SharedData = new SharedDataClass();
        private readonly __OSManager_Event m_EventProvider;
        private readonly Dictionary<int, __OSManager> m_Sinks = new Dictionary<int, __OSManager>();
        private int m_LastCookie;

        public OSManagerClass() {
            m_EventProvider = new __OSManager_EventProvider(this);
        }

        public OSMgrStateEnum State => m_SharedData.get_State();

        /// <summary>
        /// A running service goes to pause-request, which the running task completes; any other
        /// state goes to paused.
        /// </summary>
        public void Pause() {
            SetState(State == OSMgrStateEnum.osStateRunning ? OSMgrStateEnum.osStatePauseRequest : OSMgrStateEnum.osStatePaused);
            SetPaused(true);
        }

        public void Continue() {
            SetPaused(false);
            SetState(OSMgrStateEnum.osStateIdle);
            foreach (__OSManager sink in Sinks()) sink.Resumed();
        }

        public int RunNow(ref string TaskName, ref string Message) {
            if (State != OSMgrStateEnum.osStateIdle) {
                throw new COMException("Invalid state", ERC_INVALID_STATE);
            }
            int total = Records(TaskName);
            if (total < 0) {
                return Fail(ERC_UNKNOWN_TASK, "Unknown task: " + TaskName, ref Message);
            }
            SetState(OSMgrStateEnum.osStateRunning);
            bool cancel = false;
            string status = "Running " + TaskName;
            for (int record = 1; record <= total && !cancel; record++) {
                Thread.Sleep(RECORD_MILLISECONDS);
                int current = record, count = total;
                foreach (__OSManager sink in Sinks()) {
                    sink.RecordProcessed(ref current, ref count, ref cancel);
                    sink.StatusUpdate(ref status, ref current, ref count, ref cancel);
                }
            }
            if (m_SharedData.get_Paused()) {
                SetState(OSMgrStateEnum.osStatePaused);
                foreach (__OSManager sink in Sinks()) sink.Paused();
            } else {
                SetState(OSMgrStateEnum.osStateIdle);
            }
            if (cancel) {
                return Fail(ERC_CANCELLED, "Task cancelled: " + TaskName, ref Message);
            }
            foreach (__OSManager sink in Sinks()) sink.TaskComplete();
            return 0;
        }

        // The task's number of records, or -1 when tasks.txt doesn't list it.
        private static int Records(string TaskName) {
            string[] task = File.ReadLines(Path.Combine(AppContext.BaseDirectory, "tasks.txt"))
                .Where(line => !line.StartsWith("#"))
                .Select(line => line.Split(' '))
                .FirstOrDefault(fields => fields[0] == TaskName);
            return task == null ? -1 : int.Parse(task[1]);
        }

        private int Fail(int code, string text, ref string Message) {
            Message = text;
            foreach (__OSManager sink in Sinks()) sink.TaskError(ref Message);
            return code;
        }

        private void SetState(OSMgrStateEnum value) => m_SharedData.set_State(ref value);

        private void SetPaused(bool value) => m_SharedData.set_Paused(ref value);

        private __OSManager[] Sinks() {
            lock (m_Sinks) return m_Sinks.Values.ToArray();
        }

        public event __OSManager_TaskCompleteEventHandler TaskComplete {
            add { m_EventProvider.TaskComplete += value; }
            remove { m_EventProvider.TaskComplete -= value; }
        }

        public event __OSManager_TaskErrorEventHandler TaskError {
            add { m_EventProvider.TaskError += value; }
            remove { m_EventProvider.TaskError -= value; }
        }

        public event __OSManager_ShutDownEventHandler ShutDown {
            add { m_EventProvider.ShutDown += value; }
            remove { m_EventProvider.ShutDown -= value; }
        }

        public event __OSManager_StartupEventHandler Startup {
            add { m_EventProvider.Startup += value; }
            remove { m_EventProvider.Startup -= value; }
        }

        public event __OSManager_PausedEventHandler Paused {
            add { m_EventProvider.Paused += value; }
            remove { m_EventProvider.Paused -= value; }
        }

        public event __OSManager_ResumedEventHandler Resumed {
            add { m_EventProvider.Resumed += value; }
            remove { m_EventProvider.Resumed -= value; }
        }

        public event __OSManager_RecordProcessedEventHandler RecordProcessed {
            add { m_EventProvider.RecordProcessed += value; }
            remove { m_EventProvider.RecordProcessed -= value; }
        }

        public event __OSManager_TablePopulateEventHandler TablePopulate {
            add { m_EventProvider.TablePopulate += value; }
            remove { m_EventProvider.TablePopulate -= value; }
        }

        public event __OSManager_StatusUpdateEventHandler StatusUpdate {
            add { m_EventProvider.StatusUpdate += value; }
            remove { m_EventProvider.StatusUpdate -= value; }
        }

        void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) {
            if (riid != typeof(__OSManager).GUID) {
                throw new COMException("No connection point for this interface", CONNECT_E_NOCONNECTION);
            }
            ppCP = this;
        }

        void IConnectionPoint.Advise(object pUnkSink, out int pdwCookie) {
            lock (m_Sinks) {
                pdwCookie = ++m_LastCookie;
                // A sink that does not implement __OSManager throws InvalidCastException in this
                // stub. A standard COM connection point instead fails Advise with
                // CONNECT_E_CANNOTCONNECT.
                m_Sinks.Add(pdwCookie, (__OSManager)pUnkSink);
            }
        }

        void IConnectionPoint.Unadvise(int dwCookie) {
            // An unknown cookie is silently ignored in this stub. A standard COM connection point
            // reports CONNECT_E_NOCONNECTION from Unadvise.
            lock (m_Sinks) m_Sinks.Remove(dwCookie);
        }

        // Not called by the event provider.
        void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => throw new NotImplementedException();

        /// <summary>
        /// Like EnumConnectionPoints, these throw NotImplementedException in this stub. A COM
        /// connection point instead returns its outgoing interface's IID, its container, and an
        /// enumerator of its current connections.
        /// </summary>
        void IConnectionPoint.GetConnectionInterface(out Guid pIID) => throw new NotImplementedException();

        void IConnectionPoint.GetConnectionPointContainer(out IConnectionPointContainer ppCPC) => throw new NotImplementedException();

        void IConnectionPoint.EnumConnections(out IEnumConnections ppEnum) => throw new NotImplementedException();
    }
}
