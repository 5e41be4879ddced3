/*
 * Connects .NET event handlers to COM connection-point events on two COM source objects, with one
 * provider class for each object. Each provider keeps the object's IConnectionPointContainer. When
 * the first handler is added, it looks up one connection point by interface GUID and creates a
 * list of sink helpers. Adding a handler creates a sink helper, advises it on that connection
 * point and stores the returned cookie with the delegate. Removing a handler finds the matching
 * helper and unadvises it by cookie; if it was the last helper, the connection point is released
 * so the next add repeats the lookup. Every add and remove runs under a lock on the provider
 * instance.
 */
namespace AddInDCM {
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Event provider for the container's NewObjAdded and BeforeSavingNewObj events, which share
    /// one connection point and one helper list.
    /// </summary>
    internal sealed class __EditObjContainer_EventProvider : AddInDCM.__EditObjContainer_Event, System.IDisposable {
        /// <summary>
        /// Set by the constructor and read only by Init to find the connection point.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Null until the first add, and set back to null when the last helper is removed; the add
        /// methods treat null as the signal to call Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Holds one entry per added handler of either event, each with its own advise cookie; null
        /// before the first add and after the last removal.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Looks up the connection point and starts a new helper list; callers hold the lock and
        /// call it only while m_ConnectionPoint is null.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;
            // Interface ID of the outgoing event interface, built from its 16-byte form.
            System.Guid g = new System.Guid(new byte[] {
                        107,
                        69,
                        232,
                        144,
                        202,
                        33,
                        253,
                        69,
                        178,
                        225,
                        66,
                        125,
                        224,
                        233,
                        136,
                        1});
            this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmp);
            this.m_ConnectionPoint = tmp;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        public void add_NewObjAdded(AddInDCM.__EditObjContainer_NewObjAddedEventHandler newObjAddedEvent) {
            // Locking on this instance serializes adds and removes, so Init runs once per connect
            // cycle and the list never changes under another thread.
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                AddInDCM.__EditObjContainer_SinkHelper sinkHelper = new AddInDCM.__EditObjContainer_SinkHelper();
                int cookie = 0;
                // Each handler gets its own sink and its own Advise call; the cookie is kept so
                // Unadvise can disconnect exactly this sink.
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_NewObjAddedDelegate = newObjAddedEvent;
                // Reached only after Advise succeeds, so a failing Advise leaves no entry in the
                // list.
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes at most one helper: the first whose NewObjAdded delegate equals the argument by
        /// delegate equality. Removing a handler that was never added, or calling before any add,
        /// changes nothing.
        /// </summary>
        public void remove_NewObjAdded(AddInDCM.__EditObjContainer_NewObjAddedEventHandler newObjAddedEvent) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    // cnt is the count before removal and includes helpers of both events; the
                    // loop breaks right after RemoveAt, so the index shift never matters.
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < cnt); i = (i + 1)) {
                        AddInDCM.__EditObjContainer_SinkHelper sinkHelper = ((AddInDCM.__EditObjContainer_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((sinkHelper.m_NewObjAddedDelegate != null) 
                                    && sinkHelper.m_NewObjAddedDelegate.Equals(newObjAddedEvent))) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // While other helpers are still advised, the connection point is kept.
                            // For example, with one NewObjAdded helper and one BeforeSavingNewObj
                            // helper, cnt is 2, so removing either one keeps the connection.
                            if ((cnt > 1)) {
                                break;
                            }
                            // cnt was 1, so the list is now empty: the connection point is
                            // released, both fields are nulled, and the next add calls Init again.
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
        /// Same advise steps as add_NewObjAdded, but the helper carries only the BeforeSavingNewObj
        /// delegate and goes into the same shared list.
        /// </summary>
        public void add_BeforeSavingNewObj(AddInDCM.__EditObjContainer_BeforeSavingNewObjEventHandler beforeSavingNewObjEvent) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                AddInDCM.__EditObjContainer_SinkHelper sinkHelper = new AddInDCM.__EditObjContainer_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_BeforeSavingNewObjDelegate = beforeSavingNewObjEvent;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Mirrors remove_NewObjAdded but matches on the BeforeSavingNewObj delegate; the
        /// connection point is released only when the removed helper was the last one of either
        /// event.
        /// </summary>
        public void remove_BeforeSavingNewObj(AddInDCM.__EditObjContainer_BeforeSavingNewObjEventHandler beforeSavingNewObjEvent) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < cnt); i = (i + 1)) {
                        AddInDCM.__EditObjContainer_SinkHelper sinkHelper = ((AddInDCM.__EditObjContainer_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((sinkHelper.m_BeforeSavingNewObjDelegate != null) 
                                    && sinkHelper.m_BeforeSavingNewObjDelegate.Equals(beforeSavingNewObjEvent))) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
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
        /// The argument must be a COM object that exposes IConnectionPointContainer, or the cast
        /// throws; no connection point is looked up until a handler is added.
        /// </summary>
        public __EditObjContainer_EventProvider(object pContainer) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(pContainer));
        }
        /// <summary>
        /// Only suppresses finalization; advised sinks stay connected until their handlers are
        /// removed.
        /// </summary>
        public void Dispose() {
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Event provider for the application's BeforeSavingNewDoc event, using the same lazy
    /// connection point and one-sink-per-handler scheme as the container provider.
    /// </summary>
    internal sealed class __Application_EventProvider : AddInDCM.__Application_Event, System.IDisposable {
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;
            // Interface ID of the application's outgoing event interface, passed to
            // FindConnectionPoint.
            System.Guid g = new System.Guid(new byte[] {
                        62,
                        88,
                        193,
                        222,
                        210,
                        104,
                        170,
                        76,
                        177,
                        34,
                        181,
                        238,
                        144,
                        32,
                        231,
                        147});
            this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmp);
            this.m_ConnectionPoint = tmp;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Initializes on first use, advises a new sink for this handler and records its cookie.
        /// Adding the same delegate twice advises two sinks, and each needs its own remove.
        /// </summary>
        public void add_BeforeSavingNewDoc(AddInDCM.__Application_BeforeSavingNewDocEventHandler beforeSavingNewDocEvent) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                AddInDCM.__Application_SinkHelper sinkHelper = new AddInDCM.__Application_SinkHelper();
                int cookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_BeforeSavingNewDocDelegate = beforeSavingNewDocEvent;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first helper whose delegate equals the argument. For example, with two added
        /// handlers the first removal sees cnt of 2 and keeps the connection open; the second sees
        /// cnt of 1 and releases it.
        /// </summary>
        public void remove_BeforeSavingNewDoc(AddInDCM.__Application_BeforeSavingNewDocEventHandler beforeSavingNewDocEvent) {
            System.Threading.Monitor.Enter(this);
            try {
                if ((this.m_aEventSinkHelpers != null)) {
                    int cnt = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; (i < cnt); i = (i + 1)) {
                        AddInDCM.__Application_SinkHelper sinkHelper = ((AddInDCM.__Application_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if (((sinkHelper.m_BeforeSavingNewDocDelegate != null) 
                                    && sinkHelper.m_BeforeSavingNewDocDelegate.Equals(beforeSavingNewDocEvent))) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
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
        /// Stores the container only; the connection point is looked up on the first add.
        /// </summary>
        public __Application_EventProvider(object pContainer) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(pContainer));
        }
        /// <summary>
        /// Leaves any advised sinks and the connection point as they are.
        /// </summary>
        public void Dispose() {
            GC.SuppressFinalize(this);
        }
    }
}
