/*
 * Declares managed views of COM types so .NET code can call them: an interface whose members add,
 * remove and count DBObject entries and load, save and date a named set, a creatable class whose
 * members return a parent, children, a label and the underlying DBObject, and bit values for XML
 * export. No member has a managed body. The runtime forwards each call to the COM object, matched
 * by the GUIDs and dispatch IDs given here.
 */
namespace DalriLio {
    using System;
    using VBA;
    using CyneniaUtilities;
    using TSLDBTreeDef;
    using MSXML2;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

	/// <summary>
	/// With ComImport and no InterfaceType attribute the runtime treats this interface as dual.
	/// Late-bound calls use the DispId values, while early-bound calls use vtable slots taken from
	/// the order of the members below. Reordering, inserting or removing members therefore changes
	/// which COM method runs. FHidden only hides the type in type-library browsers.
	/// </summary>
	[Guid("0C0F4877-E0D5-405E-80B9-ED8760FBF7D6")]
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface HObjSet___v0
	{
		/// <summary>
		/// In COM interop a bool return is marshalled by default as a VARIANT_BOOL, so any nonzero
		/// native value arrives as true.
		/// </summary>
		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool IsPublic();
		/// <summary>
		/// Every ref parameter marked In and Out is copied to COM and back again, so the callee can
		/// overwrite the caller's variable. Pass a local rather than a value that must stay
		/// unchanged.
		/// </summary>
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetPublic([In, Out] ref bool fIsPublic);
		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool IsDocSet();
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool IsDirty();
		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetAsToBeLoaded();
		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetDescDirty([In, Out] ref bool fDescDirty);
		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int GetID();
		/// <summary>
		/// The returned BSTR is turned into a managed string and the native copy is freed by the
		/// marshaller. A null BSTR arrives as null.
		/// </summary>
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		string GetName();
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		string GetUser();
		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool GetAdHoc();
		[DispId(1610809356)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetID([In, Out] ref int lID);
		/// <summary>
		/// The name crosses as a BSTR. Because the parameter is ref, whatever string the COM side
		/// leaves in it replaces the caller's variable on return.
		/// </summary>
		[DispId(1610809357)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sSetName);
		[DispId(1610809358)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetUser([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName);
		[DispId(1610809359)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetAdHoc([In, Out] ref bool fAdHoc);
		[DispId(1610809360)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void LoadIfNeeded();
		[DispId(1610809361)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Load();
		[DispId(1610809362)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Save();
		/// <summary>
		/// The property is read-only. It reuses the DispId that HObjectClass gives to ClientData,
		/// which is allowed because dispatch IDs only have to be unique within one interface.
		/// </summary>
		[DispId(1745027072)]
		EventMan EventMan { [DispId(1745027072), MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get; }
		[DispId(1610809363)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTreeRun tr);
		[DispId(1610809364)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void InitDocSet([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTreeRun tr);
		[DispId(1610809366)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool IsObjIn([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
		[DispId(1610809367)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Add([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
		[DispId(1610809368)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Add2DB([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
		[DispId(1610809369)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Remove([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
		[DispId(1610809370)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RemoveFromDB([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
		[DispId(1610809371)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RemoveAll();
		[DispId(1610809372)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RemoveAllFromDB();
		[DispId(1610809373)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int GetCount();
		[DispId(1610809374)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int GetTObjSetsCount();
		/// <summary>
		/// The index is passed by ref as a 32-bit int, and the result is a TObjSet interface rather
		/// than a DBObject.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1610809375)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		TObjSet GetItem([In, Out] ref int lIndex);
		[DispId(1610809376)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void NotifyDeleted([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
		/// <summary>
		/// Both the previous and the new KeyValue go by ref as interface pointers, along with the
		/// object they belong to.
		/// </summary>
		[DispId(1610809377)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void NotifyKeyModified([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo, [In, Out, MarshalAs(UnmanagedType.Interface)] ref KeyValue PrevKeyValue, [In, Out, MarshalAs(UnmanagedType.Interface)] ref KeyValue NewKeyValue);
		[DispId(1610809380)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void CreateDBDesc();
		[DispId(1610809381)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void UpdateDBDesc();
		[DispId(1610809382)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void DeleteDBDesc();
		[DispId(1610809383)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int GetSetTableSchemaLevel();
		/// <summary>
		/// DateTime results are converted from the COM DATE type, an OLE Automation date.
		/// </summary>
		[DispId(1610809384)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		DateTime GetCreationDate();
		[DispId(1610809385)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool IsValidCreationDate();
		[DispId(1610809386)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		DateTime GetModificationDate();
		[DispId(1610809387)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool IsValidModificationDate();
		/// <summary>
		/// Unlike most setters here, the date is passed by value with In only, so the call cannot
		/// change the caller's DateTime.
		/// </summary>
		[DispId(1610809388)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetCreationDate([In] DateTime newDate);
		[DispId(1610809389)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void SetModificationDate([In] DateTime newDate);
    }

    /// <summary>
    /// ComImport with FCanCreate lets C# write new HObjectClass(), which the runtime turns into
    /// creation of the COM class registered under this GUID. ClassInterfaceType.None means no extra
    /// class interface is generated, so calls go through _HObject and HObject.
    /// </summary>
    [Guid("9B4E3C35-9980-11D2-9156-0000C07565EF")]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class HObjectClass : _HObject, HObject {
        /// <summary>
        /// The result is a VARIANT, so it arrives as a boxed value or null. rs is marshalled as
        /// IDispatch, so the argument must be a COM object that exposes IDispatch.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTree dbt, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjCls oc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref HObject Parent, [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object rs);
        /// <summary>
        /// Same shape as Init, except that a DBObject interface takes the place of the IDispatch
        /// argument.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object InitTemporary([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTree dbt, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjCls oc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref HObject Parent, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsRoot();
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetLabel();
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool HasChildren();
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool HasVisibleChildren([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName);
        /// <summary>
        /// Both arguments are optional. When omitted, hf goes over as a null dispatch pointer
        /// because of IDispatchConstant, and fLoad defaults to true.
        /// </summary>
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Collection GetChildren([In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref _IHierarchyFilter hf, [In, Out, Optional, DefaultParameterValue(true)] ref bool fLoad);
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HObject GetParent();
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DBObject GetDBObject();
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ObjCls GetClass();
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DBTree GetTree();
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HObject FindInMemory([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HObject FindInMemoryExAny([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo, [In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjCls oc);
        /// <summary>
        /// The flag is ref, so the COM side may rewrite the caller's bool.
        /// </summary>
        [DispId(1610809363)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void DisconnectParent([In, Out] ref bool fMeToo);
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool UsesTable([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sTable);
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SelectiveRefresh([In, Out, MarshalAs(UnmanagedType.Interface)] ref ObjType ot);
        [DispId(1610809367)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Marshall();
        /// <summary>
        /// CanLinkHere and LinkHere take the same by-ref HObject argument.
        /// </summary>
        [DispId(1610809369)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool CanLinkHere([In, Out, MarshalAs(UnmanagedType.Interface)] ref HObject ho);
        [DispId(1610809370)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LinkHere([In, Out, MarshalAs(UnmanagedType.Interface)] ref HObject ho);
        [DispId(1610809371)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HObject PrepareCopyObject([In, Out, MarshalAs(UnmanagedType.Interface)] ref HObject ho);
        /// <summary>
        /// get_, let_ and set_ share one DispId and SpecialName, so together they form one indexed
        /// COM property keyed by sKey. let_ assigns a value and set_ assigns an object reference,
        /// matching VB's Let and Set statements.
        /// </summary>
        [SpecialName]
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_ClientData([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sKey);
        [SpecialName]
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void let_ClientData([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sKey, [In, MarshalAs(UnmanagedType.Struct)] object p1);
        [SpecialName]
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_ClientData([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sKey, [In, MarshalAs(UnmanagedType.Struct)] object p1);
        /// <summary>
        /// This form takes the subtree and null switches as two separate ref bools. ExportToXMLEx
        /// and ExportToSax take an int mask instead.
        /// </summary>
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IXMLDOMElement ExportToXML([In, Out, MarshalAs(UnmanagedType.Interface)] ref IXMLDOMElement xmlParent, [In, Out] ref bool fWithSubtree, [In, Out] ref bool fExportNulls);
        /// <summary>
        /// vExtra is an optional ref VARIANT. When it is left out, the marshaller sends a
        /// missing-argument value.
        /// </summary>
        [DispId(1610809379)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IXMLDOMElement ExportToXMLEx([In, Out, MarshalAs(UnmanagedType.Interface)] ref IXMLDOMElement xmlParent, [In, Out] ref int lOptionsMask, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object vExtra);
        /// <summary>
        /// The user name goes by ref as a BSTR, as in HasVisibleChildren.
        /// </summary>
        [DispId(1610809380)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsVisible4User([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName);
        /// <summary>
        /// cnth and lOptionsMask are In-only and passed by value, so only vExtra can be changed by
        /// the call.
        /// </summary>
        [DispId(1610809393)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExportToSax([In, MarshalAs(UnmanagedType.Interface)] IVBSAXContentHandler cnth, [In] int lOptionsMask, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object vExtra);
    }

    /// <summary>
    /// The export members are separate bits from 1 to 0x100 and combine with bitwise OR. For
    /// example, hobjxmlWithSubtree | hobjxmlAddLabels | hobjxmlSkipKeyValue is 1 + 8 + 0x40 = 73.
    /// The methods that take a mask declare it as int, so a combined value needs a cast to int.
    /// </summary>
    [Guid("EAC5D64E-D539-4627-AFAD-E10B5FAC30F4")]
    public enum HObjectExportXMLMasks {
        hobjxmlWithSubtree = 1,
        hobjxmlExportNulls = 2,
        hobjxmlAddMarshalledId = 4,
        hobjxmlAddLabels = 8,
        /// <summary>
        /// From here on the bits are written in hex: 0x10 is 16, the next bit after 8, and 0x100 is
        /// 256.
        /// </summary>
        hobjxmlSkipAttribs = 0x10,
        hobjxmlSkipObjType = 0x20,
        hobjxmlSkipKeyValue = 0x40,
        /// <summary>
        /// 0x80 is 128. It can be set together with hobjxmlSkipAttribs, since each flag occupies
        /// its own bit.
        /// </summary>
        hobjxmlAddKeyAttribOnly = 0x80,
        hobjxmlAddSecurityClassId = 0x100,
        /// <summary>
        /// This member and the next one are both 0, the same as an empty mask. Enum.HasFlag with
        /// either of them always returns true, and at run time neither can be told apart from the
        /// other or from no flags.
        /// </summary>
        husags_Unknown = 0,
        husufresh_NoConstraints = 0,
    }
}
