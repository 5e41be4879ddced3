/*
 * Exposes a COM tree object to .NET, with no logic in managed code: each member is an extern call
 * that the runtime forwards to the COM class registered under the Guid below. Init receives a tree
 * definition and a run object. The other members query that COM instance or ask it to refresh.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using VBA;
using TSLDBA;
using TSLDBTreeDef;
using DalriLio;

namespace DalriLio
{
    /// <summary>
    /// ComImport with this Guid makes `new DBTreeClass()` create the registered COM object.
    /// ComSourceInterfaces names __DBTree as the interface through which it raises events.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("9B4E3C27-9980-11D2-9156-0000C07565EF")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("DalriLio.__DBTree\0\0")]
    [ComImport()]
    public class DBTreeClass : _DBTree, DBTree, __DBTree_Event
    {
        /// <summary>
        /// Each parameter is ref with In and Out, so the COM side may pass back a different
        /// interface pointer, which then replaces the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref TreeDef td, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTreeRun tr);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        public virtual extern bool IsObjTypeIn([In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjType ot);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HObject GetRoot();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DBTreeRun GetDBTreeRun();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern TreeDef GetTreeDef();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HObject FindObject([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
        /// <summary>
        /// Returns the VBA Collection type rather than a .NET collection, so results are read
        /// through that COM interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Collection FindObjectEx([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjCls oc);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern void RefreshNotify([In, Out, MarshalAs(UnmanagedType.Interface)] ref HObject hObj);
        /// <summary>
        /// The table name is marshalled as a BSTR in both directions, so the callee may also change
        /// the caller's string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        public virtual extern bool UsesTable([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sTable);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        public virtual extern void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        public virtual extern void SelectiveRefresh([In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjType ot);
    }
}
