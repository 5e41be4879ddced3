/*
 * Declares the managed view of a COM interface so .NET code can call the members of an existing
 * COM object. The runtime builds a callable wrapper around that object and sends each call across:
 * strings go as BSTRs, object parameters as VARIANTs, and interface parameters as interface
 * pointers. Because the interface is imported, the order of member declarations must match the COM
 * vtable, so members must not be reordered, inserted or removed. The declaration holds no state
 * and enforces no call order; every rule about sequencing lives behind the COM boundary.
 */
namespace DalriLio
{
    /// <summary>
    /// Works together with DispId(0) on Item. Late-bound callers that use the object like a
    /// function, such as obj(key), reach Item. C# code still has to call Item explicitly.
    /// </summary>
    [System.Reflection.DefaultMember("Item")]
    [System.Runtime.InteropServices.Guid("D39E75FD-B51C-4AE9-8A30-2D1B6F8817D3")]
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public interface DBObject___v0
    {
        /// <summary>
        /// InternalCall, here and on every member, tells the runtime to supply the body; for an
        /// imported interface that body is the COM call. The flag is passed by reference as a COM
        /// boolean (VARIANT_BOOL), so the callee can write a value back into the caller's variable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809345)]
        void SetOriginalCheck(ref bool fCheckOriginal);
        /// <summary>
        /// Returns a 32-bit signed integer. Callers should not assume any particular range beyond
        /// that.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809346)]
        int Count();
        /// <summary>
        /// DispId 0 makes this the default dispatch member. The key travels as a VARIANT, so the
        /// declaration accepts a number, a string or any other boxed value. The result comes back
        /// as an AttribVal interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        AttribVal Item([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vKey);
        /// <summary>
        /// Read-only property: only a getter is declared, so assigning EventMan from C# will not
        /// compile. The getter carries the same DispId as the property itself.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027072)]
        CyneniaUtilities.EventMan EventMan
        {
            // The returned EventMan is an interface pointer from the CyneniaUtilities type
            // library, wrapped by the runtime.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027072)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
        }
        /// <summary>
        /// Takes no arguments and returns nothing, so the caller gets no result back. Any failure
        /// can only surface as a COMException raised from an error HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809349)]
        void NotifyObjDeleted();
        /// <summary>
        /// Both KeyValue arguments are interface pointers passed by reference, previous value first
        /// and new value second. Swapping them still compiles, because the two parameters have the
        /// same type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809350)]
        void NotifyObjKeyModified([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref KeyValue PrevKeyValue, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref KeyValue NewKeyValue);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809351)]
        void NotifyObjAttrsModified();
        /// <summary>
        /// The bool result is converted from a COM VARIANT_BOOL. The interface itself does not tie
        /// this call to UnlockObj.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809352)]
        bool LockObj();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809353)]
        void UnlockObj();
        /// <summary>
        /// Returns an ObjType interface defined in the TSLDBTreeDef library.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809354)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        TSLDBTreeDef.ObjType GetObjectType();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809355)]
        bool IsDerived();
        /// <summary>
        /// Returns another DBObject interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809356)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        DBObject GetBaseObj();
        /// <summary>
        /// The attribute name goes as a BSTR by reference, followed by the fBaseToo flag. Both are
        /// ref, so when ref is written out in C#, the callee may change the caller's variables.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809357)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        AttribVal GetAttrVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName, ref bool fBaseToo);
        /// <summary>
        /// Same argument shape as GetAttrVal, but the result is an AttribDef interface from
        /// TSLDBTreeDef.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809358)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        TSLDBTreeDef.AttribDef GetAttrDef([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName, ref bool fBaseToo);
        /// <summary>
        /// Takes only the attribute name, with no fBaseToo flag, unlike GetAttrVal and GetAttrDef.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809359)]
        bool IsAttribHere([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809360)]
        bool IsAttribOnForm([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809361)]
        void Invalidate();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809362)]
        bool IsValid();
        /// <summary>
        /// All four arguments are required and passed by reference: the DBTreeRun, the ObjType, a
        /// DBObject and a flag. Nothing here marks any of them optional.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809363)]
        void Init([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBTreeRun tr, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ObjectType, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dboBase, ref bool fForForm);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809364)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        DBTreeRun GetDBTreeRun();
        /// <summary>
        /// Both parameters are optional. fCurrent defaults to true. kd is an interface parameter
        /// whose default is supplied as a dispatch constant (IDispatchConstant) when omitted.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809365)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        KeyValue GetKeyVal([System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant] ref TSLDBTreeDef.KeyDef kd, [System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.DefaultParameterValue(true)] ref bool fCurrent);
        /// <summary>
        /// rs is declared as a raw IDispatch object marked In and Out by reference, so the callee
        /// can both read it and replace the caller's reference. sAlias is optional and can be left
        /// out.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809366)]
        void LoadFromRS([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)][System.Runtime.InteropServices.In][System.Runtime.InteropServices.Out] ref object rs, ref bool fAllAttrs, [System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.DefaultParameterValue("")][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]  ref string sAlias);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809367)]
        void Load();
        /// <summary>
        /// Takes a KeyDef interface by reference and returns a VARIANT_BOOL converted to bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809368)]
        bool IsAnyOfAttribsEmpty([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd);
        /// <summary>
        /// The SQLQuery from the TSLDBA library is passed by reference as an interface pointer, and
        /// a bool comes back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809369)]
        bool AddMissing2Select([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBA.SQLQuery q);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809370)]
        void LoadMissingValues();
        /// <summary>
        /// Returns a bool converted from VARIANT_BOOL and takes no arguments.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809371)]
        bool IsModified();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809372)]
        void AfterSave();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809373)]
        void RevertChanges();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809374)]
        bool IsKeyModified();
        /// <summary>
        /// DeleteRaw and Delete have identical signatures. The compiler cannot catch a call to the
        /// wrong one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809375)]
        bool DeleteRaw();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809376)]
        bool Delete();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809377)]
        bool SaveExistingObject();
        /// <summary>
        /// fPreserveKey is optional and defaults to false when omitted. C# also lets callers of COM
        /// methods drop ref and pass a plain value; the compiler then uses a temporary, so anything
        /// the callee writes back is discarded.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809378)]
        bool SaveNewObject([System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool fPreserveKey);
        /// <summary>
        /// fPrimaryKeyCollision is an optional VARIANT by reference. When it is omitted, C# passes
        /// Type.Missing, which reaches COM as a missing-parameter VARIANT. To read a value the
        /// callee writes back, pass a real variable with ref.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809379)]
        bool SaveNewObjectEx([System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool fPreserveKey, [System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]  ref object fPrimaryKeyCollision);
        /// <summary>
        /// Save, SaveWithCheck and SaveAfterDBChangesNotification return a 32-bit int rather than a
        /// bool. Callers must read the integer's meaning from the COM implementation.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809380)]
        int Save();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809382)]
        int SaveWithCheck();
        /// <summary>
        /// colFields is a VBA Collection interface and DB is the TSLDBA _DBA interface, both passed
        /// by reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809383)]
        int SaveAfterDBChangesNotification([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref VBA.Collection colFields, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBA._DBA DB);
        /// <summary>
        /// The bool fModifiedByOthers is passed by reference, so the callee may set it. It can only
        /// be read back if the caller passes a real variable with ref.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809385)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        VBA.Collection GetFieldDescs([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBA._DBA DB, ref bool fModifiedByOthers);
        /// <summary>
        /// Same optional pair as SaveNewObjectEx: fPreserveKey defaults to false, and
        /// fPrimaryKeyCollision is a VARIANT by reference that may be omitted.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809386)]
        bool AddNewEx([System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool fPreserveKey, [System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]  ref object fPrimaryKeyCollision);
        /// <summary>
        /// Returns nothing. Only fPreserveKey is accepted, and it defaults to false.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809387)]
        void AddNew([System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool fPreserveKey);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809390)]
        void AddAttribDef([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.AttribDef ad);
        /// <summary>
        /// Takes a VBA Collection, so its contents are untyped on the managed side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809391)]
        void AddAttribDefsCollection([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref VBA.Collection colAttribDefs);
        /// <summary>
        /// AddAttribDefsFromObjType and AddAttribDefsFromFormDef take no arguments, so whatever
        /// they read must already be held by the COM object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809392)]
        void AddAttribDefsFromObjType();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809393)]
        void AddAttribDefsFromFormDef();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809394)]
        void AddAttribDefOnTheProperLevel([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref TSLDBTreeDef.AttribDef ad);
        /// <summary>
        /// Takes only the attribute name as a BSTR by reference and returns a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809395)]
        bool IsAttribEmpty([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName);
        /// <summary>
        /// The result is a VARIANT unwrapped to object. A VT_EMPTY VARIANT arrives as null and
        /// VT_NULL arrives as DBNull.Value, so callers should test for both.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809396)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object GetAttribOrigVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName);
        /// <summary>
        /// Unwrapped the same way as GetAttribOrigVal: Empty becomes null and Null becomes
        /// DBNull.Value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809397)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object GetAttribCurrVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName);
        /// <summary>
        /// The value comes before the attribute name, the reverse of the getters, where the name is
        /// the only argument.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809398)]
        void SetAttribCurrVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vVal, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName);
        /// <summary>
        /// Same value-then-name order as SetAttribCurrVal, plus an optional AttribDef whose default
        /// is supplied as a dispatch constant when omitted.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809399)]
        void InitAttribVal([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vVal, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName, [System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant] ref TSLDBTreeDef.AttribDef ad);
        /// <summary>
        /// fModify is optional and defaults to false. The KeyValue is an interface pointer passed
        /// by reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809400)]
        void SetKeyValue([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref KeyValue kv, [System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.DefaultParameterValue(false)] ref bool fModify);
        /// <summary>
        /// Returns a new DBObject interface pointer, wrapped by the runtime like any other COM
        /// result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809401)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        DBObject Clone();
        /// <summary>
        /// The MSXML2 element, the attribute name and the fExportNulls flag are all passed by
        /// reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809402)]
        void AddAttrToXMLNode([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlObjNode, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName, ref bool fExportNulls);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809403)]
        void AddAttrsToXMLNode([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlObjNode);
        /// <summary>
        /// lOptionsMask is a 32-bit int by reference. vExtra is an optional VARIANT by reference
        /// that reaches COM as a missing parameter when omitted.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809404)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        MSXML2.IXMLDOMElement ExportToXML([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlParent, ref int lOptionsMask, [System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]  ref object vExtra);
        /// <summary>
        /// GetSecurityClassIDNoLoad and GetSecurityClassID both return a VARIANT as object, so the
        /// identifier's type is decided on the COM side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809405)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object GetSecurityClassIDNoLoad();
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809407)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object GetSecurityClassID();
        /// <summary>
        /// The user name goes as a BSTR and RequestedRights as a 32-bit int, both by reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809409)]
        bool CheckRights([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sUserName, ref int RequestedRights);
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809410)]
        bool IsVisible4User([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sUserName);
        /// <summary>
        /// Unlike most members, both parameters are passed by value with In, so nothing is written
        /// back. tdStart is optional, with its default supplied as a dispatch constant.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809411)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        HObject WhereVisible4User([System.Runtime.InteropServices.In][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sUserName, [System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.CompilerServices.IDispatchConstant]  TSLDBTreeDef.TreeDef tdStart);
        /// <summary>
        /// The identifier goes as a VARIANT by reference, matching the object returned by
        /// GetSecurityClassID.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809413)]
        void SetSecurityClassID([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object vSecurityClassID);
        /// <summary>
        /// cnth and fExportNulls are passed by value as In, while only sAttrName is by reference. A
        /// change the callee makes to the name is the only thing that can come back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809424)]
        void AddAttrToSaxNode([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.InteropServices.In] MSXML2.IVBSAXContentHandler cnth, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAttrName, [System.Runtime.InteropServices.In] bool fExportNulls);
        /// <summary>
        /// cnth and lOptionsMask are In by value. vExtra is optional and marked both In and Out, so
        /// the callee may replace the caller's value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809425)]
        void ExportToSax([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.InteropServices.In] MSXML2.IVBSAXContentHandler cnth, [System.Runtime.InteropServices.In] int lOptionsMask, [System.Runtime.InteropServices.Optional][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out]  ref object vExtra);
    }
}
