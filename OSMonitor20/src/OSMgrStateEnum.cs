/*
 * Manager states that _OSManager.State returns; COM clients receive the explicit numbers, so those
 * values must stay fixed.
 */
namespace OSMonitor20 {
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// OSMgrStateEnum Enumeration
    /// </summary>
    [Guid("90F335A4-7324-48D3-A652-CEBAE39FC649")]
    public enum OSMgrStateEnum {
        
        osStateIdle = 0,
        
        osStateRunning = 1,
        
        osStatePaused = 2,
        
        osStatePauseRequest = 3,
    }
}
