/*
 * Declares a COM interface through which managed code calls an unmanaged application object.
 * ComImport plus the Guid make the runtime obtain this interface from a COM object by its IID, and
 * each method has no managed body, so every call is marshalled to the COM implementation.
 * Arguments cross as interface pointers, IDispatch references, BSTR strings, VARIANTs and 16-bit
 * integers, and the attributes on each parameter fix that wire format. No state is held on the
 * managed side.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AddInDCM
{
    /// <summary>
    /// The Guid must equal the interface's IID in the registered type library. FHidden only hides
    /// the interface from type browsers and does not change how calls are made.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("6EEFDF33-F815-41F8-A241-827C26A99AA0")]
    public interface Application___v0
    {
        /// <summary>
        /// Early-bound calls use vtable slots in declaration order, so reordering or removing
        /// members here would call the wrong COM method. The DispId matters only for late-bound
        /// IDispatch calls.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        void SetDocsContainer([In, MarshalAs(UnmanagedType.Interface)] EditObjContainer DocsContainer);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        void NotifyBeforeSavingNewDoc([In, MarshalAs(UnmanagedType.Interface)] DalriLio.DBObject dbo);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EditObjContainer GetDocsContainer();

        /// <summary>
        /// short marshals as a 16-bit integer, so i cannot go outside -32768..32767. oHDoc is
        /// passed as an untyped IDispatch pointer rather than as a specific interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        bool Init([In] short i, [In, MarshalAs(UnmanagedType.IDispatch)] object oHDoc);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        void CustomMenuClick([In, MarshalAs(UnmanagedType.BStr)] string MenuItem);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        void CustomMenuItemExpand();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        void FinalExit();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        void OnIdle();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        void DocTabChanged([In] short iHDocTab);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        void DocTabVisibilityChanged([In] short iTab, [In] bool fShow);

        /// <summary>
        /// UnmanagedType.Struct marshals the object as a VARIANT, so vDocID can carry a number or a
        /// string, and a null reference arrives as an empty variant.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        void DocumentModified([In, MarshalAs(UnmanagedType.Struct)] object vDocID);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        void CurrentDocumentChanged([In, MarshalAs(UnmanagedType.Struct)] object vDocID);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        void CurrentObjectChanged([In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Struct)] object vKeyVal);

        /// <summary>
        /// ObjId is in/out, so the COM side may replace the reference, and after the call the
        /// caller's variable holds whatever IDispatch came back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        void ObjectMarkingChanged([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ObjId);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        void UnRegisterObjFrmHndlsAndHide();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        void InitInHIS([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base par_HDBase);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809363)]
        void RegisterEPFSrcObj([In, MarshalAs(UnmanagedType.Interface)] IEPFDataSrc EPFSrcObj);

        /// <summary>
        /// This multi-object form takes the keys as a VBA Collection, where SetObjProperties below
        /// takes a single VARIANT key. The XML goes across as an MSXML2 DOM interface, not as a
        /// managed XML type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        void SetMultiObjProperties([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Interface)] VBA.Collection collKeyVal, [In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 xmlDoc);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        void SetObjProperties([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Struct)] object vKeyVal, [In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 xmlDoc);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809366)]
        [return: MarshalAs(UnmanagedType.Interface)]
        MSXML2.IXMLDOMElement GetObjPropsMultiEditXHTML([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Interface)] VBA.Collection collKeyVal);

        /// <summary>
        /// iProcessingMode defaults to 1 in C#, so a call such as GetObjPropsXHTML(b, "X", k)
        /// passes 1 for it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809370)]
        [return: MarshalAs(UnmanagedType.Interface)]
        MSXML2.IXMLDOMElement GetObjPropsXHTML([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Struct)] object vKeyVal, [In] short iProcessingMode = 1);

        /// <summary>
        /// Both arguments arrive as untyped IDispatch references, so their members can only be
        /// reached through late binding or a cast to a known interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809371)]
        void CurrentVectorObjectChanged([In, MarshalAs(UnmanagedType.IDispatch)] object VDrawing, [In, MarshalAs(UnmanagedType.IDispatch)] object VObject);
    }
}
