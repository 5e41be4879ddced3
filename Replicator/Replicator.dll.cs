/*
 * Declares the managed view of an unmanaged COM interface for a profile object. The members read
 * and write content as MSXML nodes or XML text, plus options, hierarchy names, object lists, a
 * destination that is either HTTP or file based, and several flags. Further members ask the object
 * which inputs to request, collect user input, and run Execute against an HDocBase.Base instance.
 * No managed code implements the interface. Every call goes through COM interop to whichever
 * object the caller obtained it from.
 */
namespace Replicator
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport makes the runtime treat this as an unmanaged interface. Member order here defines
    /// the vtable slots used for early-bound calls, and each DispId is the id used for late-bound
    /// calls. Reordering, inserting or renumbering members would therefore send calls to different
    /// methods of the COM object. The Guid is the interface id the runtime queries the object for.
    /// No member uses PreserveSig, so a failing HRESULT surfaces as an exception, and a declared
    /// return value is the method's out-retval result.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(16)))]
    [System.Runtime.InteropServices.GuidAttribute("C3B1AABF-0A49-4ADC-996B-7753C098F6CD")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface ReplicationProfile___v0
    {
        
        /// <summary>
        /// The element crosses as a COM interface pointer, so at the moment of the call the object
        /// sees the caller's own DOM node rather than serialized text. The XML-string and
        /// file-based alternatives appear further down the interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030001)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetAllContent([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Interface)] MSXML2.IXMLDOMElement xe);
        
        /// <summary>
        /// Pairs with SetAllContent. The returned pointer is wrapped in a runtime callable wrapper,
        /// so the caller works with a live MSXML node rather than a string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030002)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        MSXML2.IXMLDOMElement GetAllContent();
        
        /// <summary>
        /// sXML goes over as a BSTR passed by reference with both In and Out, so the object may
        /// overwrite it. After the call, the caller's variable can hold a different string from the
        /// one passed.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030003)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetAllContentXML([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sXML);
        
        /// <summary>
        /// Text counterpart of GetAllContent. The BSTR result is converted into a new managed
        /// string on return.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030004)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetAllContentXML();
        
        /// <summary>
        /// Returns the whole profile document as an IXMLDOMDocument2 pointer, not just one element
        /// as GetAllContent does.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030005)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        MSXML2.IXMLDOMDocument2 GetProfileDoc();
        
        /// <summary>
        /// Takes a document pointer, so the caller and the object refer to the same MSXML document
        /// during the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030006)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetProfileDoc([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 xdProfile);
        
        /// <summary>
        /// Name and value are plain BSTR strings. A C# caller that leaves out psSide gets
        /// ParamsSide.psBothSides, because the default is a compile-time constant baked into the
        /// call site.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030007)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetOption([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sName, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sVal, [System.Runtime.InteropServices.InAttribute()] ParamsSide psSide = ParamsSide.psBothSides);
        
        /// <summary>
        /// Reads an option by name for the given side, defaulting to psBothSides exactly as
        /// SetOption does.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030008)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetOption([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sName, [System.Runtime.InteropServices.InAttribute()] ParamsSide psSide = ParamsSide.psBothSides);
        
        /// <summary>
        /// A string array passed by reference marshals by default as a SAFEARRAY of BSTR. Because
        /// it is In and Out, the object may replace the array, and the caller's variable then
        /// refers to the array that comes back.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030009)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetHierarchies([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string[] sHierNames, [System.Runtime.InteropServices.InAttribute()] ParamsSide psSide = ParamsSide.psBothSides);
        
        /// <summary>
        /// The SAFEARRAY result becomes a managed string array. psSide is a ref parameter marked
        /// Optional with a default. Because the interface is ComImport, C# lets callers pass it
        /// without ref or leave it out, in which case psBothSides is sent.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000A)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string[] GetHierarchies([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(ParamsSide.psBothSides)] ref ParamsSide psSide);
        
        /// <summary>
        /// ObjSetID is sent as a string, and ObjIDs as an In/Out SAFEARRAY that the object may
        /// replace, both scoped to psSide.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000B)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetObjectList([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string ObjSetID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string[] ObjIDs, [System.Runtime.InteropServices.InAttribute()] ParamsSide psSide = ParamsSide.psBothSides);
        
        /// <summary>
        /// ObjSetID and ObjIDs are both In/Out, so the object fills them in place. Unlike the other
        /// getters, psSide is typed object and marshalled as a VARIANT (UnmanagedType.Struct). A
        /// ParamsSide argument is boxed into that variant, and an omitted one is sent as a boxed
        /// psBothSides from DefaultParameterValue.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000C)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetObjectList([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string ObjSetID, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string[] ObjIDs, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(ParamsSide.psBothSides)] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] object psSide);
        
        /// <summary>
        /// The URL, user and password are required. The remaining four strings default to empty, so
        /// arguments a C# caller leaves out reach the object as empty BSTRs rather than as missing
        /// values.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000D)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetDestinationTypeHTTP([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sURL, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sUser, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sPwd, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sSaveSignature = "", [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sConnection = "", [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sFilter = "", [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sRefSign = "");
        
        /// <summary>
        /// Returns which destination kind the object holds, as a string. Its possible values are
        /// defined by the COM object, not by this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000E)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetDestinationType();
        
        /// <summary>
        /// Mirrors SetDestinationTypeHTTP with every value returned by reference. The first three
        /// arguments are required. The last four are Optional, so with ComImport a C# caller may
        /// omit them and the compiler supplies temporaries whose results are discarded.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000F)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetDestinationTypeHTTP([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sURL, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sUser, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sPwd, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sSaveSignature, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sConnection, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sFilter, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sRefSign);
        
        /// <summary>
        /// File counterpart of SetDestinationTypeHTTP. It takes a directory instead of URL and
        /// credentials, and sPackage in place of sConnection. The trailing strings again default to
        /// empty.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030010)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetDestinationTypeFile([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sDir, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sSaveSignature = "", [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sPackage = "", [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sFilter = "", [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sRefSign = "");
        
        /// <summary>
        /// Returns the file destination settings through ref parameters. Only sDir is required, and
        /// the four Optional ones may be omitted by a C# caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030011)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetDestinationTypeFile([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sDir, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sSaveSignature, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sPackage, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sFilter, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sRefSign);
        
        /// <summary>
        /// In a COM interface, bool marshals by default as VARIANT_BOOL, so the object receives a
        /// two-byte true or false value rather than a C int.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030012)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetIncremental([System.Runtime.InteropServices.InAttribute()] bool fIncremental);
        
        /// <summary>
        /// Reads back the flag written by SetIncremental, converted from VARIANT_BOOL to bool.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030013)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool GetIncremental();
        
        /// <summary>
        /// Flag setter with the same VARIANT_BOOL marshalling as SetIncremental.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030014)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetFilter([System.Runtime.InteropServices.InAttribute()] bool fFilter);
        
        /// <summary>
        /// Reads back the flag written by SetFilter.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030015)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool GetFilter();
        
        /// <summary>
        /// frmParent is an optional IDispatch. Because it carries IDispatchConstantAttribute, a C#
        /// caller that leaves it out sends a DispatchWrapper around null, which is a null dispatch
        /// pointer, rather than Type.Missing. The bool result comes back as a VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030016)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool GetUserInput([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)] [System.Runtime.CompilerServices.IDispatchConstantAttribute()] object frmParent);
        
        /// <summary>
        /// Same optional-parent handling as GetUserInput, with an HDocBase.Base interface pointer
        /// as a required first argument.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030018)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool GetUserPersonalizedInput([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Interface)] HDocBase.Base HDBase, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.IDispatch)] [System.Runtime.CompilerServices.IDispatchConstantAttribute()] object frmParent);
        
        /// <summary>
        /// HDBase is required. psSide is a VARIANT-marshalled object like the one in GetObjectList,
        /// so omitting it sends a boxed psBothSides. The result is the object's bool outcome, and
        /// failures it reports as HRESULTs still arrive as exceptions.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030019)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool Execute([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Interface)] HDocBase.Base HDBase, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(ParamsSide.psBothSides)] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] object psSide);
        
        /// <summary>
        /// Returns the identifier string stored by SetID.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003001A)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetID();
        
        /// <summary>
        /// Stores an identifier string on the object, which GetID returns.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003001B)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetID([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sID);
        
        /// <summary>
        /// Returns the description text stored by SetDescription.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003001C)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetDescription();
        
        /// <summary>
        /// Stores description text on the object, which GetDescription returns.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003001D)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetDescription([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sDescription);
        
        /// <summary>
        /// Takes thirteen Optional ref bool flags, each marshalled as VARIANT_BOOL by reference so
        /// the object can set it. Under ComImport, a C# caller may pass any of them without ref or
        /// omit them. Only variables passed by ref receive the values the object writes.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003002D)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool What2AskFor([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fIncremental, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fFilter, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fUser, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fPwd, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fOptions, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fURL, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fConnection, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fObjectList, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fHierarchies, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fFilterString, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fRefSignatureString, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fDirectory, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref bool fPackageName);
        
        /// <summary>
        /// Reads the acknowledgement flag that SetAckRequired writes. The name does not follow the
        /// Get prefix used by the other getters, so search for AckRequired when locating it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003002E)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool AckRequired();
        
        /// <summary>
        /// Writes the acknowledgement flag that AckRequired reads back.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x6003002F)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetAckRequired([System.Runtime.InteropServices.InAttribute()] bool fAck);
        
        /// <summary>
        /// Returns the object's messages as one BSTR string, converted to a managed string on
        /// return.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030043)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetReplicationMessages();
        
        /// <summary>
        /// Variant form of SetHierarchies. The names travel as a by-reference VARIANT rather than a
        /// typed string array, and the object may replace the value held in the caller's variable.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030044)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetHierarchiesV([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.Struct)] ref object sHierNamesV, [System.Runtime.InteropServices.InAttribute()] ParamsSide psSide = ParamsSide.psBothSides);
        
        /// <summary>
        /// Takes a file name as a BSTR. Unlike SetAllContent and SetAllContentXML, no XML node or
        /// text is passed in.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030045)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LoadAllContent([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sFile);
        
        /// <summary>
        /// Looks up one named HTTP destination parameter. The value is written back through
        /// sParamValue, whose incoming content is also sent to the object because the parameter is
        /// In/Out.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60030047)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetDestinationTypeHTTPParam([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] string sParamName, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(UnmanagedType.BStr)] ref string sParamValue);
    }
}
