/*
 * Declares the .NET side of a COM notifier and a COM collection, so managed code can create these
 * objects, call them and receive their events. Calls on the imported interfaces and classes have
 * no managed body: the runtime routes each one to the COM object by its dispatch ID, converting
 * strings to BSTR and objects to IDispatch pointers. Events travel the other way: the COM source
 * calls OnNotified on a sink helper, which passes the by-reference message ID to the delegate
 * stored in it, so a handler can change the value the caller gets back. Warning 1591, for missing
 * XML comments, is off here and restored after the namespace.
 */
#pragma warning disable 1591

namespace VB6Comp {
    /// <summary>
    /// Event interface that the COM object calls back on. Each callback is matched to OnNotified by
    /// its dispatch ID, so the GUID and the ID must agree with the component's type library for
    /// callbacks to bind to this method.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [global::System.Runtime.InteropServices.GuidAttribute("AF16C593-D6CC-4E08-85D7-0E8058AD189A")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4240)))]
    public interface __NotificationSink {
        
        /// <summary>
        /// MsgId is passed in and out by reference, so a value the handler assigns goes back to the
        /// COM caller. PreserveSig keeps the signature exactly as declared, so the runtime adds no
        /// HRESULT-to-exception translation.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.InteropServices.DispIdAttribute(1)]
        void OnNotified([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int MsgId);
    }

    /// <summary>
    /// Handler shape for OnNotified. ComVisible(false) keeps the delegate type out of what COM
    /// sees. Because MsgId is ref, every handler in a combined delegate works on one variable: with
    /// MsgId 5 and two handlers that each add 1, the second handler sees 6 and the caller gets 7.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __NotificationSink_OnNotifiedEventHandler([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int MsgId);

    /// <summary>
    /// Receives the callbacks for one event connection. It implements the event interface and has
    /// no class interface, so __NotificationSink is the only thing COM can reach on it.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(16)))]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __NotificationSink_SinkHelper : __NotificationSink {
        
        /// <summary>
        /// Cookie slot. The constructor sets it to 0, and no code in this file reads it or changes
        /// it afterwards.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Target of every OnNotified call. It may be null, or it may hold several combined
        /// handlers, which then run in the order they were combined and share the single MsgId
        /// variable.
        /// </summary>
        public __NotificationSink_OnNotifiedEventHandler m_OnNotifiedDelegate;

        #region __NotificationSink Members
        
        /// <summary>
        /// Called by the COM source on each event. The message ID goes straight through to the
        /// stored delegate and, after any changes the delegate makes, back to the caller.
        /// </summary>
        public void OnNotified(ref int MsgId) {
            // With no delegate stored, the call returns at once and MsgId goes back unchanged, so
            // a sink with no handler drops events without any error.
            if ((m_OnNotifiedDelegate != null)) {
                m_OnNotifiedDelegate(ref MsgId);
                return;
            }
        }

        #endregion

        /// <summary>
        /// The constructor is internal, so only code in this assembly can create sinks. Both fields
        /// start empty until that code fills them.
        /// </summary>
        internal __NotificationSink_SinkHelper() {
            m_dwCookie = 0;
            m_OnNotifiedDelegate = null;
        }
    }

    /// <summary>
    /// Call interface of the notification object. Notification is bound through dispatch ID
    /// 1610809344, which must match the ID on NotificationSinkClass so that both paths reach the
    /// same COM member.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4304)))]
    [global::System.Runtime.InteropServices.GuidAttribute("15AD7AED-C75C-403F-A95C-2344B42D55BD")]
    public interface _NotificationSink {
        
        /// <summary>
        /// MsgId goes in and comes back out by reference, so the COM method can read the caller's
        /// value and also replace it.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        void Notification([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int MsgId);
    }

    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [global::System.Runtime.InteropServices.GuidAttribute("29A02408-2EB9-4D12-8D05-BF3726DCCD96")]
    [global::System.Runtime.InteropServices.ComSourceInterfacesAttribute("VB6Comp.__NotificationSink\0\0")]
    public partial class NotificationSinkClass : _NotificationSink, NotificationSink, __NotificationSink_Event {
        
        /// <summary>
        /// The method is extern with InternalCall, so the runtime sends the call to the COM object
        /// and there is no managed body to edit. The class names __NotificationSink as its event
        /// source in ComSourceInterfaces; that string is a null-separated list ending in two nulls.
        /// Constructing the class with new asks COM for the object by the class GUID.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        public virtual extern void Notification([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int MsgId);
    }

    /// <summary>
    /// Call interface of the collection object. Items are either strings or IDispatch objects, and
    /// keys are either absent, strings or integers. The members are bound by dispatch IDs that rise
    /// by one per member, from 1610809346 for GetColl to 1610809359 for ItemObjKeyInt.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4304)))]
    [global::System.Runtime.InteropServices.GuidAttribute("62641C1E-FC4E-4421-839E-B381A5E246C0")]
    public interface _VB6Coll {
        
        /// <summary>
        /// Returns a VBA Collection. The result is marshalled as an interface pointer rather than
        /// through IDispatch.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        global::VBA.Collection GetColl();
        
        /// <summary>
        /// Adds a string item, marshalled as a BSTR, without supplying any key.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        void AddStrKeyNo([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sItem);
        
