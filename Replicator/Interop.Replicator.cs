/*
 * Exposes a replication component's COM classes and event sinks to managed code. Each of the three
 * sealed sink helpers implements an event interface. When an event arrives, the matching method
 * passes the same arguments to a delegate held in a public field, and drops the event if that
 * field is null. Parameters passed by ref let a handler write values back to the side that raised
 * the event. IProgressClass and ProfileIteratorClass are ComImport classes with bodiless extern
 * methods, so the runtime sends each call to the underlying COM object.
 */
using System.Runtime.InteropServices;

namespace Replicator
{
    /// <summary>
    /// Sink for the manager's single progress event; one instance holds at most one handler
    /// delegate.
    /// </summary>
    [
      System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden),
      System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)
    ]
    public sealed class __ReplicationManager_SinkHelper : __ReplicationManager
    {
        /// <summary>
        /// Public so code that attaches the sink can set it directly; assigning a new delegate
        /// replaces the old one rather than adding to it.
        /// </summary>
        public __ReplicationManager_ReplicationProgressEventHandler m_ReplicationProgressDelegate;
        /// <summary>
        /// Starts at zero, and nothing in this class reads or changes it afterwards.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Because cancel is passed by ref, a handler that sets it to true changes the value the
        /// raiser sees after the call. With no handler attached, cancel comes back exactly as it
        /// was passed in.
        /// </summary>
        public void ReplicationProgress(ProgressStep step, string message, object details, ref bool cancel)
        {
            // The null check turns an event raised before any handler is attached into a no-op
            // instead of a NullReferenceException.
            if (m_ReplicationProgressDelegate != null)
                m_ReplicationProgressDelegate(step, message, details, ref cancel);
        }

        /// <summary>
        /// Internal, so only this assembly can create sinks; every delegate starts null, so events
        /// are ignored until one is assigned.
        /// </summary>
        internal __ReplicationManager_SinkHelper()
        {
            m_dwCookie = 0;
            m_ReplicationProgressDelegate = null;
        }
    }
}

namespace Replicator
{
    /// <summary>
    /// Sink for the container's two object-request events, each forwarded to its own delegate
    /// field.
    /// </summary>
    [
      System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden),
      System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)
    ]
    public sealed class __ProfilesContainer_SinkHelper : __ProfilesContainer
    {
        public __ProfilesContainer_CurrentObjRequiredEventHandler m_CurrentObjRequiredDelegate;
        public __ProfilesContainer_CurrentObjSetRequiredEventHandler m_CurrentObjSetRequiredDelegate;
        public int m_dwCookie;

        /// <summary>
        /// A handler answers the request by assigning currentObject; if no handler is set, the
        /// string is returned unchanged.
        /// </summary>
        public void CurrentObjRequired(ref string currentObject)
        {
            if (m_CurrentObjRequiredDelegate != null)
                m_CurrentObjRequiredDelegate(ref currentObject);
        }

        /// <summary>
        /// The whole array is passed by ref, so a handler may replace it with a new array, not only
        /// edit its elements.
        /// </summary>
        public void CurrentObjSetRequired(ref string[] currentObjects)
        {
            if (m_CurrentObjSetRequiredDelegate != null)
                m_CurrentObjSetRequiredDelegate(ref currentObjects);
        }

        internal __ProfilesContainer_SinkHelper()
        {
            m_dwCookie = 0;
            m_CurrentObjRequiredDelegate = null;
            m_CurrentObjSetRequiredDelegate = null;
        }
    }
}

namespace Replicator
{
    /// <summary>
    /// Sink for the profile's six events, one delegate field per event; any field left null makes
    /// that event a no-op.
    /// </summary>
    [
      System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden),
      System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)
    ]
    public sealed class __ReplicationProfile_SinkHelper : __ReplicationProfile
    {
        public __ReplicationProfile_ReplicationProgressEventHandler m_ReplicationProgressDelegate;
        public __ReplicationProfile_TransferStartedEventHandler m_TransferStartedDelegate;
        public __ReplicationProfile_TransferRepeatedEventHandler m_TransferRepeatedDelegate;
        public __ReplicationProfile_TransferFailedEventHandler m_TransferFailedDelegate;
        public __ReplicationProfile_CurrentObjRequiredEventHandler m_CurrentObjRequiredDelegate;
        public __ReplicationProfile_CurrentObjSetRequiredEventHandler m_CurrentObjSetRequiredDelegate;
        public int m_dwCookie;

        /// <summary>
        /// Unlike the manager's progress event, this one takes details as a string and a double
        /// progress value and has no ref arguments, so nothing flows back to the raiser.
        /// </summary>
        public void ReplicationProgress(ProgressStep step, string message, string details, double progress)
        {
            if (m_ReplicationProgressDelegate != null)
                m_ReplicationProgressDelegate(step, message, details, progress);
        }

        /// <summary>
        /// All four arguments are by ref, so a handler can rewrite the name, source, target or
        /// count the raiser continues with.
        /// </summary>
        public void TransferStarted(ref string name, ref string source, ref string target, ref int count)
        {
            if (m_TransferStartedDelegate != null)
                m_TransferStartedDelegate(ref name, ref source, ref target, ref count);
        }

        /// <summary>
        /// Same shape and write-back behaviour as TransferStarted, routed to a separate delegate so
        /// the two events can be handled differently.
        /// </summary>
        public void TransferRepeated(ref string name, ref string source, ref string target, ref int count)
        {
            if (m_TransferRepeatedDelegate != null)
                m_TransferRepeatedDelegate(ref name, ref source, ref target, ref count);
        }

        /// <summary>
        /// Adds a leading ref bool ahead of the same four transfer arguments; a handler can set it,
        /// and the raiser sees the new value.
        /// </summary>
        public void TransferFailed(ref bool flag, ref string name, ref string source, ref string target, ref int count)
        {
            if (m_TransferFailedDelegate != null)
                m_TransferFailedDelegate(ref flag, ref name, ref source, ref target, ref count);
        }

        public void CurrentObjRequired(ref string currentObject)
        {
            if (m_CurrentObjRequiredDelegate != null)
                m_CurrentObjRequiredDelegate(ref currentObject);
        }

        public void CurrentObjSetRequired(ref string[] currentObjects)
        {
            if (m_CurrentObjSetRequiredDelegate != null)
                m_CurrentObjSetRequiredDelegate(ref currentObjects);
        }

        /// <summary>
        /// Clears the cookie and all six delegates.
        /// </summary>
        internal __ReplicationProfile_SinkHelper()
        {
            m_dwCookie = 0;
            m_ReplicationProgressDelegate = null;
            m_TransferStartedDelegate = null;
            m_TransferRepeatedDelegate = null;
            m_TransferFailedDelegate = null;
            m_CurrentObjRequiredDelegate = null;
            m_CurrentObjSetRequiredDelegate = null;
        }
    }
}

