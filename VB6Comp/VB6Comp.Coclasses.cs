// The coclass interfaces and the event interface of the VB6Comp type library that the
// declarations above name but don't hold. With no COM here, each coclass interface names its
// managed stand-in (stubs/VB6Comp), so New VB6Coll and New NotificationSink create it.
using System.Runtime.InteropServices;

namespace VB6Comp
{
    [ComImport]
    [Guid("62641C1E-FC4E-4421-839E-B381A5E246C0")]
    [CoClass(typeof(VB6CollStandIn))]
    public interface VB6Coll : _VB6Coll
    {
    }

    [ComImport]
    [Guid("15AD7AED-C75C-403F-A95C-2344B42D55BD")]
    [CoClass(typeof(NotificationSinkStandIn))]
    public interface NotificationSink : _NotificationSink, __NotificationSink_Event
    {
    }

    [ComEventInterface(typeof(__NotificationSink), typeof(__NotificationSink_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface __NotificationSink_Event
    {
        event __NotificationSink_OnNotifiedEventHandler OnNotified;
    }

    public partial class NotificationSinkClass
    {
        public virtual extern event __NotificationSink_OnNotifiedEventHandler OnNotified;
    }

    internal sealed partial class __NotificationSink_EventProvider
    {
        event __NotificationSink_OnNotifiedEventHandler __NotificationSink_Event.OnNotified
        {
            add { add_OnNotified(value); }
            remove { remove_OnNotified(value); }
        }

        /// <summary>Disconnects every sink still advised, as the provider's finalizer does.</summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (__NotificationSink_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
