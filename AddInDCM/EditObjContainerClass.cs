/*
 * Declares the managed view of a COM coclass identified by its Guid. Every method is virtual
 * extern with no body, so each call passes straight to the unmanaged object. The class also names
 * an event source interface so that managed code can subscribe to the object's events. Arguments
 * cross as IDispatch, VBA Collection and DBObject interface pointers, BSTRs and booleans, and one
 * method returns a 16-bit code.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AddInDCM
{
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("B5727A09-F7FF-4EB3-A402-B4F640701E2C")]
    [ComSourceInterfaces("AddInDCM.__EditObjContainer\0\0")]
    public class EditObjContainerClass : _EditObjContainer, EditObjContainer, __EditObjContainer_Event
    {
        /// <summary>
        /// InternalCall with extern means no managed body exists, and the runtime routes each call
        /// through the COM interfaces the class implements.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        public virtual extern void Init([In, MarshalAs(UnmanagedType.IDispatch)] object edObj);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        public virtual extern void InitMulti([In, MarshalAs(UnmanagedType.Interface)] VBA.Collection colMarkedDbo);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        public virtual extern void ResetMulti();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        public virtual extern void ResetAfterSave();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        public virtual extern void SetType([In] bool fDocsForm);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        public virtual extern void SetFileName([In, MarshalAs(UnmanagedType.BStr)] string sFileName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        public virtual extern void ShowNew([In, MarshalAs(UnmanagedType.Interface)] DalriLio.DBObject dbo);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DalriLio.DBObject GetCurrObj();

        /// <summary>
        /// DispIds need not be consecutive, but each must match the number the COM object publishes
        /// for that member, or late-bound calls reach the wrong method.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        public virtual extern void CopyCurrObj();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        public virtual extern bool CanPaste();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        public virtual extern void FlushChanges([In] bool fAsk);

        /// <summary>
        /// FlushChangesEx reports its outcome as a bool, while FlushChangesSingleEx below returns a
        /// 16-bit code whose values are defined by the COM implementation.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        public virtual extern bool FlushChangesEx([In] bool fAsk, [In] bool fSavingB4DrawOrSelect);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        public virtual extern short FlushChangesSingleEx([In] bool fAsk, [In] bool fSavingB4DrawOrSelect, [In] bool bFinal);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern void ShowObject([In, MarshalAs(UnmanagedType.Interface)] DalriLio.DBObject dbObj, [In] bool fNew);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        public virtual extern bool IsEditedNew();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809366)]
        public virtual extern bool IsModified();
    }
}
