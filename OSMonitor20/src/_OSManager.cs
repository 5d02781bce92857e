/*
 * Declares the manager's COM contract for managed callers: a read-only State, Pause, Continue and
 * RunNow, all dispatched to the COM object rather than run in managed code. OSManager joins
 * _OSManager with the event interface and names OSManagerClass as its coclass, so "new
 * OSManager()" creates an OSManagerClass. One reference then gives both the calls and the events.
 * RunNow marshals TaskName and Message as BSTRs in both directions, so the callee can overwrite
 * either string.
 */
namespace OSMonitor20 {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// _OSManager Interface
    /// </summary>
    [Guid("1D718012-B83C-4784-84F9-7EB82D68CA3F")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _OSManager {

        /// <summary>
        /// The property and its getter carry the same dispatch id, so a late-bound property read
        /// and the interface call reach the same member.
        /// </summary>
        [DispId(1745027072)]
        OSMonitor20.OSMgrStateEnum State {
            // InternalCall with MethodCodeType.Runtime gives these members no managed body; each
            // call goes through COM interop to the object.
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(1745027072)]
            get;
        }

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809344)]
        void Pause();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809345)]
        void Continue();

        /// <summary>
        /// Returns 0 when the task ran. A nonzero result is the failure code, and Message then
        /// holds its text.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809346)]
        int RunNow([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string TaskName, [MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string Message);
    }
    
    /// <summary>
    /// OSManager Class
    /// </summary>
    [Guid("1D718012-B83C-4784-84F9-7EB82D68CA3F")]
    [CoClass(typeof(OSManagerClass))]
    [ComImport()]
    public interface OSManager : _OSManager, __OSManager_Event {
    }
}