namespace Replicator
{
    /// <summary>
    /// Managed face of a COM progress object; each extern method is bound to the COM method by its
    /// DispId, so changing those numbers changes which COM method a call reaches.
    /// </summary>
    [
      System.Runtime.InteropServices.ComImport,
      System.Runtime.InteropServices.Guid("E9513978-302C-46B1-8A21-507F998EF179"),
      System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)
    ]
    public class IProgressClass : _IProgress, IProgress
    {
        /// <summary>
        /// sMsg and dfMax are In/Out by ref, so the COM side may change them and the caller sees
        /// the change; frmParent is optional and marshaled as IDispatch, and CloseAutomatically
        /// defaults to false when omitted.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809344)]
        public virtual extern void Start([In, Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sMsg, [In, Out] ref double dfMax,
        [In, Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] [System.Runtime.CompilerServices.IDispatchConstant] object frmParent,
        [In, Out, Optional, System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool CloseAutomatically);

        /// <summary>
        /// Both arguments are by ref, so the caller must pass variables, not literals, even just to
        /// report a value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809345)]
        public virtual extern void SetProgress([In, Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sMsg, [In, Out] ref double dfCur);

        /// <summary>
        /// EnableClose is optional and defaults to false when the caller leaves it out.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809346)]
        public virtual extern void Finish([In, Out, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sMsg, [In, Out, Optional, System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool EnableClose);
    }
}

namespace Replicator
{
    /// <summary>
    /// Server side is 0 and the next two take 1 and 2 implicitly; inserting or reordering members
    /// shifts those numbers and changes what the COM side receives.
    /// </summary>
    [
      System.Runtime.InteropServices.Guid("DB8D3CA7-A14E-45EC-85DE-E6CF26F0B4F7")
    ]
    public enum ParamsSide
    {
        psServerSide = 0,
        psClientSide,
        psBothSides,
    }
}

namespace Replicator
{
    /// <summary>
    /// Managed face of a COM object that walks, adds, updates and deletes profiles in a
    /// ProfilesContainer.
    /// </summary>
    [
      System.Runtime.InteropServices.ComImport,
      System.Runtime.InteropServices.Guid("A6FF354B-E7E4-4CBE-BDD2-A6251C148E71"),
      System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)
    ]
    public class ProfileIteratorClass : _ProfileIterator, ProfileIterator
    {
        /// <summary>
        /// sProfileID and fUpdate are C# optional parameters, so their defaults are filled in at
        /// each call site.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809344)]
        public virtual extern void Initialize(
        [In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ProfilesContainer cont,
        [In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sProfileID = "",
        [In] bool fUpdate = false);

        /// <summary>
        /// The result is marshaled as a COM interface pointer and comes back as a
        /// ReplicationProfile.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809345)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern ReplicationProfile GetNextProfile();

        /// <summary>
        /// A method, not a property, so each check is a fresh call into the COM object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809346)]
        public virtual extern bool EOF();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809347)]
        public virtual extern void AddNewProfile([In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sProfileID,
        [In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ReplicationProfile RepProf,
        [In, Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sDescription);

        /// <summary>
        /// vDescription is marshaled as a VARIANT (UnmanagedType.Struct on an object), so it can
        /// carry a value of any variant-compatible type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809348)]
        public virtual extern void UpdateProfile([In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ReplicationProfile RepProf,
        [In, Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object vDescription);

        /// <summary>
        /// Takes no argument, so which profile it removes is decided by the COM object's own state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809349)]
        public virtual extern void DeleteProfile();

        /// <summary>
        /// A separate explicit call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall), System.Runtime.InteropServices.DispId(1610809350)]
        public virtual extern void CloseIterator();
    }
}
