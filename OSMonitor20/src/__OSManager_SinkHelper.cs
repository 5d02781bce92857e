namespace OSMonitor20 {
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// The sink that __OSManager_EventProvider advises for one handler. It holds that handler in
    /// the field of its event, leaves the others null, and passes each call of __OSManager on to
    /// it. The by-reference arguments are passed through, so the sender reads back what the
    /// handler wrote.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __OSManager_SinkHelper : __OSManager {

        public int m_dwCookie;

        public __OSManager_TaskCompleteEventHandler m_TaskCompleteDelegate;

        public __OSManager_TaskErrorEventHandler m_TaskErrorDelegate;

        public __OSManager_ShutDownEventHandler m_ShutDownDelegate;

        public __OSManager_StartupEventHandler m_StartupDelegate;

        public __OSManager_PausedEventHandler m_PausedDelegate;

        public __OSManager_ResumedEventHandler m_ResumedDelegate;

        public __OSManager_RecordProcessedEventHandler m_RecordProcessedDelegate;

        public __OSManager_TablePopulateEventHandler m_TablePopulateDelegate;

        public __OSManager_StatusUpdateEventHandler m_StatusUpdateDelegate;

        public void TaskComplete() {
            m_TaskCompleteDelegate?.Invoke();
        }

        public void TaskError(ref string Message) {
            m_TaskErrorDelegate?.Invoke(ref Message);
        }

        public void ShutDown(ref string Message) {
            m_ShutDownDelegate?.Invoke(ref Message);
        }

        public void Startup() {
            m_StartupDelegate?.Invoke();
        }

        public void Paused() {
            m_PausedDelegate?.Invoke();
        }

        public void Resumed() {
            m_ResumedDelegate?.Invoke();
        }

        public void RecordProcessed(ref int CurrentRecord, ref int TotalRecords, ref bool bCancelRet) {
            m_RecordProcessedDelegate?.Invoke(ref CurrentRecord, ref TotalRecords, ref bCancelRet);
        }

        public void TablePopulate(ref string Message, ref bool bCancelRet) {
            m_TablePopulateDelegate?.Invoke(ref Message, ref bCancelRet);
        }

        public void StatusUpdate(ref string Message, ref int RecordCount, ref int TotalRecords, ref bool CancelRet) {
            m_StatusUpdateDelegate?.Invoke(ref Message, ref RecordCount, ref TotalRecords, ref CancelRet);
        }
    }
}
