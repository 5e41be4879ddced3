/*
 * Declares managed views of an external COM component so .NET code can call it and receive its
 * notification. _Base and Base___v1 carry the same methods with the same signatures and dispatch
 * IDs, and Base___v1 adds a DisableWindowsAuthentication property. Every method is InternalCall
 * with a Runtime code type, so there are no managed bodies: the runtime forwards each call to the
 * COM object using exactly these signatures. __Base is a dispatch-only interface with a single
 * BackgroundProcessing member at dispatch ID 1, and the delegate at the end has the same
 * parameterless void shape. The GUIDs, dispatch IDs, member order and marshaling attributes must
 * all match the component's type library.
 */
namespace HDocBase
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Security.Permissions;
    using TSLDBA;
    using TSLDBTreeDef;
    using TSLPresents;
    using VBA;
    using TSLLinks;
    using MSXML2;

    /// <summary>
    /// InterfaceIsIDispatch makes every call go through IDispatch::Invoke by dispatch ID rather
    /// than by vtable slot, so here the DispId matters and member order does not. TypeLibType
    /// 0x1090 combines the dispatchable, nonextensible and hidden type flags.
    /// </summary>
    [Guid("1633DA96-3619-48B2-8364-A816D6C94CD3"), TypeLibType((short) 0x1090), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport]
    public interface __Base
    {
        /// <summary>
        /// Dispatch ID 1 is the identity the component uses for this member. The delegate at the
        /// end of the namespace has the same parameterless void signature.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1), PreserveSig]
        void BackgroundProcessing();
    }

    /// <summary>
    /// This interface has no InterfaceType attribute, so the runtime treats it as dual and binds
    /// calls early through the vtable. Its members must stay in exactly this order: inserting,
    /// removing or reordering one shifts every later slot and sends calls to the wrong COM method.
    /// TypeLibType 0x10d0 adds the dual flag to the dispatchable, nonextensible and hidden flags
    /// used by __Base.
    /// </summary>
    [Guid("DAAB9B30-60BB-48AE-87C1-E76DA5C433DE"), TypeLibType((short) 0x10d0), ComImport]
    public interface _Base
    {
        /// <summary>
        /// Dispatch IDs start at 0x60030000 and rise member by member, but further down some values
        /// are skipped, for example 0x6003001b to 0x6003001e and 0x60030028 to 0x60030033. They
        /// therefore cannot be regenerated by counting, and each must equal the ID in the type
        /// library.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030000)]
        void SetUISink([In, MarshalAs(UnmanagedType.Interface)] IUISink uis);
        /// <summary>
        /// A returned interface pointer is wrapped in a runtime callable wrapper, and a null COM
        /// pointer arrives as null.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030001)] [return: MarshalAs(UnmanagedType.Interface)]
        IUISink GetUISink();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030002)]
        void CloneFromPeer([In, MarshalAs(UnmanagedType.Interface)] Base PeerHDBase);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030003)] [return: MarshalAs(UnmanagedType.Interface)]
        _DBA GetDBA();
        /// <summary>
        /// BStr return marshaling copies the COM string into a managed string and releases the
        /// BSTR, so callers get an ordinary string. A null BSTR comes back as null.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030004)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetCommonLoginUserName();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030005)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetCommonLoginPassword();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030006)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetLoginTable();
        /// <summary>
        /// Without a MarshalAs attribute, bool crosses the COM boundary as a VARIANT_BOOL, where
        /// true is -1 rather than 1. The same applies to the bool results and the property below.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030007)]
        void BackgroundProcessingNeeded([In] bool fNeeded);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030008)]
        bool IsBackgroundProcessingNeeded();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030009)]
        void RaiseBackgroundProcessingEvent();
        /// <summary>
        /// An In-only BSTR parameter is copied to the component for the duration of the call, and
        /// nothing the component writes into it comes back to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000a)]
        void SetHDocAppName([In, MarshalAs(UnmanagedType.BStr)] string sAppName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000b)] [return: MarshalAs(UnmanagedType.Interface)]
        DBTreeRun GetDBTreeRun();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000c)] [return: MarshalAs(UnmanagedType.Interface)]
        Collection GetDocTypes();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000d)] [return: MarshalAs(UnmanagedType.Interface)]
        ObjType GetBaseDocType();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000e)] [return: MarshalAs(UnmanagedType.Interface)]
        AttribDef GetTypeIDAttrDef();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000f)] [return: MarshalAs(UnmanagedType.Interface)]
        TSLDocMan.DocumentDatabase GetDocMan();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030010)]
        void UnInitDocMan();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030011)] [return: MarshalAs(UnmanagedType.Interface)]
        Presents GetPresents();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030012)]
        void UnInitPresents();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030013)] [return: MarshalAs(UnmanagedType.Interface)]
        Links GetLinks();
        /// <summary>
        /// No member here has PreserveSig, so the runtime throws any failing HRESULT from the
        /// component as an exception. The bool is only the value the method itself returns, and it
        /// is separate from that error path.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030014)]
        bool InitToolsFromXML([In, MarshalAs(UnmanagedType.Interface)] IXMLDOMElement xmlCfg);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030015)]
        bool InitTools([In, MarshalAs(UnmanagedType.Interface)] _DBA DB);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030016)]
        void UnInitTools();
        /// <summary>
        /// All three arguments travel one way, into the component.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030017)]
        void SetOpenDBParams([In] bool fMSAccess, [In, MarshalAs(UnmanagedType.BStr)] string sExternalMDB, [In, MarshalAs(UnmanagedType.BStr)] string sExternalMDA);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030018)]
        void ClearOpenDBParams();
        /// <summary>
        /// sUserName and sPassword are passed by reference as In/Out, so the component can replace
        /// them and the caller's variables hold the new values afterwards. vDBActVer is marshaled
        /// as a VARIANT in both directions, which lets the component hand back a value of any
        /// VARIANT type through the caller's object variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030019)] [return: MarshalAs(UnmanagedType.Interface)]
        _DBA OpenDB([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword, [In, MarshalAs(UnmanagedType.BStr)] string sDBVer, [In] bool fDoubleLogin, [In, MarshalAs(UnmanagedType.BStr)] string parIniFileName, [MarshalAs(UnmanagedType.BStr), In, Optional, DefaultParameterValue("")] string sVariantID, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object vDBActVer);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003001a)]
        void CloseDB();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003001f)]
        bool AllowAdm();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030025)] [return: MarshalAs(UnmanagedType.Interface)]
        TSLLOG.Logger GetLogger();
        /// <summary>
        /// The sMetaName argument is sent as a BSTR and the result returns as a managed string,
        /// following the same BStr rules as the getters above.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030026)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetSysTableName([In, MarshalAs(UnmanagedType.BStr)] string sMetaName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030027)] [return: MarshalAs(UnmanagedType.Interface)]
        Collection GetColSysTableNames();
        /// <summary>
        /// In this interface the method sits in the last vtable slot, so anything added after it
        /// would have to exist in the component at the matching position.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030034)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetDBVersion();
    }

    /// <summary>
    /// This interface repeats every _Base member with the same dispatch IDs, signatures and order,
    /// then adds one property. Like _Base it has no InterfaceType attribute, so it is vtable-bound:
    /// the shared members must keep the _Base order for the property accessors to land in the slots
    /// after GetDBVersion. Its TypeLibType 0x10 is just the hidden flag.
    /// </summary>
    [Guid("C9488246-FF01-456D-84BF-2CFBFDE0CA3D"), TypeLibType((short) 0x10), ComImport]
    public interface Base___v1
    {
        /// <summary>
        /// This member occupies the first slot after the IDispatch methods. Every later member's
        /// slot is counted from here, as in _Base.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030000)]
        void SetUISink([In, MarshalAs(UnmanagedType.Interface)] IUISink uis);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030001)] [return: MarshalAs(UnmanagedType.Interface)]
        IUISink GetUISink();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030002)]
        void CloneFromPeer([In, MarshalAs(UnmanagedType.Interface)] Base PeerHDBase);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030003)] [return: MarshalAs(UnmanagedType.Interface)]
        _DBA GetDBA();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030004)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetCommonLoginUserName();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030005)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetCommonLoginPassword();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030006)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetLoginTable();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030007)]
        void BackgroundProcessingNeeded([In] bool fNeeded);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030008)]
        bool IsBackgroundProcessingNeeded();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030009)]
        void RaiseBackgroundProcessingEvent();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000a)]
        void SetHDocAppName([In, MarshalAs(UnmanagedType.BStr)] string sAppName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000b)] [return: MarshalAs(UnmanagedType.Interface)]
        DBTreeRun GetDBTreeRun();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000c)] [return: MarshalAs(UnmanagedType.Interface)]
        Collection GetDocTypes();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000d)] [return: MarshalAs(UnmanagedType.Interface)]
        ObjType GetBaseDocType();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000e)] [return: MarshalAs(UnmanagedType.Interface)]
        AttribDef GetTypeIDAttrDef();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000f)] [return: MarshalAs(UnmanagedType.Interface)]
        TSLDocMan.DocumentDatabase GetDocMan();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030010)]
        void UnInitDocMan();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030011)] [return: MarshalAs(UnmanagedType.Interface)]
        Presents GetPresents();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030012)]
        void UnInitPresents();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030013)] [return: MarshalAs(UnmanagedType.Interface)]
        Links GetLinks();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030014)]
        bool InitToolsFromXML([In, MarshalAs(UnmanagedType.Interface)] IXMLDOMElement xmlCfg);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030015)]
        bool InitTools([In, MarshalAs(UnmanagedType.Interface)] _DBA DB);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030016)]
        void UnInitTools();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030017)]
        void SetOpenDBParams([In] bool fMSAccess, [In, MarshalAs(UnmanagedType.BStr)] string sExternalMDB, [In, MarshalAs(UnmanagedType.BStr)] string sExternalMDA);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030018)]
        void ClearOpenDBParams();
        /// <summary>
        /// This has the same in/out contract as _Base.OpenDB, so the call may overwrite the
        /// caller's name and password variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030019)] [return: MarshalAs(UnmanagedType.Interface)]
        _DBA OpenDB([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword, [In, MarshalAs(UnmanagedType.BStr)] string sDBVer, [In] bool fDoubleLogin, [In, MarshalAs(UnmanagedType.BStr)] string parIniFileName, [MarshalAs(UnmanagedType.BStr), In, Optional, DefaultParameterValue("")] string sVariantID, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object vDBActVer);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003001a)]
        void CloseDB();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003001f)]
        bool AllowAdm();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030025)] [return: MarshalAs(UnmanagedType.Interface)]
        TSLLOG.Logger GetLogger();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030026)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetSysTableName([In, MarshalAs(UnmanagedType.BStr)] string sMetaName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030027)] [return: MarshalAs(UnmanagedType.Interface)]
        Collection GetColSysTableNames();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030034)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetDBVersion();
        /// <summary>
        /// The getter and setter share one dispatch ID, 0x68030035, and late-bound callers tell
        /// them apart by invoke kind (property get versus property put). Early-bound calls use the
        /// two accessor vtable slots that follow GetDBVersion.
        /// </summary>
        [DispId(0x68030035)]
        bool DisableWindowsAuthentication { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030035)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030035)] [param: In] set; }
    }

    /// <summary>
    /// ComVisible(false) keeps this delegate out of anything exported to COM. Its parameterless
    /// void signature matches __Base.BackgroundProcessing.
    /// </summary>
    [ComVisible(false)]
    public delegate void __Base_BackgroundProcessingEventHandler();
}
