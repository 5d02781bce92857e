/*
 * Imports a dispatch-only COM event interface with nine notifications and presents them to .NET
 * code as events. Because the interface is IDispatch-only, calls arrive identified by DispId, and
 * each one is relayed to the handlers of the event with the same name. Each delegate's parameter
 * list therefore mirrors its interface method exactly. Several notifications pass arguments by
 * reference, so a handler can change a message, count or flag, and the change travels back to the
 * object that raised it.
 */
namespace OSMonitor20 {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// __OSManager Interface
    /// </summary>
    [Guid("4E90330C-4C75-45B0-8C05-CB8FB8EA7A72")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport()]
    public interface __OSManager {
        
        /// <summary>
        /// DispIds 1 to 9 are how the raising object identifies each notification on this
        /// IDispatch-only interface, so a member's DispId must stay paired with the name and
        /// signature it has here.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void TaskComplete();
        
        /// <summary>
        /// Message is a BSTR passed by reference, so a string a handler assigns is marshalled back
        /// to the caller when the handler returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void TaskError([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string Message);
        
        /// <summary>
        /// ShutDown uses the same single in/out string shape as TaskError.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void ShutDown([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string Message);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4)]
        void Startup();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(5)]
        void Paused();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(6)]
        void Resumed();
        
        /// <summary>
        /// All three arguments are in/out. For example, with CurrentRecord 40 and TotalRecords 200,
        /// a handler sees those two values, and whatever it assigns to any of the three arguments
        /// is returned to the source when it finishes.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(7)]
        void RecordProcessed([Out()] [In()] ref int CurrentRecord, [Out()] [In()] ref int TotalRecords, [Out()] [In()] ref bool bCancelRet);
        
        /// <summary>
        /// A message string and a flag, both in/out; whatever the handler leaves in them is what
        /// the source reads back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(8)]
        void TablePopulate([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string Message, [Out()] [In()] ref bool bCancelRet);
        
        /// <summary>
        /// This is the only notification with four in/out arguments: a message, two counts and a
        /// flag, and a handler may overwrite any of them before returning.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(9)]
        void StatusUpdate([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string Message, [Out()] [In()] ref int RecordCount, [Out()] [In()] ref int TotalRecords, [Out()] [In()] ref bool CancelRet);
    }

    /// <summary>
    /// __OSManager_RecordProcessedEventHandler Delegate
    /// </summary>
    [ComVisible(false)]
    public delegate void __OSManager_RecordProcessedEventHandler([Out()] [In()] ref int CurrentRecord, [Out()] [In()] ref int TotalRecords, [Out()] [In()] ref bool bCancelRet);

    /// <summary>
    /// __OSManager_PausedEventHandler Delegate
    /// </summary>
    [ComVisible(false)]
    public delegate void __OSManager_PausedEventHandler();

    /// <summary>
    /// __OSManager_ResumedEventHandler Delegate
    /// </summary>
    [ComVisible(false)]
    public delegate void __OSManager_ResumedEventHandler();

    /// <summary>
    /// __OSManager_StatusUpdateEventHandler Delegate
    /// </summary>
    [ComVisible(false)]
    public delegate void __OSManager_StatusUpdateEventHandler([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string Message, [Out()] [In()] ref int RecordCount, [Out()] [In()] ref int TotalRecords, [Out()] [In()] ref bool CancelRet);

    /// <summary>
    /// __OSManager_TaskCompleteEventHandler Delegate
    /// </summary>
    [ComVisible(false)]
    public delegate void __OSManager_TaskCompleteEventHandler();

    /// <summary>
    /// __OSManager_StartupEventHandler Delegate
    /// </summary>
    [ComVisible(false)]
    public delegate void __OSManager_StartupEventHandler();

    /// <summary>
    /// __OSManager_TaskErrorEventHandler Delegate
    /// </summary>
    [ComVisible(false)]
    public delegate void __OSManager_TaskErrorEventHandler([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string Message);

    /// <summary>
    /// __OSManager_ShutDownEventHandler Delegate
    /// </summary>
    [ComVisible(false)]
    public delegate void __OSManager_ShutDownEventHandler([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string Message);

    /// <summary>
    /// __OSManager_TablePopulateEventHandler Delegate
    /// </summary>
    [ComVisible(false)]
    public delegate void __OSManager_TablePopulateEventHandler([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string Message, [Out()] [In()] ref bool bCancelRet);

    /// <summary>
    /// __OSManager_Event Interface: the events of __OSManager as .NET events. The runtime hands
    /// their handlers to __OSManager_EventProvider, which advises a sink for each.
    /// </summary>
    [ComEventInterface(typeof(__OSManager), typeof(__OSManager_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface __OSManager_Event {

        /// <summary>
        /// Adding or removing a handler here is not implemented by any class in these files; the
        /// runtime routes it to the event provider named on this interface.
        /// </summary>
        event __OSManager_TaskCompleteEventHandler TaskComplete;

        event __OSManager_TaskErrorEventHandler TaskError;

        event __OSManager_ShutDownEventHandler ShutDown;

        event __OSManager_StartupEventHandler Startup;

        event __OSManager_PausedEventHandler Paused;

        event __OSManager_ResumedEventHandler Resumed;

        /// <summary>
        /// RecordProcessed, TablePopulate and StatusUpdate each carry a by-reference flag. When
        /// several handlers are attached, each handler sees the values left by the previous one.
        /// </summary>
        event __OSManager_RecordProcessedEventHandler RecordProcessed;

        event __OSManager_TablePopulateEventHandler TablePopulate;

        event __OSManager_StatusUpdateEventHandler StatusUpdate;
    }
}