        /// <summary>
        /// Adds a string item with a string key. Both arguments are marshalled as BSTR, so a
        /// managed null or empty string crosses as a BSTR as well.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        void AddStrKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sItem, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Like AddStrKeyStr, but the key is an integer. It crosses as a plain 32-bit value with no
        /// conversion.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        void AddStrKeyInt([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sItem, [global::System.Runtime.InteropServices.InAttribute()] int lKey);
        
        /// <summary>
        /// Adds an object item with no key. The object crosses as an IDispatch pointer, so the COM
        /// side can reach it only through late-bound dispatch calls.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        void AddObjKeyNo([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] object oItem);
        
        /// <summary>
        /// Adds an object item under a string key. The object goes as IDispatch and the key as a
        /// BSTR.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        void AddObjKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] object oItem, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Adds an object item under a 32-bit integer key.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        void AddObjKeyInt([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] object oItem, [global::System.Runtime.InteropServices.InAttribute()] int lKey);
        
        /// <summary>
        /// Removes by string key. The key is marshalled as a BSTR, the same way the Add methods
        /// marshal their keys.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        void RemoveKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Removes by integer key. The int crosses unchanged.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        void RemoveKeyInt([global::System.Runtime.InteropServices.InAttribute()] int lKey);
        
        /// <summary>
        /// Count is declared as a method, not a property, so callers write Count() and get back a
        /// 32-bit int.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809355)]
        int Count();
        
        /// <summary>
        /// Looks up a string item by string key. The BSTR the COM object returns is converted into
        /// a managed string.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809356)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string ItemStrKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Looks up a string item by integer key. The result is converted from BSTR the same way as
        /// in ItemStrKeyStr.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809357)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string ItemStrKeyInt([global::System.Runtime.InteropServices.InAttribute()] int lKey);
        
        /// <summary>
        /// Looks up an object item by string key. The returned IDispatch pointer reaches managed
        /// code as an object wrapped by the runtime.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809358)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object ItemObjKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Looks up an object item by integer key. The result is an IDispatch-backed object, as in
        /// ItemObjKeyStr.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809359)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object ItemObjKeyInt([global::System.Runtime.InteropServices.InAttribute()] int lKey);
    }

    /// <summary>
    /// Creatable collection class. new VB6CollClass() asks COM for the object by this class GUID.
    /// Its members repeat _VB6Coll with the same dispatch IDs, so a call through the class and a
    /// call through the interface land on the same COM member.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.GuidAttribute("D93E01B7-6D96-4559-9AD8-08CD81E69DE0")]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    public class VB6CollClass : _VB6Coll, VB6Coll {
        
        /// <summary>
        /// The method is extern, so the runtime forwards the call. Its DispId must stay equal to
        /// the one on _VB6Coll.GetColl, or calls made through the class would bind to a different
        /// COM member.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::VBA.Collection GetColl();
        
        /// <summary>
        /// Same binding as _VB6Coll.AddStrKeyNo. The item goes to COM as a BSTR.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        public virtual extern void AddStrKeyNo([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sItem);
        
        /// <summary>
        /// Same binding as _VB6Coll.AddStrKeyStr. The item and the key both go as BSTR.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        public virtual extern void AddStrKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sItem, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Same binding as _VB6Coll.AddStrKeyInt. The integer key crosses unchanged.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        public virtual extern void AddStrKeyInt([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sItem, [global::System.Runtime.InteropServices.InAttribute()] int lKey);
        
        /// <summary>
        /// Same binding as _VB6Coll.AddObjKeyNo. The item crosses as an IDispatch pointer.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        public virtual extern void AddObjKeyNo([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] object oItem);
        
        /// <summary>
        /// Same binding as _VB6Coll.AddObjKeyStr. The object goes as IDispatch and the key as a
        /// BSTR.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        public virtual extern void AddObjKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] object oItem, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Same binding as _VB6Coll.AddObjKeyInt, with an IDispatch item and a 32-bit key.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        public virtual extern void AddObjKeyInt([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] object oItem, [global::System.Runtime.InteropServices.InAttribute()] int lKey);
        
        /// <summary>
        /// Same binding as _VB6Coll.RemoveKeyStr. The string key is marshalled as a BSTR.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        public virtual extern void RemoveKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Same binding as _VB6Coll.RemoveKeyInt. The integer key crosses unchanged.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        public virtual extern void RemoveKeyInt([global::System.Runtime.InteropServices.InAttribute()] int lKey);
        
        /// <summary>
        /// Same binding as _VB6Coll.Count. It returns the COM object's count as a 32-bit int.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809355)]
        public virtual extern int Count();
        
        /// <summary>
        /// Same binding as _VB6Coll.ItemStrKeyStr. The key goes out as a BSTR and the string result
        /// comes back converted from a BSTR.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809356)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string ItemStrKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Same binding as _VB6Coll.ItemStrKeyInt, with an integer key and a string result
        /// converted from a BSTR.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809357)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string ItemStrKeyInt([global::System.Runtime.InteropServices.InAttribute()] int lKey);
        
        /// <summary>
        /// Same binding as _VB6Coll.ItemObjKeyStr. The returned IDispatch pointer arrives wrapped
        /// as a managed object.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809358)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object ItemObjKeyStr([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string sKey);
        
        /// <summary>
        /// Same binding as _VB6Coll.ItemObjKeyInt, the last dispatch ID in the sequence. It returns
        /// an IDispatch-backed object.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809359)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object ItemObjKeyInt([global::System.Runtime.InteropServices.InAttribute()] int lKey);
    }
}
#pragma warning restore 1591
