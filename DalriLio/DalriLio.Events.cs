// The event side of the DalriLio type library that the declarations name but don't hold: the
// event interfaces of the coclasses (empty: the project handles none of their events), the
// delegates of the sink helpers, and the finalizer part of each event provider.
using System.Runtime.InteropServices;

namespace DalriLio
{
    /// <summary>
    /// ComEventInterface ties this event interface to the __DBObject source interface and to
    /// __DBObject_EventProvider, the class that supplies the event add and remove logic for it.
    /// </summary>
    [ComEventInterface(typeof(__DBObject), typeof(__DBObject_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DBObject_Event
    {
    }

    [ComEventInterface(typeof(__DBTree), typeof(__DBTree_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DBTree_Event
    {
    }

    [ComEventInterface(typeof(__HObjSet), typeof(__HObjSet_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __HObjSet_Event
    {
    }

    [ComEventInterface(typeof(__InfoScopeHF), typeof(__InfoScopeHF_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __InfoScopeHF_Event
    {
    }

    /// <summary>
    /// The parameters mirror the ref In/Out signature of __DBObject.ObjKeyModified, so a handler
    /// receives the caller's variables and anything it assigns reaches the COM caller.
    /// </summary>
    [ComVisible(false)]
    public delegate void __DBObject_ObjKeyModifiedEventHandler([In, Out] ref KeyValue PrevKeyValue, [In, Out] ref KeyValue NewKeyValue);

    [ComVisible(false)]
    public delegate void __DBObject_OriginalChangedEventHandler([In, Out] ref VBA.Collection colFields, [In, Out] ref bool fSave);

    [ComVisible(false)]
    public delegate void __DBTree_RefreshEventHandler([In, Out] ref HObject hObj);

    [ComVisible(false)]
    public delegate void __HObjSet_ObjectAddedEventHandler([In, Out] ref DBObject dbo);

    [ComVisible(false)]
    public delegate void __HObjSet_ObjectRemovedEventHandler([In, Out] ref DBObject dbo);

    internal sealed partial class __DBObject_EventProvider
    {
        /// <summary>Disconnects every sink still advised.</summary>
        private void Finalize()
        {
            // Locking the provider keeps the null check and the teardown together, so they cannot
            // interleave with other code that locks this same provider.
            lock (this)
            {
                // A null connection point means there is nothing to disconnect, including after an
                // earlier run of this method has already cleared it.
                if (m_ConnectionPoint == null)
                    return;
                // Each helper's cookie identifies its connection, and every cookie is unadvised
                // before the connection point itself is released.
                foreach (__DBObject_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // ReleaseComObject drops this wrapper's reference to the connection point, and the
                // field is nulled next so it is not used after release.
                Marshal.ReleaseComObject(m_ConnectionPoint);
                // Clearing both fields sends any later call to the early return above.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class __DBTree_EventProvider
    {
        /// <summary>Disconnects every sink still advised.</summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Same teardown as the __DBObject provider, applied to the __DBTree sink helpers.
                foreach (__DBTree_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class __HObjSet_EventProvider
    {
        /// <summary>Disconnects every sink still advised.</summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Same teardown, applied to the __HObjSet sink helpers.
                foreach (__HObjSet_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class __InfoScopeHF_EventProvider
    {
        /// <summary>Disconnects every sink still advised.</summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Same teardown, applied to the __InfoScopeHF sink helpers.
                foreach (__InfoScopeHF_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
