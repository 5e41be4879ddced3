/*
 * Exposes COM types to .NET so managed code can drive them through runtime-callable wrappers.
 * There is one interface describing a tree node, plus four imported coclasses for dictionary
 * lookups, hierarchy filtering and key values. No logic runs in managed code: each member is a
 * declaration whose call the runtime marshals to the underlying COM object, converting arguments
 * as their MarshalAs attributes say and copying ref arguments back afterwards. The types meet
 * through their signatures: GetChildren takes a _IHierarchyFilter, which both filter classes
 * implement, so any state they share lives inside the COM objects. The assembly attribute stamps
 * the version that references to this interop assembly bind against.
 */
[assembly: System.Reflection.AssemblyVersionAttribute("15.5.0.0")]
namespace DalriLio {
    
    
    /// <summary>
    /// ComImport with this Guid makes the runtime treat the interface as the COM interface of that
    /// IID, so casting a COM object to it performs a QueryInterface. TypeLibTypeFlags value 16 is
    /// FHidden, which hides it from type-library browsers. No InterfaceTypeAttribute is given, so
    /// the default dual layout applies and the member order must match the COM vtable; reordering
    /// members would call the wrong slots.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(16)))]
    [System.Runtime.InteropServices.GuidAttribute("2FEAFF81-6CC5-4033-BE59-5DD020C2AFBA")]
    public interface HObject___v0 {
        
        /// <summary>
        /// Both accessors pass the object as a COM interface pointer. The DispId lets late-bound
        /// callers reach the property through IDispatch::Invoke instead of the vtable.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938442)]
        DBObject m_DBObjectH {
            // The getter hands back an interface pointer that the runtime wraps in a managed
            // wrapper; a null pointer arrives as null.
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            // InAttribute marshals the assigned value into the call only; nothing is copied back
            // to the caller.
            [param: System.Runtime.InteropServices.InAttribute()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }
        
        /// <summary>
        /// Every parameter is ref with In and Out, so each is passed by reference and whatever the
        /// COM side writes replaces the caller's variable after the call. The result is a VARIANT
        /// (UnmanagedType.Struct), so callers receive a boxed value or null and must check its
        /// type. rs is marshaled as IDispatch, so any late-bound automation object fits.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object Init(
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBTree dbt, 
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.ObjCls oc, 
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref HObject Parent, 
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object rs);
        
