/*
 * Bridges COM connection-point events to .NET delegates for four COM event sources, with one
 * provider class per source wrapping the runtime callable wrapper passed to its constructor. Each
 * add_ method looks up the connection point lazily on first use, wraps the handler in a new sink
 * helper, registers that sink with Advise and keeps it, together with its cookie, in a list. Each
 * remove_ method finds the first sink holding an equal delegate and unadvises it with the stored
 * cookie. When that sink was the last one, it releases the connection point and clears the list,
 * so the next add starts over through Init. All add and remove calls on one provider lock on the
 * provider itself, so they run one at a time and share one connection point and one sink list
 * across every event kind of that class.
 */
using System;

namespace DalriLio
{
    internal sealed partial class __InfoScopeHF_EventProvider : __InfoScopeHF_Event, IDisposable
    {
        ////Reference to IConnectionPointContainer object
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        ////List of event sinks.
        private System.Collections.ArrayList m_aEventSinkHelpers;

        ////Reference to IConnectionPoint object
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        ////Helper function to initialize IConnectionPoint
        private void Init()
        {
            // Only reached from add_RefreshView, while the provider's lock is held and
            // m_ConnectionPoint is null: either on the first subscription or after the last sink
            // was removed.
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
            System.Guid g;
            // This is the interface ID handed to FindConnectionPoint to choose which outgoing
            // interface of the container to connect to. Advise accepts a sink only if it
            // implements the interface this ID names.
            g = new System.Guid(0xD2236853, 0x2ADA, 0x4106, 0x90, 0x8E, 0xAD, 0x50, 0xFD, 0x0D, 0x74, 0x73);
            // A failing HRESULT surfaces as an exception here, before any field is assigned.
            // m_ConnectionPoint then stays null and the next add call retries the lookup.
            m_ConnectionPointContainer.FindConnectionPoint( ref g, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            // A fresh list is made each time the connection point is looked up again, matching
            // remove_RefreshView, which nulls both fields together.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
            return;
        }

        ////Adds a new delegate to the list
        public  void add_RefreshView (__InfoScopeHF_RefreshViewEventHandler handler)
        {
            // Locking on this serializes every add and remove on this provider, since they all
            // read and replace the same fields. The finally block releases the lock even when Init
            // or Advise throws.
            System.Threading.Monitor.Enter(this);
            try
            {
                ////Call Init if IConnectionPoint is not yet initialized
                if (m_ConnectionPoint == null)
                   Init();
                // Each subscription gets its own sink, so adding the same handler twice creates
                // two sinks and two Advise registrations, and it must be removed twice.
                __InfoScopeHF_SinkHelper sinkObject = new __InfoScopeHF_SinkHelper();
                sinkObject.m_dwCookie = 0;
                // Advise returns the cookie that identifies this registration, written straight
                // into the sink so the remove method can pass it to Unadvise. If Advise throws,
                // the sink is never added to the list.
                m_ConnectionPoint.Advise(sinkObject, out sinkObject.m_dwCookie);

                // A null handler is accepted here, but its sink can never be matched by
                // remove_RefreshView, whose search skips sinks with a null delegate.
                sinkObject.m_RefreshViewDelegate = handler;
                m_aEventSinkHelpers.Add( sinkObject);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        ////Removes the delegate from the list
        public  void remove_RefreshView (__InfoScopeHF_RefreshViewEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
               // The list is null before the first add and after the last sink was removed; the
               // call then does nothing.
               if (m_aEventSinkHelpers != null)
               {

                  // size is the count before removal. The loop leaves by break right after
                  // RemoveAt, so the shifted indices are never read.
                  int size = m_aEventSinkHelpers.Count;

                  for (int index=0; index < size; index++)
                  {
                     __InfoScopeHF_SinkHelper sinkObject = (__InfoScopeHF_SinkHelper)m_aEventSinkHelpers[index];
                     // Delegate equality compares target and method rather than reference, so a
                     // separately created delegate for the same method still matches. Only the
                     // first match is removed.
                     if ((sinkObject.m_RefreshViewDelegate != null) && sinkObject.m_RefreshViewDelegate.Equals(handler))
                     {
                        m_aEventSinkHelpers.RemoveAt(index);
                        // The cookie stored by add_RefreshView tells the connection point which
                        // registration to drop.
                        m_ConnectionPoint.Unadvise(sinkObject.m_dwCookie);
                        // size still counts the sink just removed, so this holds only when that
                        // sink was the last one. For example, with two sinks the first removal
                        // sees size 2 and keeps the connection point, and the second sees size 1
                        // and releases it.
                        if (size <= 1)
                        {
                           // Releasing the wrapper and nulling both fields returns the provider to
                           // its starting state. A later add_RefreshView therefore runs Init again
                           // and looks up a fresh connection point.
                           System.Runtime.InteropServices.Marshal.ReleaseComObject (m_ConnectionPoint);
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
            return;
        }

        ////Class Constructor
        public __InfoScopeHF_EventProvider( Object RCWObject)
        {
             // Casting the wrapper queries the COM object for IConnectionPointContainer and throws
             // InvalidCastException if it is not supported. No connection point is looked up until
             // the first add.
             m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer  )RCWObject;
        }

        ////Calls finalize to proplerly dispose object
        ////and supress finalization.
        ////So that garbage collector doesn't need to finalize.
        public void Dispose()
        {
           // Finalize is called directly here. SuppressFinalize then tells the garbage collector
           // not to run a finalizer for this instance as well.
           Finalize();
           System.GC.SuppressFinalize(this);
        }
    }
    internal sealed partial class __DBObject_EventProvider : __DBObject_Event, IDisposable
    {
        ////Reference to IConnectionPointContainer object
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        ////List of event sinks.
        private System.Collections.ArrayList m_aEventSinkHelpers;

        ////Reference to IConnectionPoint object
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        ////Helper function to initialize IConnectionPoint
        private void Init()
        {
            // Same lazy lookup as in the other providers, but here one connection point serves all
            // five event kinds of this class.
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
            System.Guid g;
            // Interface ID of the outgoing interface this provider subscribes to. The sink helper
            // must implement that interface for Advise to accept it.
            g = new System.Guid(0x5A68C9BA, 0x64DE, 0x485B, 0x8B, 0x79, 0x40, 0xAC, 0x90, 0xF5, 0xC3, 0x16);
            // If the lookup throws, m_ConnectionPoint stays null and the next add_ call of any
            // event kind retries it.
            m_ConnectionPointContainer.FindConnectionPoint( ref g, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            // This single list holds the sinks for every event kind of this provider, each sink
            // carrying the delegate of the kind it was added for.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
            return;
        }

        ////Adds a new delegate to the list
        public  void add_NotifyFollows (__DBObject_NotifyFollowsEventHandler handler)
        {
            // This lock is shared by all ten add and remove methods of this class, so
            // subscriptions to different event kinds never interleave.
            System.Threading.Monitor.Enter(this);
            try
            {
                ////Call Init if IConnectionPoint is not yet initialized
                if (m_ConnectionPoint == null)
                   Init();
                __DBObject_SinkHelper sinkObject = new __DBObject_SinkHelper();
                sinkObject.m_dwCookie = 0;
                // Each subscription, of any kind, is a separate Advise registration with its own
                // cookie, so the connection point sees one sink per handler, not one per event
                // kind.
                m_ConnectionPoint.Advise(sinkObject, out sinkObject.m_dwCookie);

                // Only the NotifyFollows delegate is set here, so remove_NotifyFollows matches
                // this sink through that field alone.
                sinkObject.m_NotifyFollowsDelegate = handler;
                m_aEventSinkHelpers.Add( sinkObject);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        ////Removes the delegate from the list
        public  void remove_NotifyFollows (__DBObject_NotifyFollowsEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
               // Returns without effect when nothing is subscribed to any event kind of this
               // provider.
               if (m_aEventSinkHelpers != null)
               {

                  // This count spans sinks of all five event kinds, not only NotifyFollows sinks.
                  int size = m_aEventSinkHelpers.Count;

                  for (int index=0; index < size; index++)
                  {
                     __DBObject_SinkHelper sinkObject = (__DBObject_SinkHelper)m_aEventSinkHelpers[index];
                     // The null check skips sinks with no NotifyFollows handler, such as those
                     // created by the other add_ methods.
                     if ((sinkObject.m_NotifyFollowsDelegate != null) && sinkObject.m_NotifyFollowsDelegate.Equals(handler))
                     {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(sinkObject.m_dwCookie);
                        // Because size spans all event kinds, the connection point is released
                        // only when the removed sink was the last of any kind. After
                        // add_NotifyFollows and add_ObjDeleted, removing the NotifyFollows handler
                        // sees size 2 and keeps it; removing the ObjDeleted handler then sees size
                        // 1 and releases it.
                        if (size <= 1)
                        {
                           // After this, the next add_ call of any kind runs Init again.
                           System.Runtime.InteropServices.Marshal.ReleaseComObject (m_ConnectionPoint);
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
            return;
        }

        ////Adds a new delegate to the list
        public  void add_ObjDeleted (__DBObject_ObjDeletedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                ////Call Init if IConnectionPoint is not yet initialized
                if (m_ConnectionPoint == null)
                   Init();
                __DBObject_SinkHelper sinkObject = new __DBObject_SinkHelper();
                sinkObject.m_dwCookie = 0;
                // The cookie written here is what remove_ObjDeleted later hands to Unadvise.
                m_ConnectionPoint.Advise(sinkObject, out sinkObject.m_dwCookie);

                sinkObject.m_ObjDeletedDelegate = handler;
                m_aEventSinkHelpers.Add( sinkObject);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        ////Removes the delegate from the list
        public  void remove_ObjDeleted (__DBObject_ObjDeletedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
               if (m_aEventSinkHelpers != null)
               {

                  int size = m_aEventSinkHelpers.Count;

                  for (int index=0; index < size; index++)
                  {
                     __DBObject_SinkHelper sinkObject = (__DBObject_SinkHelper)m_aEventSinkHelpers[index];
                     // Matches only sinks holding an ObjDeleted handler equal to the one given.
                     // The first match is removed, so a handler added twice needs two calls.
                     if ((sinkObject.m_ObjDeletedDelegate != null) && sinkObject.m_ObjDeletedDelegate.Equals(handler))
                     {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(sinkObject.m_dwCookie);
                        if (size <= 1)
                        {
                           System.Runtime.InteropServices.Marshal.ReleaseComObject (m_ConnectionPoint);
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
            return;
        }

        ////Adds a new delegate to the list
        public  void add_ObjAttrsModified (__DBObject_ObjAttrsModifiedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                ////Call Init if IConnectionPoint is not yet initialized
                if (m_ConnectionPoint == null)
                   Init();
                __DBObject_SinkHelper sinkObject = new __DBObject_SinkHelper();
                sinkObject.m_dwCookie = 0;
                // If Advise throws, the new sink is dropped, finally releases the lock and the
                // list is left unchanged.
                m_ConnectionPoint.Advise(sinkObject, out sinkObject.m_dwCookie);

                sinkObject.m_ObjAttrsModifiedDelegate = handler;
                m_aEventSinkHelpers.Add( sinkObject);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        ////Removes the delegate from the list
        public  void remove_ObjAttrsModified (__DBObject_ObjAttrsModifiedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
               if (m_aEventSinkHelpers != null)
               {

                  int size = m_aEventSinkHelpers.Count;

                  for (int index=0; index < size; index++)
                  {
                     __DBObject_SinkHelper sinkObject = (__DBObject_SinkHelper)m_aEventSinkHelpers[index];
                     if ((sinkObject.m_ObjAttrsModifiedDelegate != null) && sinkObject.m_ObjAttrsModifiedDelegate.Equals(handler))
                     {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(sinkObject.m_dwCookie);
                        // Same shared-count rule: the connection point is released only if no sink
                        // of any kind remains after this removal.
                        if (size <= 1)
                        {
                           System.Runtime.InteropServices.Marshal.ReleaseComObject (m_ConnectionPoint);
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
            return;
        }

        ////Adds a new delegate to the list
        public  void add_ObjKeyModified (__DBObject_ObjKeyModifiedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                ////Call Init if IConnectionPoint is not yet initialized
                if (m_ConnectionPoint == null)
                   Init();
                __DBObject_SinkHelper sinkObject = new __DBObject_SinkHelper();
                sinkObject.m_dwCookie = 0;
                m_ConnectionPoint.Advise(sinkObject, out sinkObject.m_dwCookie);

                sinkObject.m_ObjKeyModifiedDelegate = handler;
                m_aEventSinkHelpers.Add( sinkObject);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        ////Removes the delegate from the list
        public  void remove_ObjKeyModified (__DBObject_ObjKeyModifiedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
               if (m_aEventSinkHelpers != null)
               {

                  int size = m_aEventSinkHelpers.Count;

                  for (int index=0; index < size; index++)
                  {
                     __DBObject_SinkHelper sinkObject = (__DBObject_SinkHelper)m_aEventSinkHelpers[index];
                     // Equality is by target and method, so a delegate created separately for the
                     // same method and target removes this sink.
                     if ((sinkObject.m_ObjKeyModifiedDelegate != null) && sinkObject.m_ObjKeyModifiedDelegate.Equals(handler))
                     {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(sinkObject.m_dwCookie);
                        if (size <= 1)
                        {
                           System.Runtime.InteropServices.Marshal.ReleaseComObject (m_ConnectionPoint);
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
            return;
        }

        ////Adds a new delegate to the list
        public  void add_OriginalChanged (__DBObject_OriginalChangedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                ////Call Init if IConnectionPoint is not yet initialized
                if (m_ConnectionPoint == null)
                   Init();
                __DBObject_SinkHelper sinkObject = new __DBObject_SinkHelper();
                sinkObject.m_dwCookie = 0;
                m_ConnectionPoint.Advise(sinkObject, out sinkObject.m_dwCookie);

                sinkObject.m_OriginalChangedDelegate = handler;
                m_aEventSinkHelpers.Add( sinkObject);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        ////Removes the delegate from the list
        public  void remove_OriginalChanged (__DBObject_OriginalChangedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
               if (m_aEventSinkHelpers != null)
               {

                  int size = m_aEventSinkHelpers.Count;

                  for (int index=0; index < size; index++)
                  {
                     __DBObject_SinkHelper sinkObject = (__DBObject_SinkHelper)m_aEventSinkHelpers[index];
                     if ((sinkObject.m_OriginalChangedDelegate != null) && sinkObject.m_OriginalChangedDelegate.Equals(handler))
                     {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(sinkObject.m_dwCookie);
                        if (size <= 1)
                        {
                           System.Runtime.InteropServices.Marshal.ReleaseComObject (m_ConnectionPoint);
                           m_ConnectionPoint = null;
                           // Clearing the list here drops no live registrations, because the only
                           // sink it held was just unadvised.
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
            return;
        }

        ////Class Constructor
        public __DBObject_EventProvider( Object RCWObject)
        {
             // Only the container is kept; the connection point itself is fetched on the first
             // add_ call of any event kind.
             m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer  )RCWObject;
        }

        ////Calls finalize to proplerly dispose object
        ////and supress finalization.
        ////So that garbage collector doesn't need to finalize.
        public void Dispose()
        {
           // Same disposal sequence as the other providers: the direct Finalize call comes first,
           // then finalization is suppressed.
           Finalize();
           System.GC.SuppressFinalize(this);
        }
    }
    internal sealed partial class __HObjSet_EventProvider : __HObjSet_Event, IDisposable
    {
        ////Reference to IConnectionPointContainer object
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        ////List of event sinks.
        private System.Collections.ArrayList m_aEventSinkHelpers;

        ////Reference to IConnectionPoint object
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        ////Helper function to initialize IConnectionPoint
        private void Init()
        {
            // Lazy lookup shared by the ObjectAdded and ObjectRemoved subscriptions; it runs under
            // the caller's lock.
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
            System.Guid g;
            // Interface ID naming which outgoing interface of the container this provider connects
            // to.
            g = new System.Guid(0x77FE9F53, 0x429C, 0x4246, 0xB7, 0x63, 0x25, 0x41, 0x6B, 0xD2, 0x74, 0x5B);
            m_ConnectionPointContainer.FindConnectionPoint( ref g, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
            return;
        }

        ////Adds a new delegate to the list
        public  void add_ObjectAdded (__HObjSet_ObjectAddedEventHandler handler)
        {
            // One lock per provider instance covers both event kinds, so adding an ObjectAdded
            // handler cannot overlap removing an ObjectRemoved handler on the shared fields.
            System.Threading.Monitor.Enter(this);
            try
            {
                ////Call Init if IConnectionPoint is not yet initialized
                if (m_ConnectionPoint == null)
                   Init();
                __HObjSet_SinkHelper sinkObject = new __HObjSet_SinkHelper();
                sinkObject.m_dwCookie = 0;
                // The cookie comes from this Advise call and is the only link between this sink
                // and its registration.
                m_ConnectionPoint.Advise(sinkObject, out sinkObject.m_dwCookie);

                sinkObject.m_ObjectAddedDelegate = handler;
                m_aEventSinkHelpers.Add( sinkObject);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        ////Removes the delegate from the list
        public  void remove_ObjectAdded (__HObjSet_ObjectAddedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
               if (m_aEventSinkHelpers != null)
               {

                  // Counts ObjectAdded and ObjectRemoved sinks together.
                  int size = m_aEventSinkHelpers.Count;

                  for (int index=0; index < size; index++)
                  {
                     __HObjSet_SinkHelper sinkObject = (__HObjSet_SinkHelper)m_aEventSinkHelpers[index];
                     if ((sinkObject.m_ObjectAddedDelegate != null) && sinkObject.m_ObjectAddedDelegate.Equals(handler))
                     {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(sinkObject.m_dwCookie);
                        // With one ObjectAdded and one ObjectRemoved handler, removing either one
                        // keeps the connection point alive. Only the second removal, which sees
                        // size 1, releases it.
                        if (size <= 1)
                        {
                           System.Runtime.InteropServices.Marshal.ReleaseComObject (m_ConnectionPoint);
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
            return;
        }

        ////Adds a new delegate to the list
        public  void add_ObjectRemoved (__HObjSet_ObjectRemovedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                ////Call Init if IConnectionPoint is not yet initialized
                if (m_ConnectionPoint == null)
                   Init();
                __HObjSet_SinkHelper sinkObject = new __HObjSet_SinkHelper();
                sinkObject.m_dwCookie = 0;
                m_ConnectionPoint.Advise(sinkObject, out sinkObject.m_dwCookie);

                sinkObject.m_ObjectRemovedDelegate = handler;
                m_aEventSinkHelpers.Add( sinkObject);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        ////Removes the delegate from the list
        public  void remove_ObjectRemoved (__HObjSet_ObjectRemovedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
               if (m_aEventSinkHelpers != null)
               {

                  int size = m_aEventSinkHelpers.Count;

                  for (int index=0; index < size; index++)
                  {
                     __HObjSet_SinkHelper sinkObject = (__HObjSet_SinkHelper)m_aEventSinkHelpers[index];
                     // Sinks added for ObjectAdded hold no ObjectRemoved handler and are skipped
                     // by this check.
                     if ((sinkObject.m_ObjectRemovedDelegate != null) && sinkObject.m_ObjectRemovedDelegate.Equals(handler))
                     {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(sinkObject.m_dwCookie);
                        // Counts sinks of both kinds, so the connection point survives while any
                        // ObjectAdded sink remains.
                        if (size <= 1)
                        {
                           System.Runtime.InteropServices.Marshal.ReleaseComObject (m_ConnectionPoint);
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
            return;
        }

        ////Class Constructor
        public __HObjSet_EventProvider( Object RCWObject)
        {
             // Throws when the COM object does not expose IConnectionPointContainer; nothing else
             // is set up until the first add.
             m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer  )RCWObject;
        }

        ////Calls finalize to proplerly dispose object
        ////and supress finalization.
        ////So that garbage collector doesn't need to finalize.
        public void Dispose()
        {
           Finalize();
           System.GC.SuppressFinalize(this);
        }
    }
    internal sealed partial class __DBTree_EventProvider : __DBTree_Event, IDisposable
    {
        ////Reference to IConnectionPointContainer object
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        ////List of event sinks.
        private System.Collections.ArrayList m_aEventSinkHelpers;

        ////Reference to IConnectionPoint object
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        ////Helper function to initialize IConnectionPoint
        private void Init()
        {
            // With a single event kind, the connection point here is held only while at least one
            // Refresh handler is subscribed.
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
            System.Guid g;
            // Interface ID passed to FindConnectionPoint to select the outgoing interface this
            // provider uses.
            g = new System.Guid(0x544F1A83, 0x411B, 0x4BE7, 0xBB, 0x0B, 0x3C, 0xC7, 0x9F, 0x84, 0x55, 0xEA);
            m_ConnectionPointContainer.FindConnectionPoint( ref g, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
            return;
        }

        ////Adds a new delegate to the list
        public  void add_Refresh (__DBTree_RefreshEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                ////Call Init if IConnectionPoint is not yet initialized
                if (m_ConnectionPoint == null)
                   Init();
                __DBTree_SinkHelper sinkObject = new __DBTree_SinkHelper();
                sinkObject.m_dwCookie = 0;
                // Init must have produced a connection point before Advise runs, which is why the
                // null check above sits inside the same lock.
                m_ConnectionPoint.Advise(sinkObject, out sinkObject.m_dwCookie);

                sinkObject.m_RefreshDelegate = handler;
                m_aEventSinkHelpers.Add( sinkObject);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        ////Removes the delegate from the list
        public  void remove_Refresh (__DBTree_RefreshEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
               if (m_aEventSinkHelpers != null)
               {

                  int size = m_aEventSinkHelpers.Count;

                  for (int index=0; index < size; index++)
                  {
                     __DBTree_SinkHelper sinkObject = (__DBTree_SinkHelper)m_aEventSinkHelpers[index];
                     // A Refresh handler that was never added, or null, matches nothing and leaves
                     // the list untouched.
                     if ((sinkObject.m_RefreshDelegate != null) && sinkObject.m_RefreshDelegate.Equals(handler))
                     {
                        m_aEventSinkHelpers.RemoveAt(index);
                        m_ConnectionPoint.Unadvise(sinkObject.m_dwCookie);
                        // For example, add three Refresh handlers and then remove them: the
                        // removals see size 3, 2 and 1, and only the last releases the connection
                        // point.
                        if (size <= 1)
                        {
                           System.Runtime.InteropServices.Marshal.ReleaseComObject (m_ConnectionPoint);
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
            return;
        }

        ////Class Constructor
        public __DBTree_EventProvider( Object RCWObject)
        {
             // The wrapper must support IConnectionPointContainer, or the cast throws here.
             m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer  )RCWObject;
        }

        ////Calls finalize to proplerly dispose object
        ////and supress finalization.
        ////So that garbage collector doesn't need to finalize.
        public void Dispose()
        {
           // SuppressFinalize after the direct Finalize call keeps the garbage collector from
           // finalizing this instance again.
           Finalize();
           System.GC.SuppressFinalize(this);
        }
    }
}
