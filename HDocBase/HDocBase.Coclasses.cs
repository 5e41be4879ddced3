// The parts of the HDocBase type library that the declarations name but don't hold: Base's
// coclass (with no COM here, the managed stand-in in stubs/HDocBase, so New Base creates it), the
// UI sink interface, the event interface of BaseClass (empty: the project handles none of its
// events) and the finalizer part of its event provider.
using System.Runtime.InteropServices;

namespace HDocBase
{
    [CoClass(typeof(BaseStandIn))]
    public partial interface Base
    {
    }

    /// <summary>The user interface a Base reports to; the project sets none.</summary>
    [ComImport, Guid("F63F03FE-61E1-4D10-B856-ECFAF58B39CB")]
    public interface IUISink
    {
    }

    [ComEventInterface(typeof(__Base), typeof(__Base_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __Base_Event
    {
    }

    internal sealed partial class __Base_EventProvider
    {
        /// <summary>Disconnects every sink still advised.</summary>
        private void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (__Base_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
