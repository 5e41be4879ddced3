/*
 * Declares dispatch-only COM event interfaces and matching delegate types so that managed code can
 * receive callbacks from COM objects. Each interface is a ComImport declaration with no managed
 * bodies, so interop matches calls by each member's DispId rather than by declaration order. The
 * delegates take no parameters and are hidden from COM, and they serve as managed handler types
 * for the parameterless events.
 */
namespace DalriLio
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    /// <summary>
    /// TypeLibType 4240 marks the interface hidden, non-extensible and dispatchable, and
    /// InterfaceIsIDispatch makes it a pure IDispatch interface. Calls from the source object therefore
    /// arrive by DispId, not by vtable slot.
    /// </summary>
    [TypeLibType((short) 4240)]
    [Guid("5A68C9BA-64DE-485B-8B79-40AC90F5C316")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport]
    public interface __DBObject
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void NotifyFollows();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void ObjDeleted();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(3)]
        void ObjAttrsModified();
        /// <summary>
        /// Both keys are passed by reference with In and Out, so if a handler reassigns either one,
        /// the new reference goes back to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(4)]
        void ObjKeyModified([MarshalAs(UnmanagedType.Interface), In, Out] ref KeyValue PrevKeyValue, [MarshalAs(UnmanagedType.Interface), In, Out] ref KeyValue NewKeyValue);
        /// <summary>
        /// fSave is an in/out bool, so the value the handler leaves in it is marshaled back to the
        /// side that raised the event, as is any replacement for colFields.
        /// </summary>
        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void OriginalChanged([MarshalAs(UnmanagedType.Interface), In, Out] ref VBA.Collection colFields, [In, Out] ref bool fSave);
    }

    /// <summary>
    /// Matches NotifyFollows, with no arguments and no return value, and ComVisible(false) keeps it
    /// out of any exported type library.
    /// </summary>
    [ComVisible(false)]
    public delegate void __DBObject_NotifyFollowsEventHandler();

    [ComVisible(false)]
    public delegate void __DBObject_ObjAttrsModifiedEventHandler();

    [ComVisible(false)]
    public delegate void __DBObject_ObjDeletedEventHandler();

    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType((short) 4240), Guid("544F1A83-411B-4BE7-BB0B-3CC79F8455EA")]
    [ComImport]
    public interface __DBTree
    {
        /// <summary>
        /// The HObject is passed by reference, so a handler that replaces it hands the new object
        /// back to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void Refresh([MarshalAs(UnmanagedType.Interface), In, Out] ref HObject hObj);
    }

    [TypeLibType((short) 4240), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("77FE9F53-429C-4246-B763-25416BD2745B")]
    [ComImport]
    public interface __HObjSet
    {
        /// <summary>
        /// DispIds 1 and 2 are what separate ObjectAdded from ObjectRemoved, so renumbering them
        /// would send each call to the wrong handler.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1)]
        void ObjectAdded([MarshalAs(UnmanagedType.Interface), In, Out] ref DBObject dbo);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(2)]
        void ObjectRemoved([MarshalAs(UnmanagedType.Interface), In, Out] ref DBObject dbo);
    }

    [TypeLibType((short) 4240), Guid("D2236853-2ADA-4106-908E-AD50FD0D7473"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport]
    public interface __InfoScopeHF
    {
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RefreshView();
    }

    /// <summary>
    /// Handler type for RefreshView, which, like the other delegates here, takes no arguments.
    /// </summary>
    [ComVisible(false)]
    public delegate void __InfoScopeHF_RefreshViewEventHandler();
}
