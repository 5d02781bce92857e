/*
 * Declares a COM interface whose four values, State, Paused, ShutDown and ReadConfig, are reached
 * through get_ and set_ method pairs rather than C# properties, and the runtime routes each call
 * to the underlying COM object. Each getter and its setter carry the same DispId, which is how
 * late-bound callers see the pair as a single property.
 */
namespace OSMonitor20 {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// _SharedData Interface
    /// </summary>
    [Guid("2828E973-1C2B-4526-9786-BDCCC1C0654A")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _SharedData {

        /// <summary>
        /// The method is declared without PreserveSig, so a failing HRESULT from the COM object
        /// surfaces as a managed exception rather than a return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027075)]
        OSMonitor20.OSMgrStateEnum get_State();

        /// <summary>
        /// The value is passed by reference in both directions, so callers must supply a variable,
        /// and the object may change that variable during the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027075)]
        void set_State([Out()] [In()] ref OSMonitor20.OSMgrStateEnum value);

        /// <summary>
        /// VariantBool marshals the 16-bit COM boolean, where true is -1 and false is 0, into a
        /// .NET bool; the other boolean accessors here use the same mapping.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [SpecialName]
        [DispId(1745027074)]
        bool get_Paused();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027074)]
        void set_Paused([MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] ref bool value);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [SpecialName]
        [DispId(1745027073)]
        bool get_ShutDown();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027073)]
        void set_ShutDown([MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] ref bool value);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [SpecialName]
        [DispId(1745027072)]
        bool get_ReadConfig();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027072)]
        void set_ReadConfig([MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] ref bool value);
    }
}
