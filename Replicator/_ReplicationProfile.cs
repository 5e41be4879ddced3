/*
 * Declares the managed view of a COM replication-profile object so .NET code can call it through
 * interop; it holds no logic, and every call goes to the COM implementation. Profile content moves
 * as XML in element, string or document form, alongside named options, hierarchy and object lists,
 * HTTP or file destination settings, and flags, mostly as paired setters and getters. Execute
 * takes an HDocBase Base. Declaration order and dispatch IDs must match the registered type
 * library, since callers bind by vtable slot or by DispId.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using HDocBase;
using MSXML2;

namespace Replicator
{
	/// <summary>
	/// No InterfaceType is given, so the interface is treated as dual and each method's vtable slot
	/// comes from its position here; inserting or reordering members breaks calls into the COM
	/// object.
	/// </summary>
	[ComImport]
	[Guid("9E43EABF-B9E5-45EF-914C-33C8ABCD46C7")]
	[TypeLibType(4304)]
	public interface _ReplicationProfile
	{
		[DispId(1610809345)]
		void SetAllContent([In][MarshalAs(UnmanagedType.Interface)] IXMLDOMElement xe);

		[DispId(1610809346)]
		[return: MarshalAs(UnmanagedType.Interface)]
		IXMLDOMElement GetAllContent();

		/// <summary>
		/// The string goes both ways by reference, so the COM side may write a changed value back
		/// into the caller's variable.
		/// </summary>
		[DispId(1610809347)]
		void SetAllContentXML([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sXML);

		[DispId(1610809348)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetAllContentXML();

		[DispId(1610809349)]
		[return: MarshalAs(UnmanagedType.Interface)]
		IXMLDOMDocument2 GetProfileDoc();

		[DispId(1610809350)]
		void SetProfileDoc([In][MarshalAs(UnmanagedType.Interface)] IXMLDOMDocument2 xdProfile);

		/// <summary>
		/// When psSide is omitted, psBothSides is passed.
		/// </summary>
		[DispId(1610809351)]
		void SetOption([In][MarshalAs(UnmanagedType.BStr)] string sName, [In][MarshalAs(UnmanagedType.BStr)] string sVal, [Optional][DefaultParameterValue(ParamsSide.psBothSides)][In] ParamsSide psSide);

		[DispId(1610809352)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetOption([In][MarshalAs(UnmanagedType.BStr)] string sName, [Optional][DefaultParameterValue(ParamsSide.psBothSides)][In] ParamsSide psSide);

		[DispId(1610809353)]
		void SetHierarchies([In][Out] ref string[] sHierNames, [Optional][DefaultParameterValue(ParamsSide.psBothSides)][In] ParamsSide psSide);

		/// <summary>
		/// Unlike the setters, psSide here is by-ref in and out, so the callee can write a side
		/// back; the array result is marshalled as a COM safe array.
		/// </summary>
		[DispId(1610809354)]
		string[] GetHierarchies([Optional][DefaultParameterValue(ParamsSide.psBothSides)][In][Out] ref ParamsSide psSide);

		[DispId(1610809355)]
		void SetObjectList([In][MarshalAs(UnmanagedType.BStr)] string ObjSetID, [In][Out] ref string[] ObjIDs, [Optional][DefaultParameterValue(ParamsSide.psBothSides)][In] ParamsSide psSide);

		/// <summary>
		/// Both the set ID and the ID array come back through the refs; psSide is a VARIANT whose
		/// default is the integer 2, not a ParamsSide member.
		/// </summary>
		[DispId(1610809356)]
		void GetObjectList([In][Out][MarshalAs(UnmanagedType.BStr)] ref string ObjSetID, [In][Out] ref string[] ObjIDs, [Optional][DefaultParameterValue(2)][In][MarshalAs(UnmanagedType.Struct)] object psSide);

		/// <summary>
		/// The four trailing strings default to empty, so a caller may pass only URL, user and
		/// password.
		/// </summary>
		[DispId(1610809357)]
		void SetDestinationTypeHTTP([In][MarshalAs(UnmanagedType.BStr)] string sURL, [In][MarshalAs(UnmanagedType.BStr)] string sUser, [In][MarshalAs(UnmanagedType.BStr)] string sPwd, [Optional][DefaultParameterValue("")][In][MarshalAs(UnmanagedType.BStr)] string sSaveSignature, [Optional][DefaultParameterValue("")][In][MarshalAs(UnmanagedType.BStr)] string sConnection, [Optional][DefaultParameterValue("")][In][MarshalAs(UnmanagedType.BStr)] string sFilter, [Optional][DefaultParameterValue("")][In][MarshalAs(UnmanagedType.BStr)] string sRefSign);

		[DispId(1610809358)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetDestinationType();

		/// <summary>
		/// Every value returns through a ref; the last four are optional but carry no default
		/// value.
		/// </summary>
		[DispId(1610809359)]
		void GetDestinationTypeHTTP([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sURL, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sUser, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sPwd, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sSaveSignature, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sConnection, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sFilter, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sRefSign);

		/// <summary>
		/// File counterpart of the HTTP setter: only the directory is required, and the other
		/// strings default to empty.
		/// </summary>
		[DispId(1610809360)]
		void SetDestinationTypeFile([In][MarshalAs(UnmanagedType.BStr)] string sDir, [Optional][DefaultParameterValue("")][In][MarshalAs(UnmanagedType.BStr)] string sSaveSignature, [Optional][DefaultParameterValue("")][In][MarshalAs(UnmanagedType.BStr)] string sPackage, [Optional][DefaultParameterValue("")][In][MarshalAs(UnmanagedType.BStr)] string sFilter, [Optional][DefaultParameterValue("")][In][MarshalAs(UnmanagedType.BStr)] string sRefSign);

		[DispId(1610809361)]
		void GetDestinationTypeFile([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sDir, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sSaveSignature, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sPackage, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sFilter, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sRefSign);

		[DispId(1610809362)]
		void SetIncremental([In] bool fIncremental);

		[DispId(1610809363)]
		bool GetIncremental();

		[DispId(1610809364)]
		void SetFilter([In] bool fFilter);

		[DispId(1610809365)]
		bool GetFilter();

		/// <summary>
		/// frmParent carries IDispatchConstant, so when it is omitted the compiler passes a
		/// dispatch wrapper around null instead of a missing-value marker.
		/// </summary>
		[DispId(1610809366)]
		bool GetUserInput([Optional][In][MarshalAs(UnmanagedType.IDispatch)] [IDispatchConstant] object frmParent);

		[DispId(1610809368)]
		bool GetUserPersonalizedInput([In][MarshalAs(UnmanagedType.Interface)] Base HDBase, [Optional][In][MarshalAs(UnmanagedType.IDispatch)] [IDispatchConstant] object frmParent);

		/// <summary>
		/// psSide is a VARIANT defaulting to the integer 2, as in GetObjectList.
		/// </summary>
		[DispId(1610809369)]
		bool Execute([In][MarshalAs(UnmanagedType.Interface)] Base HDBase, [Optional][DefaultParameterValue(2)][In][MarshalAs(UnmanagedType.Struct)] object psSide);

		[DispId(1610809370)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetID();

		[DispId(1610809371)]
		void SetID([In][MarshalAs(UnmanagedType.BStr)] string sID);

		[DispId(1610809372)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetDescription();

		[DispId(1610809373)]
		void SetDescription([In][MarshalAs(UnmanagedType.BStr)] string sDescription);

		/// <summary>
		/// Thirteen optional by-ref flags let the object report a value for each field back through
		/// the caller's variables; any of them may be left out.
		/// </summary>
		[DispId(1610809389)]
		bool What2AskFor([Optional][In][Out] ref bool fIncremental, [Optional][In][Out] ref bool fFilter, [Optional][In][Out] ref bool fUser, [Optional][In][Out] ref bool fPwd, [Optional][In][Out] ref bool fOptions, [Optional][In][Out] ref bool fURL, [Optional][In][Out] ref bool fConnection, [Optional][In][Out] ref bool fObjectList, [Optional][In][Out] ref bool fHierarchies, [Optional][In][Out] ref bool fFilterString, [Optional][In][Out] ref bool fRefSignatureString, [Optional][In][Out] ref bool fDirectory, [Optional][In][Out] ref bool fPackageName);

		[DispId(1610809390)]
		bool AckRequired();

		[DispId(1610809391)]
		void SetAckRequired([In] bool fAck);

		[DispId(1610809411)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetReplicationMessages();

		/// <summary>
		/// Takes the hierarchy list as a by-ref VARIANT instead of a typed string array, so
		/// late-bound callers can pass an array wrapped in a variant.
		/// </summary>
		[DispId(1610809412)]
		void SetHierarchiesV([In][Out][MarshalAs(UnmanagedType.Struct)] ref object sHierNamesV, [Optional][DefaultParameterValue(ParamsSide.psBothSides)][In] ParamsSide psSide);

		[DispId(1610809413)]
		void LoadAllContent([In][MarshalAs(UnmanagedType.BStr)] string sFile);

		/// <summary>
		/// Looks up one HTTP destination parameter by name and returns its value through
		/// sParamValue.
		/// </summary>
		[DispId(1610809415)]
		void GetDestinationTypeHTTPParam([In][MarshalAs(UnmanagedType.BStr)] string sParamName, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sParamValue);
	}
}