        /// <summary>
        /// Same shape as Init, except the last argument is an interface-typed DBObject rather than
        /// an IDispatch object.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object InitTemporary(
                             [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBTree dbt, 
                             [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.ObjCls oc, 
                             [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref HObject Parent, 
                             [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo);
        
        /// <summary>
        /// The HRESULT is hidden: a failing HRESULT surfaces as a thrown COMException, and the bool
        /// is the method's return value, marshaled from VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        bool IsRoot();
        
        /// <summary>
        /// The BSTR result is converted by the marshaller into a managed string, and the native
        /// string is freed.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetLabel();
        
        /// <summary>
        /// Takes no arguments, so the answer comes only from the COM object's own state.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        bool HasChildren();
        
        /// <summary>
        /// sUserName is an In/Out BSTR reference, so the COM side may replace the caller's string
        /// when it returns.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        bool HasVisibleChildren([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sUserName);
        
        /// <summary>
        /// Returns a VBA.Collection. Both arguments are optional: an omitted fLoad defaults to
        /// true, and hf carries IDispatchConstantAttribute, so an omitted filter is passed as an
        /// IDispatch constant. Either filter class below can be passed as hf because each
        /// implements _IHierarchyFilter.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        VBA.Collection GetChildren(
                                   [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] [System.Runtime.CompilerServices.IDispatchConstantAttribute()] ref _IHierarchyFilter hf, 
                                   [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] ref bool fLoad);
        
        /// <summary>
        /// The result is an interface pointer wrapped by the runtime; a null pointer becomes null.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809356)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        HObject GetParent();
        
        /// <summary>
        /// Same pattern as GetParent: an interface pointer wrapped for managed use.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809357)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        DBObject GetDBObject();
        
        /// <summary>
        /// Returns a TSLDBTreeDef.ObjCls interface pointer from the other type library.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809358)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        TSLDBTreeDef.ObjCls GetClass();
        
        /// <summary>
        /// Returns the DBTree interface pointer, the same type Init and InitTemporary receive as
        /// dbt.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809359)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        DBTree GetTree();
        
        /// <summary>
        /// dbo is passed by reference, so the callee may replace the caller's DBObject. The result
        /// is an HObject wrapper, or null when the COM side returns no pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809361)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        HObject FindInMemory([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo);
        
        /// <summary>
        /// Adds an ObjCls argument next to the DBObject; both are In/Out references.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809362)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        HObject FindInMemoryExAny(
                                  [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo, 
                                  [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.ObjCls oc);
        
        /// <summary>
        /// fMeToo is a VARIANT_BOOL passed by reference with In and Out, so the callee can change
        /// the caller's flag.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809363)]
        void DisconnectParent([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool fMeToo);
        
        /// <summary>
        /// sTable goes in as an In/Out BSTR, and the VARIANT_BOOL result comes back as true or
        /// false.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809364)]
        bool UsesTable([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sTable);
        
        /// <summary>
        /// Has no arguments and no result. Its effect is only on the COM object's state, and
        /// failure appears only as an exception raised from the HRESULT.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809365)]
        void Refresh();
        
        /// <summary>
        /// ot is an interface-typed TSLDBTreeDef.ObjType passed by reference.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809366)]
        void SelectiveRefresh([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ot);
        
        /// <summary>
        /// Returns a string that the COM object produces as a BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809367)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string Marshall();
        
        /// <summary>
        /// Takes the candidate HObject as an In/Out interface reference and returns VARIANT_BOOL as
        /// bool.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809369)]
        bool CanLinkHere([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref HObject ho);
        
        /// <summary>
        /// Same argument as CanLinkHere; nothing in these declarations makes callers invoke one
        /// before the other.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809370)]
        void LinkHere([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref HObject ho);
        
        /// <summary>
        /// The HObject passed as ho and the HObject returned both cross as interface pointers.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809371)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        HObject PrepareCopyObject([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref HObject ho);
        
        /// <summary>
        /// get_, let_ and set_ClientData share DispId 1745027072 because they are the get, let and
        /// set accessors of one indexed COM property keyed by sKey. IDispatch callers choose among
        /// them by invoke kind (property get, put or putref), and the value travels as a VARIANT.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027072)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object get_ClientData([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sKey);
        
        /// <summary>
        /// let_ is the value-assignment accessor (PROPERTYPUT). p1 is In only, so the assigned
        /// value is not copied back to the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027072)]
        void let_ClientData(
                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sKey, 
                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object p1);
        
        /// <summary>
        /// set_ is the reference-assignment accessor (PROPERTYPUTREF), the form used when assigning
        /// object references; as with let_, sKey is In/Out and p1 is In only.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027072)]
        void set_ClientData(
                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sKey, 
                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object p1);
        
        /// <summary>
        /// xmlParent is an MSXML DOM element passed by reference. fWithSubtree and fExportNulls are
        /// VARIANT_BOOL flags the callee may also write back, and the result is another MSXML
        /// element pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809378)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        MSXML2.IXMLDOMElement ExportToXML(
                                          [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlParent, 
                                          [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool fWithSubtree, 
                                          [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool fExportNulls);
        
        /// <summary>
        /// Replaces the two flags of ExportToXML with an int bit mask passed by reference and an
        /// optional VARIANT, vExtra, which callers may omit.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809379)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        MSXML2.IXMLDOMElement ExportToXMLEx(
                                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlParent, 
                                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref int lOptionsMask, 
                                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vExtra);
        
        /// <summary>
        /// Follows the same In/Out BSTR pattern as HasVisibleChildren and returns VARIANT_BOOL as
        /// bool.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809380)]
        bool IsVisible4User([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sUserName);
        
        /// <summary>
        /// Here cnth and lOptionsMask are passed by value and In only, so the callee cannot change
        /// them for the caller. vExtra stays an In/Out VARIANT, and cnth is an MSXML SAX content
        /// handler interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809393)]
        void ExportToSax([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] MSXML2.IVBSAXContentHandler cnth, 
                         [System.Runtime.InteropServices.InAttribute()] int lOptionsMask, 
                         [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vExtra);
    }
    
    /// <summary>
    /// Imported coclass: new IDictHelperClass() asks COM to create the object registered under this
    /// Guid, and the runtime wraps it. ClassInterfaceType.None means no class interface is exposed,
    /// so calls reach the object through _IDictHelper and IDictHelper.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("708D102D-3837-11D3-8F43-00E029198AB7")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class IDictHelperClass : System.Object, _IDictHelper, IDictHelper {
        
        /// <summary>
        /// extern with MethodImplOptions.InternalCall means there is no managed body; the runtime
        /// forwards the call to the COM object through the implemented interface. All three
        /// arguments are In/Out references, and the result is a VARIANT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object DictValue2Key(
                                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ot, 
                                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.FormFldDef FormFldDef, 
                                            [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sDictValue);
        
        /// <summary>
        /// Same argument shape as DictValue2Key, but the third argument is an In/Out VARIANT
        /// instead of a BSTR, so its value and type may change on return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object TranslateDictKey(
                                               [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ot, 
                                               [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.FormFldDef FormFldDef, 
                                               [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vDictKey);
    }
    
    /// <summary>
    /// A creatable wrapper for a COM hierarchy filter; because it implements _IHierarchyFilter, an
    /// instance can be handed to GetChildren as hf.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("B1BE5841-EE4D-11D2-9FA8-0000C07565EF")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class IHierarchyFilterClass : System.Object, _IHierarchyFilter, IHierarchyFilter {
        
        /// <summary>
        /// Takes the HObject by reference and returns VARIANT_BOOL as bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        public virtual extern bool IsObjectVisible([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref HObject ho);
    }
    
    /// <summary>
    /// TypeLibTypeFlags value 2 is FCanCreate. ComSourceInterfacesAttribute names the event source
    /// interface as a null-separated list ended by a double null. The runtime uses it to connect
    /// managed handlers, declared through __InfoScopeHF_Event, to the COM object's events.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.GuidAttribute("B1BE5850-EE4D-11D2-9FA8-0000C07565EF")]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("DalriLio.__InfoScopeHF\0\0")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class InfoScopeHFClass : System.Object, _InfoScopeHF, InfoScopeHF, __InfoScopeHF_Event, _IHierarchyFilter {
        
        /// <summary>
        /// Takes an HObjSet and a DBTree, both by reference as interface pointers, and returns a
        /// VARIANT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object Init(
                                   [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref HObjSet hos, 
                                   [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBTree dbt);
        
        /// <summary>
        /// Takes no arguments, so it works only from state the COM object already holds.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        public virtual extern void LoadObjects();
        
        /// <summary>
        /// Tests an HObject passed by reference and returns VARIANT_BOOL as bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        public virtual extern bool IsInSet([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref HObject ho);
        
        /// <summary>
        /// Carries no DispId, unlike the other members here; it fulfills
        /// _IHierarchyFilter.IsObjectVisible and is reached through that interface's vtable slot.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsObjectVisible([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref HObject ho);
    }
    
    /// <summary>
    /// A creatable COM class (TypeLibTypeFlags 2, FCanCreate) that callers reach through _KeyValue
    /// and KeyValue, since no class interface is exposed.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("9B4E3C25-9980-11D2-9156-0000C07565EF")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    public class KeyValueClass : System.Object, _KeyValue, KeyValue {
        
        /// <summary>
        /// The KeyDef goes in as an In/Out interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        public virtual extern void SetKeyDef([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd);
        
        /// <summary>
        /// Returns a TSLDBTreeDef.KeyDef interface pointer, the type SetKeyDef accepts.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TSLDBTreeDef.KeyDef GetKeyDef();
        
        /// <summary>
        /// Returns a KeyValue interface pointer that the runtime wraps as its own managed object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern KeyValue Clone();
        
        /// <summary>
        /// rs accepts any IDispatch object. sTable is optional, with the declared default applied
        /// when callers omit it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        public virtual extern void LoadFromRS(
                                       [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object rs, 
                                       [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute("")] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sTable);
        
        /// <summary>
        /// Same argument shape as LoadFromRS: an IDispatch row plus an optional BSTR table name,
        /// both In/Out.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        public virtual extern void SetRow(
                                   [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object Row, 
                                   [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute("")] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sTable);
        
        /// <summary>
        /// Takes a KeyDef and a VBA.Collection, both interface pointers passed by reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        public virtual extern void Init(
                                 [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd, 
                                 [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref VBA.Collection colRow);
        
        /// <summary>
        /// Returns a VBA.Collection, the same type Init receives as colRow.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern VBA.Collection GetRow();
        
        /// <summary>
        /// Compares against another KeyValue passed by reference; fCheckSchema is a VARIANT_BOOL
        /// reference the callee may write back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        public virtual extern bool IsEqual(
                                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref KeyValue kv, 
                                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool fCheckSchema);
        
        /// <summary>
        /// Returns the COM object's string as a marshaled BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetSignature();
        
        /// <summary>
        /// Returns a TSLDBTreeDef.AttribDef interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern TSLDBTreeDef.AttribDef GetAttribDef1();
        
        /// <summary>
        /// v is an In/Out VARIANT, so any value that marshals to a VARIANT can be passed along with
        /// the KeyDef.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809355)]
        public virtual extern void InitFromVar(
                                        [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd, 
                                        [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object v);
        
        /// <summary>
        /// Returns a VARIANT converted to a boxed managed value, or null when it is empty.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809357)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object GetVal1();
        
        /// <summary>
        /// vKey is an In/Out VARIANT, so a string or a number can be passed as the key; the result
        /// is also a VARIANT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809358)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object GetValByName([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vKey);
    }
}
