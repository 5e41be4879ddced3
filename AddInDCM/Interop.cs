/*
 * Declares managed views of COM interfaces so .NET code can call methods on objects that live in a
 * COM server, plus one dispatch-only interface and a delegate with the same parameter list as its
 * single method. None of these types hold state or implementation. Every call is routed by the
 * runtime, through the interface's method table or by DispId, to the COM object behind the
 * reference. The interfaces pass objects to one another: _Application sets and returns an
 * EditObjContainer, and _EditObjContainer and __Application both exchange DalriLio.DBObject
 * values.
 */
namespace AddInDCM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// No InterfaceType is given, so the runtime treats this as a dual interface. Member order must
    /// match the COM method table slot order, because early-bound calls are dispatched by position.
    /// Reordering, inserting or removing a member would send calls to the wrong native method.
    /// </summary>
    [ComImport, Guid("9B3CD895-7343-42C7-8762-58BEBB4B62DE"), TypeLibType((short) 4304)]
    public interface _Application
    {
        /// <summary>
        /// InternalCall marks the method as having no managed body; the runtime forwards the call
        /// to the COM object. The DispId is used only when the member is invoked late-bound through
        /// IDispatch.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void SetDocsContainer([In, MarshalAs(UnmanagedType.Interface)] EditObjContainer DocsContainer);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        void NotifyBeforeSavingNewDoc([In, MarshalAs(UnmanagedType.Interface)] DalriLio.DBObject dbo);
        /// <summary>
        /// The returned interface pointer is wrapped in a runtime-callable wrapper, so callers
        /// receive a managed reference rather than a raw pointer.
        /// </summary>
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        EditObjContainer GetDocsContainer();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        bool Init([In] short i, [In, MarshalAs(UnmanagedType.IDispatch)] object oHDoc);
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        void CustomMenuClick([In, MarshalAs(UnmanagedType.BStr)] string MenuItem);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        void CustomMenuItemExpand();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        void FinalExit();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        void OnIdle();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        void DocTabChanged([In] short iHDocTab);
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        void DocTabVisibilityChanged([In] short iTab, [In] bool fShow);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        void DocumentModified([In, MarshalAs(UnmanagedType.Struct)] object vDocID);
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall)]
        void CurrentDocumentChanged([In, MarshalAs(UnmanagedType.Struct)] object vDocID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000c)]
        void CurrentObjectChanged([In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Struct)] object vKeyVal);
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall)]
        void ObjectMarkingChanged([MarshalAs(UnmanagedType.IDispatch), Out, In] ref object ObjId);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        void UnRegisterObjFrmHndlsAndHide();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030012)]
        void InitInHIS([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base par_HDBase);
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall)]
        void RegisterEPFSrcObj([In, MarshalAs(UnmanagedType.Interface)] IEPFDataSrc EPFSrcObj);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030014)]
        void SetMultiObjProperties([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Interface)] VBA.Collection collKeyVal, [In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 xmlDoc);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030015)]
        void SetObjProperties([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Struct)] object vKeyVal, [In, MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 xmlDoc);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030016)] [return: MarshalAs(UnmanagedType.Interface)]
        MSXML2.IXMLDOMElement GetObjPropsMultiEditXHTML([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Interface)] VBA.Collection collKeyVal);
        [DispId(0x6003001a), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)]
        MSXML2.IXMLDOMElement GetObjPropsXHTML([In, MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In, MarshalAs(UnmanagedType.BStr)] string sObjCls, [In, MarshalAs(UnmanagedType.Struct)] object vKeyVal, [In] short iProcessingMode = 1);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001b)]
        void CurrentVectorObjectChanged([In, MarshalAs(UnmanagedType.IDispatch)] object VDrawing, [In, MarshalAs(UnmanagedType.IDispatch)] object VObject);
    }

    /// <summary>
    /// Another dual interface whose member order is tied to the COM method table, so members must
    /// stay in their declared sequence.
    /// </summary>
    [ComImport, TypeLibType((short) 4304), Guid("EEBE7919-4033-4271-A827-47C2B1BF135A")]
    public interface _ObjTemplate
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        bool Check([In, MarshalAs(UnmanagedType.BStr)] string sChildIDFieldName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        void SetFrmType([In] bool fDocFrm);
        /// <summary>
        /// clFileNames is a VBA.Collection passed by interface pointer, so any items the callee
        /// adds to it are visible to the caller afterwards.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        void GenerateMultiple([In] short iCnt, [In, MarshalAs(UnmanagedType.Interface)] VBA.Collection clFileNames);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000a)]
        void Init([In, MarshalAs(UnmanagedType.Interface)] VBA.Collection colFields, [In, MarshalAs(UnmanagedType.IDispatch)] object frmProgress, [In, MarshalAs(UnmanagedType.Interface)] TSLDBTreeDef.ObjType ot);
    }

    /// <summary>
    /// Three members declared in slot order. Keep this order so the vtable positions stay aligned
    /// with the COM object.
    /// </summary>
    [ComImport, TypeLibType((short) 4304), Guid("B1C5467F-70EC-41A0-A15E-0185483C1A8C")]
    public interface _SeriesMan
    {
        /// <summary>
        /// Takes a TSLDBA._DBA reference and a table name as a BSTR, and returns the callee's bool
        /// result as a VARIANT_BOOL converted to a C# bool.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        bool Init([In, MarshalAs(UnmanagedType.Interface)] TSLDBA._DBA DBA, [In, MarshalAs(UnmanagedType.BStr)] string sTable);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        int GetID();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        void IDWasUsed();
    }

    [ComImport, Guid("AEABED8D-30C1-4571-B764-FEA8C6C0CC23"), TypeLibType((short) 4304)]
    public interface _TemplateField
    {
        /// <summary>
        /// vValue is marshaled as a VARIANT and sTemplateSeparator as a BSTR. A null string reaches
        /// the COM side as a null BSTR.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        bool Init([In, MarshalAs(UnmanagedType.Interface)] TSLDBTreeDef.FormFldDef FormFldDef, [In, MarshalAs(UnmanagedType.Struct)] object vValue, [In, MarshalAs(UnmanagedType.BStr)] string sTemplateSeparator);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        bool IsGenerated();
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetName();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetLabel();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        void GenerateNextValue();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)] [return: MarshalAs(UnmanagedType.Interface)]
        TSLDBTreeDef.AttribDef GetAttribDef();
        /// <summary>
        /// The result arrives as a VARIANT and is converted to a boxed .NET value. Callers must
        /// check its runtime type before casting.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)] [return: MarshalAs(UnmanagedType.Struct)]
        object GetCurrentValue();
    }

    /// <summary>
    /// Dual interface for a container handling DalriLio.DBObject instances; as with the others,
    /// member order must match the COM method table.
    /// </summary>
    [ComImport, TypeLibType((short) 4304), Guid("0E87048F-1351-4C45-8202-5DDEAF4D91F5")]
    public interface _EditObjContainer
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        void Init([In, MarshalAs(UnmanagedType.IDispatch)] object edObj);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        void InitMulti([In, MarshalAs(UnmanagedType.Interface)] VBA.Collection colMarkedDbo);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        void ResetMulti();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        void ResetAfterSave();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        void SetType([In] bool fDocsForm);
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        void SetFileName([In, MarshalAs(UnmanagedType.BStr)] string sFileName);
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        void ShowNew([In, MarshalAs(UnmanagedType.Interface)] DalriLio.DBObject dbo);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)] [return: MarshalAs(UnmanagedType.Interface)]
        DalriLio.DBObject GetCurrObj();
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        void CopyCurrObj();
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall)]
        bool CanPaste();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000b)]
        void FlushChanges([In] bool fAsk);
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall)]
        bool FlushChangesEx([In] bool fAsk, [In] bool fSavingB4DrawOrSelect);
        /// <summary>
        /// Unlike FlushChangesEx, which returns a bool, this variant returns a short. Its values
        /// are defined by the COM implementation.
        /// </summary>
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall)]
        short FlushChangesSingleEx([In] bool fAsk, [In] bool fSavingB4DrawOrSelect, [In] bool bFinal);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        void ShowObject([In, MarshalAs(UnmanagedType.Interface)] DalriLio.DBObject dbObj, [In] bool fNew);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030014)]
        bool IsEditedNew();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030016)]
        bool IsModified();
    }

    /// <summary>
    /// InterfaceIsIDispatch makes this a pure dispatch interface. Members are reached only through
    /// IDispatch by DispId, so the DispId values, not the declaration order, must match the COM
    /// side.
    /// </summary>
    [ComImport, Guid("DEC1583E-68D2-4CAA-B122-B5EE9020E793"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType((short) 4240)]
    public interface __Application
    {
        /// <summary>
        /// PreserveSig keeps the method signature exactly as declared instead of having the runtime
        /// add an HRESULT-to-exception translation layer.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void BeforeSavingNewDoc([In, MarshalAs(UnmanagedType.Interface)] DalriLio.DBObject dbo);
    }

    /// <summary>
    /// ComVisible(false) keeps this delegate out of any type library exported from the assembly.
    /// Its parameter marshaling mirrors BeforeSavingNewDoc, so a handler receives the same DBObject
    /// argument.
    /// </summary>
    [ComVisible(false)]
    public delegate void __Application_BeforeSavingNewDocEventHandler([In, MarshalAs(UnmanagedType.Interface)] DalriLio.DBObject dbo);
}
