/*
 * Connects COM event sources to managed handlers and exposes one COM attribute-value object to
 * managed code. Each sink helper implements a COM event interface. When the COM side calls one of
 * its methods, the helper invokes the matching delegate held in a public field. Ref arguments pass
 * straight through, so a handler's changes flow back to the caller. The constructors only clear
 * the delegates, and a method does nothing while its delegate is null. AttribValClass has no
 * managed bodies: the runtime forwards each call to the COM object's method with the listed
 * DispId.
 */
namespace DalriLio
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    using TSLDBTreeDef;
    using VBA;

    /// <summary>
    /// ClassInterfaceType.None stops COM from getting a generated class interface, so COM callers
    /// reach this object only through the __InfoScopeHF event interface; FHidden keeps it out of
    /// type-library browsers.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __InfoScopeHF_SinkHelper : DalriLio.__InfoScopeHF
    {
        /// <summary>
        /// Starts at 0; no sink class reads or changes it after construction.
        /// </summary>
        public int m_dwCookie;
        public __InfoScopeHF_RefreshViewEventHandler m_RefreshViewDelegate;
        public void RefreshView()
        {
            // With no handler attached the event is dropped silently instead of throwing
            // NullReferenceException.
            if (this.m_RefreshViewDelegate != null)
            {
                this.m_RefreshViewDelegate();
            }
        }
        /// <summary>
        /// Internal, so only this assembly can create a sink; it begins with no handler and cookie
        /// 0.
        /// </summary>
        internal __InfoScopeHF_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_RefreshViewDelegate = null;
        }
    }
    /// <summary>
    /// Each of the five event methods checks only its own delegate, so handlers can be attached for
    /// a subset of the events and the rest are ignored.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __DBObject_SinkHelper : DalriLio.__DBObject
    {
        public int m_dwCookie;
        public __DBObject_NotifyFollowsEventHandler m_NotifyFollowsDelegate;
        public __DBObject_ObjDeletedEventHandler m_ObjDeletedDelegate;
        public __DBObject_ObjAttrsModifiedEventHandler m_ObjAttrsModifiedDelegate;
        public __DBObject_ObjKeyModifiedEventHandler m_ObjKeyModifiedDelegate;
        public __DBObject_OriginalChangedEventHandler m_OriginalChangedDelegate;
        public void NotifyFollows()
        {
            if (this.m_NotifyFollowsDelegate != null)
            {
                this.m_NotifyFollowsDelegate();
            }
        }
        public void ObjDeleted()
        {
            if (this.m_ObjDeletedDelegate != null)
            {
                this.m_ObjDeletedDelegate();
            }
        }
        public void ObjAttrsModified()
        {
            if (this.m_ObjAttrsModifiedDelegate != null)
            {
                this.m_ObjAttrsModifiedDelegate();
            }
        }
        /// <summary>
        /// Both keys are by ref, so a handler may change them and the COM caller sees the new
        /// values after return.
        /// </summary>
        public void ObjKeyModified(ref KeyValue PrevKeyValue, ref KeyValue NewKeyValue)
        {
            if (this.m_ObjKeyModifiedDelegate != null)
            {
                this.m_ObjKeyModifiedDelegate(ref PrevKeyValue, ref NewKeyValue);
            }
        }
        /// <summary>
        /// Both arguments are by ref; a handler can set fSave or replace the collection, and the COM
        /// caller reads them back after the call.
        /// </summary>
        public void OriginalChanged(ref VBA.Collection colFields, ref bool fSave)
        {
            if (this.m_OriginalChangedDelegate != null)
            {
                this.m_OriginalChangedDelegate(ref colFields, ref fSave);
            }
        }
        internal __DBObject_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_NotifyFollowsDelegate = null;
            this.m_ObjDeletedDelegate = null;
            this.m_ObjAttrsModifiedDelegate = null;
            this.m_ObjKeyModifiedDelegate = null;
            this.m_OriginalChangedDelegate = null;
        }
    }
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __HObjSet_SinkHelper : DalriLio.__HObjSet
    {
        public int m_dwCookie;
        public __HObjSet_ObjectAddedEventHandler m_ObjectAddedDelegate;
        public __HObjSet_ObjectRemovedEventHandler m_ObjectRemovedDelegate;
        /// <summary>
        /// dbo is by ref, so a handler can swap the DBObject reference that the COM caller holds
        /// after the call.
        /// </summary>
        public void ObjectAdded(ref DalriLio.DBObject dbo)
        {
            if (this.m_ObjectAddedDelegate != null)
            {
                this.m_ObjectAddedDelegate(ref dbo);
            }
        }
        public void ObjectRemoved(ref DalriLio.DBObject dbo)
        {
            if (this.m_ObjectRemovedDelegate != null)
            {
                this.m_ObjectRemovedDelegate(ref dbo);
            }
        }
        internal __HObjSet_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ObjectAddedDelegate = null;
            this.m_ObjectRemovedDelegate = null;
        }
    }
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __DBTree_SinkHelper : DalriLio.__DBTree
    {
        public int m_dwCookie;
        public __DBTree_RefreshEventHandler m_RefreshDelegate;
        /// <summary>
        /// hObj is by ref and passes through unchanged unless the handler replaces it.
        /// </summary>
        public void Refresh(ref DalriLio.HObject hObj)
        {
            if (this.m_RefreshDelegate != null)
            {
                this.m_RefreshDelegate(ref hObj);
            }
        }
        internal __DBTree_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_RefreshDelegate = null;
        }
    }



    /// <summary>
    /// ComImport with a Guid makes new AttribValClass() create the COM object registered under that
    /// CLSID. It implements both _AttribVal and AttribVal, so either interface works on one
    /// instance.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("9B4E3C23-9980-11D2-9156-0000C07565EF"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class AttribValClass : _AttribVal, AttribVal
    {
        /// <summary>
        /// extern with InternalCall means COM interop routes the call to the COM object; DispIds
        /// 0x60030000 to 0x6003000d identify each method for late-bound callers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void Invalidate();
        /// <summary>
        /// ad is In/Out by ref as an interface pointer, so the COM method may hand back a different
        /// AttribDef in it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void InitEmpty([In, Out, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.AttribDef ad);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern TSLDBTreeDef.AttribDef GetAttribDef();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName();
        /// <summary>
        /// vValue is marshalled as a VARIANT, so any VARIANT-compatible value fits; ad is Optional
        /// with IDispatchConstant, so it may be left out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        public virtual extern void InitValue([In, Out, MarshalAs(UnmanagedType.Struct)] ref object vValue, [In, Out, Optional, IDispatchConstant, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.AttribDef ad);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        public virtual extern void RevertChanges();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        public virtual extern bool IsModified();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern bool IsValid();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        public virtual extern bool IsEmpty();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        public virtual extern void AfterSave();
        /// <summary>
        /// The VARIANT result arrives as object, so callers get a boxed value or null and must
        /// cast.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetOrigValue();
        /// <summary>
        /// vValue goes in and out as a VARIANT by ref, so any change the COM side makes is visible
        /// to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        public virtual extern void SetOrigValue([In, Out, MarshalAs(UnmanagedType.Struct)] ref object vValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetCurrValue();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        public virtual extern void SetCurrValue([In, Out, MarshalAs(UnmanagedType.Struct)] ref object vValue);
    }
}
