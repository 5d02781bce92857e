/*
 * Imports a creatable COM class and its dual interface, whose members take a name, counts and
 * flags, adjust or query a count, and report a handle count and a name. clsIPC shares _clsIPC's
 * Guid and names clsIPCClass as its coclass, so C# code can write new clsIPC() and receive an
 * instance of that class through the same interface identity. clsIPCClass repeats every member as
 * virtual extern, so calls made on the class go straight to the COM object.
 */
namespace OSMonitor20 {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// _clsIPC Interface
    /// </summary>
    [Guid("5E0CBA3C-DD3C-4900-8C2E-5BDA784573C7")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _clsIPC {

        /// <summary>
        /// The getter and setter share one DispId, so late-bound callers see a single property,
        /// while C# sees only the two methods.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [SpecialName]
        [DispId(1745027072)]
        bool get_SemaphoreSecurityEnabled();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027072)]
        void set_SemaphoreSecurityEnabled([MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] ref bool value);
        
        /// <summary>
        /// Returns a VARIANT_BOOL mapped to bool. Every argument is by reference, but on a
        /// COM-imported interface C# lets callers pass plain values without ref.
        /// EnableHandleSecurity may also be omitted, in which case false is sent.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [DispId(1610809350)]
        bool Initialize([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string SemName, [Out()] [In()] ref int SemInitialCount, [Out()] [In()] ref int SemMaxCount, [MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] ref bool SemGlobal, [MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] [Optional] [DefaultParameterValue(false)] ref bool EnableHandleSecurity);
        
        /// <summary>
        /// Takes the same name and global flag as Initialize, both by reference, and answers with a
        /// bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [DispId(1610809353)]
        bool IsSemaphore([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string SemName, [MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] ref bool SemGlobal);
        
        /// <summary>
        /// If IncrementSize is omitted, 1 is sent. RetPreviousVal is in/out, so a caller who passes
        /// a variable can read back whatever the object writes into it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [DispId(1610809354)]
        bool Increment([Out()] [In()] [Optional] [DefaultParameterValue(1)] ref int IncrementSize, [Out()] [In()] [Optional] ref int RetPreviousVal);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [DispId(1610809355)]
        bool Decrement();
        
        /// <summary>
        /// The Query methods take no arguments and return a plain int. Because PreserveSig is
        /// absent, a failing HRESULT is raised as an exception instead of being returned.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809356)]
        int QueryCurrentValue();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809357)]
        int QueryMaxValue();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809358)]
        int QueryHandleCount();
        
        /// <summary>
        /// BStr marshalling turns the returned COM string into a .NET string, and the runtime
        /// releases the BSTR after copying it.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809359)]
        string QueryName();
    }
    
    /// <summary>
    /// clsIPC Class
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("9DE950DF-3F23-489F-871F-05165F08ABF7")]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class clsIPCClass : _clsIPC, clsIPC {

        /// <summary>
        /// With ClassInterfaceType.None and ComImport, the class exposes no interface of its own.
        /// Each extern member below must keep the same DispId and marshalling as its _clsIPC
        /// counterpart, or calls through the class and through the interface would behave
        /// differently.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [SpecialName]
        [DispId(1745027072)]
        public virtual extern bool get_SemaphoreSecurityEnabled();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027072)]
        public virtual extern void set_SemaphoreSecurityEnabled([MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] ref bool value);
        
        /// <summary>
        /// Mirrors _clsIPC.Initialize, including EnableHandleSecurity defaulting to false, so code
        /// holding a clsIPCClass reference uses the same call shape.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [DispId(1610809350)]
        public virtual extern bool Initialize([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string SemName, [Out()] [In()] ref int SemInitialCount, [Out()] [In()] ref int SemMaxCount, [MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] ref bool SemGlobal, [MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] [Optional] [DefaultParameterValue(false)] ref bool EnableHandleSecurity);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [DispId(1610809353)]
        public virtual extern bool IsSemaphore([MarshalAs(UnmanagedType.BStr)] [Out()] [In()] ref string SemName, [MarshalAs(UnmanagedType.VariantBool)] [Out()] [In()] ref bool SemGlobal);
        
        /// <summary>
        /// IncrementSize keeps its default of 1 here as well; removing that DefaultParameterValue
        /// would change what calls that omit it send through the class.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [DispId(1610809354)]
        public virtual extern bool Increment([Out()] [In()] [Optional] [DefaultParameterValue(1)] ref int IncrementSize, [Out()] [In()] [Optional] ref int RetPreviousVal);
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [DispId(1610809355)]
        public virtual extern bool Decrement();
        
        /// <summary>
        /// Each Query method returns the int that the COM object reports, with no arguments
        /// marshalled.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809356)]
        public virtual extern int QueryCurrentValue();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809357)]
        public virtual extern int QueryMaxValue();
        
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809358)]
        public virtual extern int QueryHandleCount();
        
        /// <summary>
        /// The return MarshalAs attribute comes before MethodImpl here, unlike most other members;
        /// the order of attributes has no effect.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809359)]
        public virtual extern string QueryName();
    }
    
    /// <summary>
    /// clsIPC Class
    /// </summary>
    [Guid("5E0CBA3C-DD3C-4900-8C2E-5BDA784573C7")]
    [CoClass(typeof(clsIPCClass))]
    [ComImport()]
    public interface clsIPC : _clsIPC {
    }
}
