/*
 * Declares a COM coclass that FCanCreate marks as creatable, so new ObjTemplateClass() asks COM to
 * create the object registered under this Guid. Its four methods have no managed body and forward
 * every call to the unmanaged implementation.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AddInDCM
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("19D4D8AE-A775-4D55-A9D8-35446B4153CF")]
    [ClassInterface(ClassInterfaceType.None)]
    public class ObjTemplateClass : _ObjTemplate, ObjTemplate
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        public virtual extern bool Check([In, MarshalAs(UnmanagedType.BStr)] string sChildIDFieldName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        public virtual extern void SetFrmType([In] bool fDocFrm);

        /// <summary>
        /// iCnt is 16-bit, so at most 32767 can be passed in one call, and clFileNames crosses as a
        /// VBA Collection interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        public virtual extern void GenerateMultiple([In] short iCnt, [In, MarshalAs(UnmanagedType.Interface)] VBA.Collection clFileNames);

        /// <summary>
        /// frmProgress is typed only as IDispatch, so any COM-visible object can be passed for it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        public virtual extern void Init([In, MarshalAs(UnmanagedType.Interface)] VBA.Collection colFields, [In, MarshalAs(UnmanagedType.IDispatch)] object frmProgress, [In, MarshalAs(UnmanagedType.Interface)] TSLDBTreeDef.ObjType ot);
    }
}
