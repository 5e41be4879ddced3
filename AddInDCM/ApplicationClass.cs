/*
 * Exposes a COM object's methods to managed code. Every member of ApplicationClass is an extern
 * declaration that the runtime forwards to the COM object registered under the class GUID, so no
 * method here has a managed body. Callers pass in a documents container, a database base object,
 * key values and MSXML documents, and get back the container or XHTML elements. The other methods
 * report tab, document and object changes to the COM side. Its outgoing event interface,
 * __Application, is implemented by __Application_SinkHelper.
 */
namespace AddInDCM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using AddInDCM;
    using Base = HDocBase.Base;
    using Collection = VBA.Collection;
    using DBObject = DalriLio.DBObject;

    /// <summary>
    /// ComImport together with the Guid makes new ApplicationClass() create the COM object by that
    /// class id. ClassInterfaceType.None means no class interface is generated, so code reaches the
    /// members through _Application, Application or the event interface. FCanCreate marks the type
    /// as creatable.
    /// </summary>
    [ComImport, ComSourceInterfaces(typeof(__Application)), ClassInterface(ClassInterfaceType.None), Guid("BE3D8899-6933-4CD8-BE57-D8D836860929"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class ApplicationClass : _Application, Application, __Application_Event
    {
        /// <summary>
        /// Each DispId must equal the dispatch id the COM object assigns to that method, because
        /// late-bound IDispatch callers find members by these numbers. InternalCall with the
        /// Runtime code type means the runtime supplies the call, so there is no body to edit.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetDocsContainer([In, MarshalAs(UnmanagedType.Interface)] EditObjContainer DocsContainer);
        /// <summary>
        /// dbo is passed as a COM interface pointer of the same DBObject type that
        /// __Application_SinkHelper.BeforeSavingNewDoc receives on the event side.
        /// </summary>
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void NotifyBeforeSavingNewDoc([In, MarshalAs(UnmanagedType.Interface)] DBObject dbo);
        /// <summary>
        /// This is the counterpart of SetDocsContainer, and its return value is marshaled back as a
        /// COM interface pointer.
        /// </summary>
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EditObjContainer GetDocsContainer();
        /// <summary>
        /// oHDoc is marshaled as IDispatch, so any object passed in must expose IDispatch for the
        /// call to succeed.
        /// </summary>
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Init([In] short i, [In, MarshalAs(UnmanagedType.IDispatch)] object oHDoc);
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CustomMenuClick([In, MarshalAs(UnmanagedType.BStr)] string MenuItem);
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CustomMenuItemExpand();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void FinalExit();
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void OnIdle();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void DocTabChanged([In] short iHDocTab);
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void DocTabVisibilityChanged([In] short iTab, [In] bool fShow);
        /// <summary>
        /// UnmanagedType.Struct marshals vDocID as a VARIANT, so the id can be any
        /// VARIANT-compatible value such as a number or a string. The same holds for the vDocID and
        /// vKeyVal parameters below.
        /// </summary>
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void DocumentModified([In, MarshalAs(UnmanagedType.Struct)] object vDocID);
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CurrentDocumentChanged([In, MarshalAs(UnmanagedType.Struct)] object vDocID);
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CurrentObjectChanged([In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Struct)] object vKeyVal);
        /// <summary>
        /// Because the parameter is ref with In and Out, the COM side may replace ObjId, and the
        /// caller's variable holds the new reference after the call.
        /// </summary>
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ObjectMarkingChanged([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ObjId);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void UnRegisterObjFrmHndlsAndHide();
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void InitInHIS([In, MarshalAs(UnmanagedType.Interface)] Base par_HDBase);
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RegisterEPFSrcObj([In, MarshalAs(UnmanagedType.Interface)] IEPFDataSrc EPFSrcObj);
        /// <summary>
        /// This is the multi-object counterpart of SetObjProperties. The keys come as a VBA
        /// Collection instead of a single VARIANT key, and xmlDoc is an MSXML2 DOM document passed
        /// as an interface.
        /// </summary>
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetMultiObjProperties([In, MarshalAs(UnmanagedType.Interface)] Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Interface)] Collection collKeyVal, [In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 xmlDoc);
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetObjProperties([In, MarshalAs(UnmanagedType.Interface)] Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Struct)] object vKeyVal, [In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 xmlDoc);
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern MSXML2.IXMLDOMElement GetObjPropsMultiEditXHTML([In, MarshalAs(UnmanagedType.Interface)] Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Interface)] Collection collKeyVal);
        /// <summary>
        /// iProcessingMode defaults to 1. The default is compiled into each caller, so changing it
        /// here reaches callers only after they are rebuilt.
        /// </summary>
        [DispId(0x6003001a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern MSXML2.IXMLDOMElement GetObjPropsXHTML([In, MarshalAs(UnmanagedType.Interface)] Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Struct)] object vKeyVal, [In] short iProcessingMode = 1);
        /// <summary>
        /// Both the drawing and the object are marshaled as IDispatch pointers, so callers may pass
        /// any automation object.
        /// </summary>
        [DispId(0x6003001b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CurrentVectorObjectChanged([In, MarshalAs(UnmanagedType.IDispatch)] object VDrawing, [In, MarshalAs(UnmanagedType.IDispatch)] object VObject);
    }
}
