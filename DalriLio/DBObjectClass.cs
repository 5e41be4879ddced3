/*
 * Declares a COM class whose methods are all extern stubs, so no managed logic lives here. The
 * runtime forwards each call to the COM object named by the class GUID. Managed code creates that
 * object with new, then calls these members directly or through the DBObject, _DBObject and
 * __DBObject_Event interfaces the class lists. Most arguments travel by reference, so the COM side
 * can write back into the caller's variables. A failing HRESULT from the COM side reaches the
 * caller as an exception, not as a return code.
 */
using System;
using System.Runtime.InteropServices;
using System.Reflection;
using System.Security;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.Versioning;
namespace DalriLio {
    /// <summary>
    /// ComImport with this Guid makes the runtime wrap the COM class with that class identifier:
    /// new asks COM to create it, and an unregistered class surfaces as a COMException.
    /// DefaultMember names Item, which also carries DispId 0, so late-bound callers can use the
    /// object as if it were Item itself. ClassInterfaceType.None exposes no class interface, so
    /// callers reach members through the listed interfaces. The source-interface string is a
    /// null-separated list ended by a double null and names the interface whose events the COM
    /// object raises.
    /// </summary>
    [ComImport()]
    [Guid("9B4E3C2C-9980-11D2-9156-0000C07565EF")]
    [DefaultMember("Item")]
    [TypeLibType(TypeLibTypeFlags.FDual)]
    [ComSourceInterfacesAttribute("DalriLio.__DBObject\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    public class DBObjectClass:
            DBObject,
            _DBObject,
            __DBObject_Event {
        /// <summary>
        /// Every member follows one pattern. InternalCall with MethodCodeType.Runtime leaves the
        /// body to the runtime, which forwards the call to the COM object. Each DispId must match
        /// the type library's dispatch id, or late-bound callers reach a different member. Here the
        /// flag goes by reference, so the COM side may change the caller's variable.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetOriginalCheck(ref bool fCheckOriginal);
        /// <summary>
        /// The int is the COM method's return value. Errors do not come back as special counts;
        /// they arrive as exceptions.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809346)]
        public virtual extern int Count();
        /// <summary>
        /// DispId 0 makes Item the default dispatch member, matching DefaultMember on the class.
        /// vKey is marshalled as a VARIANT, so it can hold any VARIANT-compatible value. The
        /// AttribVal result comes back as a wrapped interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DalriLio.AttribVal Item(
            [MarshalAs(UnmanagedType.Struct)] ref object vKey);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809349)]
        public virtual extern void NotifyObjDeleted();
        /// <summary>
        /// Both KeyValue arguments cross as interface pointers by reference. The COM side can
        /// therefore replace either reference the caller holds, and callers should reread their
        /// variables after the call.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void NotifyObjKeyModified(
            [MarshalAs(UnmanagedType.Interface)] ref DalriLio.KeyValue PrevKeyValue,
            [MarshalAs(UnmanagedType.Interface)] ref DalriLio.KeyValue NewKeyValue);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809351)]
        public virtual extern void NotifyObjAttrsModified();
        /// <summary>
        /// For COM calls the bool result is converted from a VARIANT_BOOL by the runtime.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809352)]
        public virtual extern bool LockObj();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809353)]
        public virtual extern void UnlockObj();
        /// <summary>
        /// An interface result marked UnmanagedType.Interface returns as a runtime callable
        /// wrapper. A null pointer from COM arrives as null.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern TSLDBTreeDef.ObjType GetObjectType();
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool IsDerived();
        /// <summary>
        /// The result is typed as the DBObject interface, not as DBObjectClass, so callers work
        /// with it through that interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DalriLio.DBObject GetBaseObj();
        /// <summary>
        /// sAttrName crosses as a BSTR by reference, and fBaseToo is a by-reference bool. Both
        /// point at caller storage that the COM side could overwrite.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809357)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DalriLio.AttribVal GetAttrVal(
            [MarshalAs(UnmanagedType.BStr)] ref string sAttrName,
            ref bool fBaseToo);
        /// <summary>
        /// Same parameter shape as GetAttrVal (BSTR name plus by-reference flag), but the result is
        /// a TSLDBTreeDef.AttribDef rather than an AttribVal.
        /// </summary>
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern TSLDBTreeDef.AttribDef GetAttrDef(
            [MarshalAs(UnmanagedType.BStr)] ref string sAttrName,
            ref bool fBaseToo);
        /// <summary>
        /// The name string goes as a BSTR by reference; the bool result is converted from
        /// VARIANT_BOOL.
        /// </summary>
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool IsAttribHere([MarshalAs(UnmanagedType.BStr)] ref string sAttrName);
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool IsAttribOnForm([MarshalAs(UnmanagedType.BStr)] ref string sAttrName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809361)]
        public virtual extern void Invalidate();
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool IsValid();
        /// <summary>
        /// All four arguments go by reference: three interface pointers and a flag, in the order
        /// tr, ObjectType, dboBase, fForForm. Swapping the two DBObject-related arguments would
        /// still compile only where types match, so keep this order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809363)]
        public virtual extern void Init(
            [MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBTreeRun tr,
            [MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ObjectType,
            [MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dboBase,
            ref bool fForForm);
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DalriLio.DBTreeRun GetDBTreeRun();
        /// <summary>
        /// Both parameters are optional. kd carries IDispatchConstant for the omitted case, and
        /// fCurrent defaults to true. A caller passing neither therefore gets the COM method with
        /// kd left out and fCurrent true.
        /// </summary>
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DalriLio.KeyValue GetKeyVal(
            [Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref TSLDBTreeDef.KeyDef kd,
            [Optional, DefaultParameterValue(true)] ref bool fCurrent);
        /// <summary>
        /// rs is typed object but marshalled as IDispatch, so the object passed must be exposable
        /// to COM through IDispatch. sAlias is an optional BSTR whose default is recorded in the
        /// parameter metadata.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809366)]
        public virtual extern void LoadFromRS(
            [MarshalAs(UnmanagedType.IDispatch)] ref object rs,
            ref bool fAllAttrs,
            [Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string sAlias);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809367)]
        public virtual extern void Load();
        /// <summary>
        /// The KeyDef is passed as an interface pointer by reference; the answer is a VARIANT_BOOL
        /// converted to bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809368)]
        public virtual extern bool IsAnyOfAttribsEmpty([MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd);
        /// <summary>
        /// The SQLQuery from TSLDBA goes by reference. The COM side may work on the query object or
        /// replace the caller's reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809369)]
        public virtual extern bool AddMissing2Select([MarshalAs(UnmanagedType.Interface)] ref TSLDBA.SQLQuery q);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809370)]
        public virtual extern void LoadMissingValues();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809371)]
        public virtual extern bool IsModified();
        [DispId(1610809372)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void AfterSave();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809373)]
        public virtual extern void RevertChanges();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809374)]
        public virtual extern bool IsKeyModified();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809375)]
        public virtual extern bool DeleteRaw();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809376)]
        public virtual extern bool Delete();
        [DispId(1610809377)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SaveExistingObject();
        /// <summary>
        /// fPreserveKey is optional and defaults to false when omitted, yet is still passed by
        /// reference to the COM method.
        /// </summary>
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SaveNewObject(
            [Optional, DefaultParameterValue(false)] ref bool fPreserveKey);
        /// <summary>
        /// fPrimaryKeyCollision is an optional VARIANT by reference. If omitted in C#, it arrives
        /// at COM as a missing-argument VARIANT (Type.Missing). Because it is by reference, the COM
        /// side can write a value back into the caller's variable.
        /// </summary>
        [DispId(1610809379)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SaveNewObjectEx(
            [Optional, DefaultParameterValue(false)] ref bool fPreserveKey,
            [Optional, MarshalAs(UnmanagedType.Struct)] ref object fPrimaryKeyCollision);
        /// <summary>
        /// Save and SaveWithCheck return their int directly from the COM method; failures still
        /// surface as exceptions.
        /// </summary>
        [DispId(1610809380)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int Save();
        [DispId(1610809382)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int SaveWithCheck();
        /// <summary>
        /// Both arguments are COM interface references passed by reference: a VBA.Collection and a
        /// TSLDBA._DBA connection object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809383)]
        public virtual extern int SaveAfterDBChangesNotification(
            [MarshalAs(UnmanagedType.Interface)] ref VBA.Collection colFields,
            [MarshalAs(UnmanagedType.Interface)] ref TSLDBA._DBA DB);
        /// <summary>
        /// The returned VBA.Collection is a COM collection wrapper, indexed and enumerated through
        /// VBA rules rather than as a .NET list. fModifiedByOthers is by reference, so its value
        /// after the call may differ.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809385)]
        public virtual extern VBA.Collection GetFieldDescs(
            [MarshalAs(UnmanagedType.Interface)] ref TSLDBA._DBA DB,
            ref bool fModifiedByOthers);
        /// <summary>
        /// Same signature and optional-argument handling as SaveNewObjectEx: fPreserveKey defaults
        /// to false, and an omitted fPrimaryKeyCollision arrives as a missing VARIANT.
        /// </summary>
        [DispId(1610809386)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool AddNewEx(
            [Optional, DefaultParameterValue(false)] ref bool fPreserveKey,
            [Optional, MarshalAs(UnmanagedType.Struct)] ref object fPrimaryKeyCollision);
        /// <summary>
        /// Unlike AddNewEx, this returns nothing, so failures show up only as exceptions.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809387)]
        public virtual extern void AddNew(
            [Optional, DefaultParameterValue(false)] ref bool fPreserveKey);
        /// <summary>
        /// The AttribDef is passed as an interface pointer by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809390)]
        public virtual extern void AddAttribDef(
            [MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.AttribDef ad);
        /// <summary>
        /// colAttribDefs is a VBA.Collection passed as an interface pointer by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809391)]
        public virtual extern void AddAttribDefsCollection(
            [MarshalAs(UnmanagedType.Interface)] ref VBA.Collection colAttribDefs);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809392)]
        public virtual extern void AddAttribDefsFromObjType();
        [DispId(1610809393)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void AddAttribDefsFromFormDef();
        /// <summary>
        /// Takes the same by-reference AttribDef argument as AddAttribDef.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809394)]
        public virtual extern void AddAttribDefOnTheProperLevel(
            [MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.AttribDef ad);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809395)]
        public virtual extern bool IsAttribEmpty([MarshalAs(UnmanagedType.BStr)] ref string sAttrName);
        /// <summary>
        /// VARIANT results come back boxed as object. A VT_EMPTY result arrives as null and VT_NULL
        /// as DBNull.Value, so callers must test for both.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809396)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetAttribOrigVal([MarshalAs(UnmanagedType.BStr)] ref string sAttrName);
        /// <summary>
        /// Same VARIANT-to-object conversion as GetAttribOrigVal, so null and DBNull.Value need the
        /// same checks.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809397)]
        public virtual extern object GetAttribCurrVal([MarshalAs(UnmanagedType.BStr)] ref string sAttrName);
        /// <summary>
        /// The value comes first and the attribute name second, the reverse of the name-first
        /// getters. Swapping them still compiles because vVal is an object, so check argument
        /// order.
        /// </summary>
        [DispId(1610809398)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetAttribCurrVal(
            [MarshalAs(UnmanagedType.Struct)] ref object vVal,
            [MarshalAs(UnmanagedType.BStr)] ref string sAttrName);
        /// <summary>
        /// Same value-then-name order as SetAttribCurrVal, plus an optional AttribDef marked
        /// IDispatchConstant for when it is omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809399)]
        public virtual extern void InitAttribVal(
            [MarshalAs(UnmanagedType.Struct)] ref object vVal,
            [MarshalAs(UnmanagedType.BStr)] ref string sAttrName,
            [Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref TSLDBTreeDef.AttribDef ad);
        /// <summary>
        /// fModify is optional and defaults to false. The KeyValue goes by reference as an
        /// interface pointer.
        /// </summary>
        [DispId(1610809400)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetKeyValue(
            [MarshalAs(UnmanagedType.Interface)] ref DalriLio.KeyValue kv,
            [Optional, DefaultParameterValue(false)] ref bool fModify);
        /// <summary>
        /// The result is a new COM reference typed as the DBObject interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809401)]
        public virtual extern DalriLio.DBObject Clone();
        /// <summary>
        /// The MSXML2 element and the name both go by reference; fExportNulls is a by-reference
        /// bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809402)]
        public virtual extern void AddAttrToXMLNode(
            [MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlObjNode,
            [MarshalAs(UnmanagedType.BStr)] ref string sAttrName,
            ref bool fExportNulls);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809403)]
        public virtual extern void AddAttrsToXMLNode(
            [MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlObjNode);
        /// <summary>
        /// lOptionsMask is a by-reference int, so the COM side may change the caller's mask
        /// variable. vExtra is an optional VARIANT that arrives as a missing-argument value when
        /// omitted. The result is the MSXML2 element returned by COM.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(1610809404)]
        public virtual extern MSXML2.IXMLDOMElement ExportToXML(
            [MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlParent,
            ref int lOptionsMask,
            [Optional, MarshalAs(UnmanagedType.Struct)] ref object vExtra);
        /// <summary>
        /// Returns a VARIANT as object, so the same null and DBNull.Value checks apply as for the
        /// attribute getters.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809405)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetSecurityClassIDNoLoad();
        [DispId(1610809407)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetSecurityClassID();
        /// <summary>
        /// Both the user name and the requested-rights int go by reference, so RequestedRights may
        /// hold a different value after the call.
        /// </summary>
        [DispId(1610809409)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool CheckRights(
            [MarshalAs(UnmanagedType.BStr)] ref string sUserName,
            ref int RequestedRights);
        [DispId(1610809410)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool IsVisible4User([MarshalAs(UnmanagedType.BStr)] ref string sUserName);
        /// <summary>
        /// Unlike most members here, both arguments are [In] and passed by value, so nothing is
        /// copied back to the caller. tdStart is optional with IDispatchConstant.
        /// </summary>
        [DispId(1610809411)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DalriLio.HObject WhereVisible4User(
            [MarshalAs(UnmanagedType.BStr), In] string sUserName,
            [Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] TSLDBTreeDef.TreeDef tdStart);
        /// <summary>
        /// The security class id travels as a VARIANT by reference and can hold any
        /// VARIANT-compatible value.
        /// </summary>
        [DispId(1610809413)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetSecurityClassID(
            [MarshalAs(UnmanagedType.Struct)] ref object vSecurityClassID);
        /// <summary>
        /// Mixes passing modes: the SAX content handler and fExportNulls are by-value [In], while
        /// sAttrName is a BSTR by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809424)]
        public virtual extern void AddAttrToSaxNode(
            [MarshalAs(UnmanagedType.Interface), In] MSXML2.IVBSAXContentHandler cnth,
            [MarshalAs(UnmanagedType.BStr)] ref string sAttrName,
            [In] bool fExportNulls);
        /// <summary>
        /// cnth and lOptionsMask are by-value [In]. vExtra is marked [In, Out] by reference, so its
        /// value goes to COM and any change COM makes is copied back. If omitted, it arrives as a
        /// missing VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809425)]
        public virtual extern void ExportToSax(
            [MarshalAs(UnmanagedType.Interface), In] MSXML2.IVBSAXContentHandler cnth,
            [In] int lOptionsMask,
            [Optional, MarshalAs(UnmanagedType.Struct), In, Out] ref object vExtra);
    }
}
