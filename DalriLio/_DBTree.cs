// The default interface of DBTreeClass, which the declarations name but don't hold: the members of
// DBTreeClass itself, as interface members.
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using VBA;
using TSLDBTreeDef;

namespace DalriLio
{
    /// <summary>
    /// Uses the same 4304 flag set as _CachedTable under its own interface ID, and member order
    /// again fixes the vtable slots.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("5E01D2A8-3C58-49E2-A02A-585C8DBAAACF")]
    [System.Runtime.InteropServices.TypeLibType((short)4304)]
    public interface _DBTree
    {
        /// <summary>
        /// Both arguments are In/Out by ref, so the callee may replace the caller's TreeDef and
        /// DBTreeRun references.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref TreeDef td, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTreeRun tr);
        /// <summary>
        /// The ObjType goes by ref In/Out, so the caller's reference may be replaced.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        bool IsObjTypeIn([In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjType ot);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        [return: MarshalAs(UnmanagedType.Interface)]
        HObject GetRoot();
        /// <summary>
        /// Returns the interface type that Init takes as its second argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DBTreeRun GetDBTreeRun();
        /// <summary>
        /// Returns the interface type that Init takes as its first argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TreeDef GetTreeDef();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Interface)]
        HObject FindObject([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
        /// <summary>
        /// Takes an ObjCls besides the DBObject, both by ref, and returns a VBA.Collection instead
        /// of a single HObject.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Collection FindObjectEx([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjCls oc);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        void RefreshNotify([In, Out, MarshalAs(UnmanagedType.Interface)] ref HObject hObj);
        /// <summary>
        /// The table name is a BSTR passed by ref In/Out, so the caller's string may be replaced.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        bool UsesTable([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sTable);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        void Refresh();
        /// <summary>
        /// Takes an ObjType by ref like IsObjTypeIn, whereas Refresh takes no arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        void SelectiveRefresh([In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjType ot);
    }
}
