/*
 * Routes .NET event subscriptions to a COM connection point. The constructor keeps the COM object
 * as a connection point container, and the first add_OnNotified looks up the connection point
 * through Init. Each added handler gets its own sink helper, which is advised and stored with its
 * cookie. remove_OnNotified unadvises the matching helper and, once the last one is gone, releases
 * the point so the next add runs Init again. Both accessors lock on this instance.
 */
#pragma warning disable 1591

namespace VB6Comp
{
    #region EventProvider
    internal sealed partial class __NotificationSink_EventProvider : __NotificationSink_Event, System.IDisposable
    {
        /// <summary>
        /// Called lazily under the lock from add_OnNotified; it replaces the helper list with an
        /// empty one.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmpConnectionPoint = null;
            System.Guid tmpIID = new System.Guid(new byte[] { 147, 197, 22, 175, 204, 214, 8, 78, 133, 215, 14, 128, 88, 173, 24, 154 });
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpIID, out tmpConnectionPoint);
            m_ConnectionPoint = tmpConnectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public void add_OnNotified(__NotificationSink_OnNotifiedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();

                __NotificationSink_SinkHelper tmpSinkHelper = new __NotificationSink_SinkHelper();
                int cookie = 0;
                // The cookie Advise returns is the only handle Unadvise accepts, so it is stored
                // on the helper.
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnNotifiedDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
        public void remove_OnNotified(__NotificationSink_OnNotifiedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    // Taken before RemoveAt, so a value of 1 means the helper being removed was
                    // the last one.
                    int helperCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < helperCount; i++)
                    {
                        __NotificationSink_SinkHelper tmpSinkHelper = (__NotificationSink_SinkHelper)m_aEventSinkHelpers[i];
                        // Only the first helper with an equal delegate is removed, so a handler
                        // added twice must be removed twice.
                        if (tmpSinkHelper.m_OnNotifiedDelegate != null && tmpSinkHelper.m_OnNotifiedDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);

                            //  Are there any more delegates?
                            if (helperCount <= 1)
                            {
                                // With no helpers left, the point and the list are dropped to
                                // null, and the next add calls Init again.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public __NotificationSink_EventProvider(object RCWObject)
        {
            // An object that is not a connection point container makes this cast throw.
            m_ConnectionPointContainer =
                (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)RCWObject;
        }

        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        public void Dispose()
        {
            Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    #endregion
}
