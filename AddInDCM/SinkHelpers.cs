/*
 * Receives COM events on managed objects and forwards each one to the delegate stored in the
 * matching field, doing nothing when that field is null. Each helper implements one event
 * interface, either __EditObjContainer or __Application, and keeps an int cookie that starts at 0
 * alongside its delegates.
 */
namespace AddInDCM
{
    using System.Runtime.InteropServices;
    using DBObject = DalriLio.DBObject;

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __EditObjContainer_SinkHelper : __EditObjContainer
    {
        internal __EditObjContainer_SinkHelper()
        {
            m_dwCookie = 0;
            m_NewObjAddedDelegate = null;
            m_BeforeSavingNewObjDelegate = null;
        }
        /// <summary>
        /// Both parameters are ref, so a handler can replace the object or the name, and the change
        /// passes back to the COM caller.
        /// </summary>
        public void NewObjAdded(ref DBObject dbObject, ref string objectName)
        {
            // Copying the delegate to a local before the null test keeps a concurrent unsubscribe
            // from nulling the field between the test and the call.
            __EditObjContainer_NewObjAddedEventHandler handler = m_NewObjAddedDelegate;
            if (handler != null)
                handler(ref dbObject, ref objectName);
            return;
        }
        public void BeforeSavingNewObj(ref DBObject dbObject)
        {
            __EditObjContainer_BeforeSavingNewObjEventHandler handler = m_BeforeSavingNewObjDelegate;
            if (handler != null)
                handler(ref dbObject);
        }

        public __EditObjContainer_NewObjAddedEventHandler m_NewObjAddedDelegate;
        public __EditObjContainer_BeforeSavingNewObjEventHandler m_BeforeSavingNewObjDelegate;
        public int m_dwCookie;
    }

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __Application_SinkHelper : __Application
    {
        internal __Application_SinkHelper()
        {
            m_dwCookie = 0;
            m_BeforeSavingNewDocDelegate = null;
        }
        /// <summary>
        /// dbObject is passed by value here, unlike the container's ref parameters, so a handler
        /// cannot replace the caller's reference.
        /// </summary>
        public void BeforeSavingNewDoc(DBObject dbObject)
        {
            __Application_BeforeSavingNewDocEventHandler handler = m_BeforeSavingNewDocDelegate;
            if (handler != null)
                handler(dbObject);
        }

        public __Application_BeforeSavingNewDocEventHandler m_BeforeSavingNewDocDelegate;
        public int m_dwCookie;
    }
}
