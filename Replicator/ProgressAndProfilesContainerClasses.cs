/*
 * Declares managed wrappers for two COM classes: a progress reporter and a container of
 * replication profiles. Every method is extern with InternalCall, so the runtime forwards each
 * call to the COM object and no managed body runs. The progress class takes a message and maximum
 * in Start, a current value in SetProgress and a closing message in Finish. The container stores,
 * fetches, deletes and runs ReplicationProfile objects keyed by a string ID, and can raise events
 * through the __ProfilesContainer interface.
 */
namespace Replicator {
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None means no class interface is generated, so callers reach the members
    /// through the implemented interfaces; FCanCreate marks the type as creatable.
    /// </summary>
    [ComImport]
    [GuidAttribute("FC6E4FF2-F6F4-4EB5-AAA2-EC5390CF57A8")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    public class ProgressClass : _Progress, Progress, _IProgress {
        
        /// <summary>
        /// Each parameter is [In][Out] by ref, so the COM side may rewrite the caller's message,
        /// maximum and flag; sMsg crosses as a BSTR. frmParent and CloseAutomatically may be left
        /// out, and CloseAutomatically then defaults to false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Start([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sMsg, [In] [Out] ref double dfMax, [In] [MarshalAs(UnmanagedType.IDispatch)] [Optional] [IDispatchConstant] object frmParent, [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool CloseAutomatically);
        
        /// <summary>
        /// Both arguments are passed by reference and may come back changed after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetProgress([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sMsg, [In] [Out] ref double dfCur);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Finish([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sMsg, [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool EnableClose);
    }

    /// <summary>
    /// The enum has its own GUID and explicit values 0 to 2, so its integers stay fixed for COM
    /// callers.
    /// </summary>
    [GuidAttribute("4ED1C6CC-4ED4-4242-9E7E-1A057AF36386")]
    public enum ProgressStep {
        
        stepStart = 0,
        
        stepStatus = 1,
        
        stepFinish = 2,
    }

    [ComImport]
    [GuidAttribute("98938EDB-F399-47A2-930E-E09D7B3040F9")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [ComSourceInterfaces("Replicator.__ProfilesContainer\0\0")]
    public class ProfilesContainerClass : _ProfilesContainer, ProfilesContainer, __ProfilesContainer_Event {
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809345)]
        public virtual extern void Init([In] [MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ReplicationProfile GetProfile([In] [MarshalAs(UnmanagedType.BStr)] string sProfileID);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809347)]
        public virtual extern void SetProfile([In] [MarshalAs(UnmanagedType.BStr)] string sProfileID, [In] [MarshalAs(UnmanagedType.Interface)] ReplicationProfile RepProf);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809348)]
        public virtual extern void DeleteProfile([In] [MarshalAs(UnmanagedType.BStr)] string sProfileID);
        
        /// <summary>
        /// Execute takes a profile ID, while ExecuteProfile takes a ReplicationProfile object; when
        /// omitted, psSide is psBothSides, fShowProgress is false and frmParent may be left out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809349)]
        public virtual extern bool Execute([In] [MarshalAs(UnmanagedType.BStr)] string sProfileID, [In] [Optional] [DefaultParameterValue(ParamsSide.psBothSides)] ParamsSide psSide, [In] [Optional] [DefaultParameterValue(false)] bool fShowProgress, [In] [MarshalAs(UnmanagedType.IDispatch)] [Optional] [IDispatchConstant] object frmParent);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809350)]
        public virtual extern bool ExecuteProfile([In] [MarshalAs(UnmanagedType.Interface)] ReplicationProfile rp, [In] [Optional] [DefaultParameterValue(ParamsSide.psBothSides)] ParamsSide psSide, [In] [Optional] [DefaultParameterValue(false)] bool fShowProgress, [In] [MarshalAs(UnmanagedType.IDispatch)] [Optional] [IDispatchConstant] object frmParent);
        
        /// <summary>
        /// The result is marshaled as a VARIANT, so the caller gets a plain object and must cast it
        /// to use it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809351)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object CreateProfileIterator();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809352)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HDocBase.Base GetHDocBase();
    }
}
