/*
 * Links .NET handlers for the BackgroundProcessing event to a COM object through its connection
 * point. Each added handler gets its own sink helper, which is advised on the connection point and
 * kept in a list with its cookie. Removal unadvises the matching helper. The connection point is
 * looked up lazily on the first add and released after the last removal. Both paths lock on the
 * provider instance.
 */
namespace HDocBase
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed partial class __Base_EventProvider : __Base_Event, IDisposable
    {
        private IConnectionPoint m_ConnectionPoint;
        private IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;

        private void Init()
        {
            IConnectionPoint ppCP = null;
            Guid g = new Guid(new byte[] { 
                150, 0xda, 0x33, 0x16, 0x19, 0x36, 0xb2, 0x48, 0x83, 100, 
                0xa8, 0x16, 0xd6, 0xc9, 0x4c, 0xd3
             });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out ppCP);
            this.m_ConnectionPoint = ppCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public void add_BackgroundProcessing(__Base_BackgroundProcessingEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // The connection point is null before first use and after the last removal, so
                // Init runs again and builds a fresh list.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __Base_SinkHelper item = new __Base_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(item, out cookie);
                // Unadvise accepts only the cookie returned by Advise, so it is stored with the
                // helper.
                item.m_dwCookie = cookie;
                item.m_BackgroundProcessingDelegate = handler;
                this.m_aEventSinkHelpers.Add(item);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public __Base_EventProvider(object ConnectedObject)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) ConnectedObject;
        }

        public void Dispose()
        {
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        public void remove_BackgroundProcessing(__Base_BackgroundProcessingEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __Base_SinkHelper helper = (__Base_SinkHelper) this.m_aEventSinkHelpers[i];
                        // Delegate equality picks the first helper whose handler matches, so a
                        // handler added twice needs two removals.
                        if ((helper.m_BackgroundProcessingDelegate != null) && helper.m_BackgroundProcessingDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Count was read before RemoveAt. With one helper, count is 1, so the
                            // connection point is released and the state cleared. With two, count
                            // is 2 and only the matching helper is removed.
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                return;
                            }
                            break;
                        }
                    }
                    return;
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }
}
