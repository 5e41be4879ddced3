// The parts of the Replicator type library that the declarations name but don't hold: the
// coclass interfaces (with no COM here, ReplicationProfile names its managed stand-in in
// stubs/Replicator, so New ReplicationProfile creates it), _Progress, the profile's event
// interface, the event interfaces of the coclasses (empty: the project handles none of their
// events), the delegates of the sink helpers and the finalizer part of each event provider.
using System.Runtime.InteropServices;

namespace Replicator
{
    /// <summary>
    /// The CoClass attribute makes new ReplicationProfile() construct ReplicationProfileStandIn and
    /// hand it back as this interface. Inheriting the event interface as well lets callers reach
    /// the methods and the events through one type.
    /// </summary>
    [ComImport, Guid("9E43EABF-B9E5-45EF-914C-33C8ABCD46C7"), CoClass(typeof(ReplicationProfileStandIn))]
    public interface ReplicationProfile : _ReplicationProfile, __ReplicationProfile_Event
    {
    }

    /// <summary>
    /// Same pairing for the container: new ProfilesContainer() constructs ProfilesContainerClass.
    /// </summary>
    [ComImport, Guid("11F4C2ED-F115-45B0-83D0-DB0D9C031C08"), CoClass(typeof(ProfilesContainerClass))]
    public interface ProfilesContainer : _ProfilesContainer, __ProfilesContainer_Event
    {
    }

    [ComImport, Guid("30239A91-419A-4A0C-A6B5-94DA40A6C6C1"), CoClass(typeof(ProfileIteratorClass))]
    public interface ProfileIterator : _ProfileIterator
    {
    }

    [ComImport, Guid("5C9BB1D9-415B-405C-85AA-1BF776C643A3"), CoClass(typeof(IProgressClass))]
    public interface IProgress : _IProgress
    {
    }

    /// <summary>
    /// Carries the same Guid as _Progress below, so both names describe one COM identity.
    /// </summary>
    [ComImport, Guid("4D345E70-FBEF-47AD-8284-CE067D8D1BCD"), CoClass(typeof(ProgressClass))]
    public interface Progress : _Progress
    {
    }

    /// <summary>The progress dialog's default interface: the members of _IProgress.</summary>
    [ComImport, Guid("4D345E70-FBEF-47AD-8284-CE067D8D1BCD")]
    [TypeLibType((short)4304)]
    public interface _Progress : _IProgress
    {
    }

    /// <summary>The profile's outgoing events, as its sink helper receives them.</summary>
    [ComImport, Guid("8978D010-913C-478A-A491-F6F424882E1B")]
    [TypeLibType((short)4240), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __ReplicationProfile
    {
        /// <summary>
        /// The source calls through IDispatch, so it finds each member by DispId, not by position.
        /// Changing a DispId stops that event from arriving.
        /// </summary>
        [PreserveSig, DispId(1)]
        void ReplicationProgress([In] ProgressStep step, [In, MarshalAs(UnmanagedType.BStr)] string message, [In, MarshalAs(UnmanagedType.BStr)] string details, [In] double progress);

        /// <summary>
        /// Every argument is In and Out, so a handler can change the strings and the count and the
        /// source reads the new values back after the call.
        /// </summary>
        [PreserveSig, DispId(2)]
        void TransferStarted([In, Out, MarshalAs(UnmanagedType.BStr)] ref string name, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string source, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string target, [In, Out] ref int count);

        [PreserveSig, DispId(3)]
        void TransferRepeated([In, Out, MarshalAs(UnmanagedType.BStr)] ref string name, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string source, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string target, [In, Out] ref int count);

        /// <summary>
        /// Same as the transfer events above, with an extra ref bool ahead of them that also goes
        /// back to the source.
        /// </summary>
        [PreserveSig, DispId(4)]
        void TransferFailed([In, Out] ref bool flag, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string name, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string source, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string target, [In, Out] ref int count);

        [PreserveSig, DispId(5)]
        void CurrentObjRequired([In, Out, MarshalAs(UnmanagedType.BStr)] ref string currentObject);

        /// <summary>
        /// Unlike the other string parameters, this one has no MarshalAs, so default array
        /// marshalling applies.
        /// </summary>
        [PreserveSig, DispId(6)]
        void CurrentObjSetRequired([In, Out] ref string[] currentObjects);
    }

    /// <summary>
    /// Ties the event interface to its source interface and to the provider class. Subscribing to
    /// one of its events calls that provider's add_ method, and unsubscribing calls its remove_
    /// method.
    /// </summary>
    [ComEventInterface(typeof(__ReplicationProfile), typeof(__ReplicationProfile_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __ReplicationProfile_Event
    {
    }

    [ComEventInterface(typeof(__ProfilesContainer), typeof(__ProfilesContainer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __ProfilesContainer_Event
    {
    }

    [ComEventInterface(typeof(__ReplicationManager), typeof(__ReplicationManager_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __ReplicationManager_Event
    {
    }

    /// <summary>
    /// The parameter lists of these delegates must match the source interfaces the sink helpers
    /// receive, including the ref parameters, or the changed values cannot flow back.
    /// </summary>
    [ComVisible(false)]
    public delegate void __ProfilesContainer_CurrentObjRequiredEventHandler([In, Out] ref string sCurObjID);

    /// <summary>
    /// The arguments are passed by value, so anything a handler assigns to them stays local.
    /// </summary>
    [ComVisible(false)]
    public delegate void __ReplicationProfile_ReplicationProgressEventHandler(ProgressStep step, string message, string details, double progress);

    [ComVisible(false)]
    public delegate void __ReplicationProfile_TransferStartedEventHandler([In, Out] ref string name, [In, Out] ref string source, [In, Out] ref string target, [In, Out] ref int count);

    [ComVisible(false)]
    public delegate void __ReplicationProfile_TransferRepeatedEventHandler([In, Out] ref string name, [In, Out] ref string source, [In, Out] ref string target, [In, Out] ref int count);

    [ComVisible(false)]
    public delegate void __ReplicationProfile_TransferFailedEventHandler([In, Out] ref bool flag, [In, Out] ref string name, [In, Out] ref string source, [In, Out] ref string target, [In, Out] ref int count);

    [ComVisible(false)]
    public delegate void __ReplicationProfile_CurrentObjRequiredEventHandler([In, Out] ref string currentObject);

    internal sealed partial class __ReplicationManager_EventProvider
    {
        /// <summary>Disconnects every sink still advised.</summary>
        private void Finalize()
        {
            // Takes the same monitor as the add and remove methods, which use Monitor.Enter(this),
            // so cleanup cannot interleave with a subscription change.
            lock (this)
            {
                // Null before any add, after the last remove, or after an earlier cleanup. This
                // makes a second call, such as Dispose followed by finalization, a no-op.
                if (m_ConnectionPoint == null)
                    return;
                // Each helper holds its own Advise cookie, so every one is unadvised separately.
                foreach (__ReplicationManager_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Releases the connection point obtained in Init once no sinks remain on it.
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                // With both fields null, a later add runs Init again and reconnects.
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class __ProfilesContainer_EventProvider
    {
        /// <summary>Disconnects every sink still advised.</summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // The list holds helpers for both container events, so handlers of either kind are
                // disconnected here.
                foreach (__ProfilesContainer_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class __ReplicationProfile_EventProvider
    {
        /// <summary>Disconnects every sink still advised.</summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // One list holds helpers for all six profile events, so every subscriber of any of
                // them is disconnected in one pass.
                foreach (__ReplicationProfile_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                // Clearing the list makes later remove calls skip their search.
                m_aEventSinkHelpers = null;
            }
        }
    }
}
