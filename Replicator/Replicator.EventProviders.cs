/*
 * Bridges .NET event handlers to COM connection points for three event sources, each wrapped by a
 * provider built around an object that must implement IConnectionPointContainer. The first add on
 * a provider runs Init, which looks up one connection point by a fixed interface GUID and creates
 * the helper list. Each add then Advises a new sink helper and stores the handler and the returned
 * cookie on it. A remove finds the first helper holding an equal handler and Unadvises it; if that
 * helper was the last one in the list, it releases the connection point and clears both fields, so
 * a later add starts over with Init. All helpers of one provider share one list and one connection
 * point whatever event they serve, and every add and remove runs under a lock on the provider
 * instance.
 */
#pragma warning disable 1591

namespace Replicator {
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    ///A class that provides Event connection services to the _ReplicationManager event interface.
    ///</summary>
    internal sealed partial class __ReplicationManager_EventProvider : __ReplicationManager_Event, System.IDisposable {
        
        /// <summary>
        ///The connection point container of the event source.
        ///</summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        ///The sink helpers of the connected event sinks.
        ///</summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        ///A Connection Point for a connection to an event sink.
        ///</summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Connects lazily to the source: asks the container for the connection point whose
        /// outgoing interface has the GUID below, then starts an empty helper list. Only the add
        /// methods call it, under the lock, while m_ConnectionPoint is null, which is either before
        /// the first add or after the last helper was removed.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // The sixteen bytes go to the Guid(byte[]) constructor. If the source has no
            // connection point for this GUID, FindConnectionPoint throws.
            System.Guid g = new System.Guid(new byte[] {211, 111, 109, 200, 169, 97, 24, 65, 138, 131, 167, 216, 45, 165, 170, 233});
            // If this throws, neither field below is set and m_ConnectionPoint stays null, so the
            // next add retries the lookup.
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out pCP);
            m_ConnectionPoint = pCP;
            // A fresh list replaces the null left by the last removal; every helper from before
            // that removal was already unadvised.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Every call registers a separate COM sink, even for a handler that is already registered,
        /// so adding the same handler twice yields two helpers and two cookies and needs two
        /// removes.
        /// </summary>
        public void add_ReplicationProgress(__ReplicationManager_ReplicationProgressEventHandler h) {
            // Locking on the instance serializes add and remove, so Init runs once per connection
            // and the list is never changed from two threads at once; the finally releases the
            // lock even if Advise throws.
            System.Threading.Monitor.Enter(this);
            try {
                // Null here means never connected, or disconnected by the last remove; both cases
                // need Init before Advise.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __ReplicationManager_SinkHelper helper = new __ReplicationManager_SinkHelper();
                int dwCookie = 0;
                // Advise hands the helper to the source as its sink and returns the cookie that
                // Unadvise needs later. If Advise throws, the helper is never added to the list.
                this.m_ConnectionPoint.Advise(helper, out dwCookie);
                helper.m_dwCookie = dwCookie;
                // The handler is kept on the helper so remove can find it by delegate equality.
                helper.m_ReplicationProgressDelegate = h;
                // The list is the only place the cookie is kept, so remove can only unadvise
                // helpers that reached this line.
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes only the first helper whose delegate equals h. A handler that was never added,
        /// or a call made while the list is null, changes nothing.
        /// </summary>
        public void remove_ReplicationProgress(__ReplicationManager_ReplicationProgressEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    // cnt is read before RemoveAt shrinks the list. Every path that removes a
                    // helper breaks at once, so the stale count is never used to index past the
                    // end.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index = (index + 1)) {
                        __ReplicationManager_SinkHelper helper = ((__ReplicationManager_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        // The null check skips helpers without a delegate for this event, and a
                        // null h never matches. Equals compares delegates by target and method, so
                        // an equivalent new delegate also matches.
                        if (((helper.m_ReplicationProgressDelegate != null) 
                                    && helper.m_ReplicationProgressDelegate.Equals(h))) {
                            // The helper leaves the list before Unadvise runs. If Unadvise throws,
                            // the helper is already gone and the connection point is kept.
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // cnt above 1 means other helpers remain after this removal, so the
                            // connection point stays open. Example: with two handlers, the first
                            // remove sees cnt 2 and stops here; the second sees cnt 1 and goes on
                            // to release.
                            if ((cnt > 1)) {
                                break;
                            }
                            // The last helper is gone, so the runtime callable wrapper for the
                            // connection point is released and both fields are cleared. The next
                            // add sees the null connection point and runs Init again.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only stores the source as a connection point container; no connection is made until the
        /// first add. The cast throws InvalidCastException if the source does not implement
        /// IConnectionPointContainer.
        /// </summary>
        public __ReplicationManager_EventProvider(object objSource) {
            m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(objSource));
        }
        
        /// <summary>
        /// Runs this class's Finalize directly, then tells the runtime not to run the finalizer
        /// again during collection.
        /// </summary>
        public void Dispose() {
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    ///A class that provides Event connection services to the _ProfilesContainer event interface.
    ///</summary>
    internal sealed partial class __ProfilesContainer_EventProvider : __ProfilesContainer_Event, System.IDisposable {
        
        /// <summary>
        ///The connection point container of the event source.
        ///</summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        ///The sink helpers of the connected event sinks.
        ///</summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        ///A Connection Point for a connection to an event sink.
        ///</summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Uses the same lazy lookup as the other providers with this source's own GUID; the
        /// connection point found here serves both events of this provider.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            System.Guid g = new System.Guid(new byte[] {235, 157, 8, 182, 197, 45, 176, 72, 171, 218, 21, 78, 142, 4, 72, 220});
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out pCP);
            m_ConnectionPoint = pCP;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Helpers for CurrentObjRequired and CurrentObjSetRequired share m_aEventSinkHelpers and
        /// one connection point. Each add creates its own sink, so each helper is created for
        /// exactly one event.
        /// </summary>
        public void add_CurrentObjRequired(__ProfilesContainer_CurrentObjRequiredEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                // Only the CurrentObjRequired field is assigned here. The remove for the other
                // event matches on its own field alone.
                __ProfilesContainer_SinkHelper helper = new __ProfilesContainer_SinkHelper();
                int dwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out dwCookie);
                helper.m_dwCookie = dwCookie;
                helper.m_CurrentObjRequiredDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// cnt counts helpers of both events, so the connection point is released only when the
        /// last helper of either kind is removed. Example: add A here and B to
        /// CurrentObjSetRequired, giving two helpers. Removing A sees cnt 2 and keeps the
        /// connection; removing B then sees cnt 1 and releases it.
        /// </summary>
        public void remove_CurrentObjRequired(__ProfilesContainer_CurrentObjRequiredEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index = (index + 1)) {
                        __ProfilesContainer_SinkHelper helper = ((__ProfilesContainer_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        // The match uses only the CurrentObjRequired field, so a handler
                        // registered for the other event is not removed here, even if it is the
                        // same delegate.
                        if (((helper.m_CurrentObjRequiredDelegate != null) 
                                    && helper.m_CurrentObjRequiredDelegate.Equals(h))) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Breaking rather than continuing keeps the loop from reading
                            // positions that RemoveAt has just shifted.
                            if ((cnt > 1)) {
                                break;
                            }
                            // Reached only when this was the sole helper. Afterwards both removes
                            // find a null list and do nothing until an add reconnects.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Mirrors add_CurrentObjRequired but fills the CurrentObjSetRequired field; the two adds
        /// share the lock, the list and the connection point.
        /// </summary>
        public void add_CurrentObjSetRequired(__ProfilesContainer_CurrentObjSetRequiredEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __ProfilesContainer_SinkHelper helper = new __ProfilesContainer_SinkHelper();
                int dwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out dwCookie);
                helper.m_dwCookie = dwCookie;
                helper.m_CurrentObjSetRequiredDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only helpers carrying an equal CurrentObjSetRequired delegate qualify. The release below
        /// drops the connection for both events, and it runs only when cnt is 1, meaning no helper
        /// of either event is left.
        /// </summary>
        public void remove_CurrentObjSetRequired(__ProfilesContainer_CurrentObjSetRequiredEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index = (index + 1)) {
                        __ProfilesContainer_SinkHelper helper = ((__ProfilesContainer_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_CurrentObjSetRequiredDelegate != null) 
                                    && helper.m_CurrentObjSetRequiredDelegate.Equals(h))) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Stores the container and defers connecting, as the other providers do.
        /// </summary>
        public __ProfilesContainer_EventProvider(object objSource) {
            m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(objSource));
        }
        
        public void Dispose() {
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    ///A class that provides Event connection services to the _ReplicationProfile event interface.
    ///</summary>
    internal sealed partial class __ReplicationProfile_EventProvider : __ReplicationProfile_Event, System.IDisposable {
        
        /// <summary>
        ///The connection point container of the event source.
        ///</summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        ///The sink helpers of the connected event sinks.
        ///</summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        ///A Connection Point for a connection to an event sink.
        ///</summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Looks up this source's connection point, which carries all six events of this provider.
        /// Init runs again only after removes have emptied the list.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            System.Guid g = new System.Guid(new byte[] {16, 208, 120, 137, 60, 145, 138, 71, 164, 145, 246, 244, 36, 136, 46, 27});
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out pCP);
            m_ConnectionPoint = pCP;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Each of the six add methods below follows the same steps and differs only in which
        /// delegate field of the new helper it fills.
        /// </summary>
        public void add_ReplicationProgress(__ReplicationProfile_ReplicationProgressEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __ReplicationProfile_SinkHelper helper = new __ReplicationProfile_SinkHelper();
                int dwCookie = 0;
                // The cookie is written to the helper right after Advise so that remove can pass
                // it to Unadvise.
                this.m_ConnectionPoint.Advise(helper, out dwCookie);
                helper.m_dwCookie = dwCookie;
                helper.m_ReplicationProgressDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Searches a list that may also hold helpers for TransferStarted, TransferRepeated,
        /// TransferFailed, CurrentObjRequired and CurrentObjSetRequired; only the
        /// ReplicationProgress field decides the match.
        /// </summary>
        public void remove_ReplicationProgress(__ReplicationProfile_ReplicationProgressEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index = (index + 1)) {
                        __ReplicationProfile_SinkHelper helper = ((__ReplicationProfile_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_ReplicationProgressDelegate != null) 
                                    && helper.m_ReplicationProgressDelegate.Equals(h))) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Example: with ReplicationProgress, TransferStarted and
                            // TransferFailed handlers registered, cnt is 3 and this remove stops
                            // here. The connection stays until the last of the three is removed.
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds a TransferStarted sink. If every earlier handler was removed and the connection was
        /// dropped, Init reconnects first.
        /// </summary>
        public void add_TransferStarted(__ReplicationProfile_TransferStartedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __ReplicationProfile_SinkHelper helper = new __ReplicationProfile_SinkHelper();
                int dwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out dwCookie);
                helper.m_dwCookie = dwCookie;
                helper.m_TransferStartedDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        public void remove_TransferStarted(__ReplicationProfile_TransferStartedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index = (index + 1)) {
                        __ReplicationProfile_SinkHelper helper = ((__ReplicationProfile_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_TransferStartedDelegate != null) 
                                    && helper.m_TransferStartedDelegate.Equals(h))) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Registering the same delegate instance for TransferRepeated and for another event still
        /// creates two helpers, and each is matched only by its own event's remove.
        /// </summary>
        public void add_TransferRepeated(__ReplicationProfile_TransferRepeatedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __ReplicationProfile_SinkHelper helper = new __ReplicationProfile_SinkHelper();
                int dwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out dwCookie);
                helper.m_dwCookie = dwCookie;
                helper.m_TransferRepeatedDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// A remove with a handler registered only under another event finds no match and leaves
        /// the list and the connection untouched.
        /// </summary>
        public void remove_TransferRepeated(__ReplicationProfile_TransferRepeatedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index = (index + 1)) {
                        __ReplicationProfile_SinkHelper helper = ((__ReplicationProfile_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_TransferRepeatedDelegate != null) 
                                    && helper.m_TransferRepeatedDelegate.Equals(h))) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// If Advise throws here, the finally still releases the lock and the list is unchanged.
        /// </summary>
        public void add_TransferFailed(__ReplicationProfile_TransferFailedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __ReplicationProfile_SinkHelper helper = new __ReplicationProfile_SinkHelper();
                int dwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out dwCookie);
                helper.m_dwCookie = dwCookie;
                helper.m_TransferFailedDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Once this releases the connection, m_aEventSinkHelpers is null, so any remove called
        /// before the next add skips the loop entirely.
        /// </summary>
        public void remove_TransferFailed(__ReplicationProfile_TransferFailedEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index = (index + 1)) {
                        __ReplicationProfile_SinkHelper helper = ((__ReplicationProfile_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_TransferFailedDelegate != null) 
                                    && helper.m_TransferFailedDelegate.Equals(h))) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Has the same event name as the profiles container provider but uses this provider's
        /// handler and helper types and this source's connection point.
        /// </summary>
        public void add_CurrentObjRequired(__ReplicationProfile_CurrentObjRequiredEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __ReplicationProfile_SinkHelper helper = new __ReplicationProfile_SinkHelper();
                int dwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out dwCookie);
                helper.m_dwCookie = dwCookie;
                helper.m_CurrentObjRequiredDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Uses the same search as the other removes, keyed on the CurrentObjRequired field of this
        /// provider's helpers.
        /// </summary>
        public void remove_CurrentObjRequired(__ReplicationProfile_CurrentObjRequiredEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index = (index + 1)) {
                        __ReplicationProfile_SinkHelper helper = ((__ReplicationProfile_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_CurrentObjRequiredDelegate != null) 
                                    && helper.m_CurrentObjRequiredDelegate.Equals(h))) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Last of the six adds; like the rest it Advises before storing the helper, so the list
        /// holds only helpers the source accepted.
        /// </summary>
        public void add_CurrentObjSetRequired(__ReplicationProfile_CurrentObjSetRequiredEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                __ReplicationProfile_SinkHelper helper = new __ReplicationProfile_SinkHelper();
                int dwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out dwCookie);
                helper.m_dwCookie = dwCookie;
                helper.m_CurrentObjSetRequiredDelegate = h;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// At most one helper is removed per call: the first equal handler is taken out and the
        /// loop ends with break.
        /// </summary>
        public void remove_CurrentObjSetRequired(__ReplicationProfile_CurrentObjSetRequiredEventHandler h) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < cnt); index = (index + 1)) {
                        __ReplicationProfile_SinkHelper helper = ((__ReplicationProfile_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((helper.m_CurrentObjSetRequiredDelegate != null) 
                                    && helper.m_CurrentObjSetRequiredDelegate.Equals(h))) {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((cnt > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The source is kept for the provider's lifetime; each reconnect after a full disconnect
        /// queries this same container again.
        /// </summary>
        public __ReplicationProfile_EventProvider(object objSource) {
            m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(objSource));
        }

        /// <summary>
        /// Calls Finalize directly; SuppressFinalize then keeps the collector from finalizing this
        /// instance again.
        /// </summary>
        public void Dispose() {
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }
    }
}
#pragma warning restore 1591
