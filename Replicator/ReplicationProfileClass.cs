/*
 * Wraps a native COM object so .NET code can create and drive it, with no managed logic of its
 * own. Constructing the class creates the registered coclass, and each extern method is routed by
 * the runtime to that object, with strings passed as BSTRs, arrays as SAFEARRAYs and object-typed
 * parameters as VARIANTs. The members are mostly get/set pairs over one profile's content,
 * options, hierarchies, object lists, destination settings and flags. The remaining calls ask the
 * user for input or run the profile against an HDocBase.Base. No value is cached on the managed
 * side, so each getter reads back from the native object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

namespace Replicator;

/// <summary>
/// ComImport together with the Guid makes `new ReplicationProfileClass()` create the COM class with
/// that CLSID, which is why no member may have a managed body. ComSourceInterfaces takes a
/// NUL-separated list of event interfaces ended by a double NUL.
/// </summary>
[ComImport]
[ClassInterface(ClassInterfaceType.None)]
[Guid("220D3D70-4C75-4F63-A276-A5A764393AFD")]
[TypeLibType(TypeLibTypeFlags.FCanCreate)]
[ComSourceInterfaces("Replicator.__ReplicationProfile\0\0")]
public class ReplicationProfileClass : _ReplicationProfile, ReplicationProfile, __ReplicationProfile_Event
{
	/// <summary>
	/// The DispId identifies this member to late-bound IDispatch callers, so changing any DispId
	/// breaks dispatch to the native object.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809345)]
	public virtual extern void SetAllContent([In][MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMElement xe);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809346)]
	[return: MarshalAs(UnmanagedType.Interface)]
	public virtual extern MSXML2.IXMLDOMElement GetAllContent();
	/// <summary>
	/// Because sXML is In/Out by reference, the native call may replace the caller's string
	/// variable after it returns.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809347)]
	public virtual extern void SetAllContentXML([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sXML);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809348)]
	[return: MarshalAs(UnmanagedType.BStr)]
	public virtual extern string GetAllContentXML();
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809349)]
	[return: MarshalAs(UnmanagedType.Interface)]
	public virtual extern MSXML2.IXMLDOMDocument2 GetProfileDoc();
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809350)]
	public virtual extern void SetProfileDoc([In][MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 xdProfile);
	/// <summary>
	/// psSide defaults to psBothSides, and C# compiles that default into each call site rather than
	/// into this class.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809351)]
	public virtual extern void SetOption([In][MarshalAs(UnmanagedType.BStr)] string sName, [In][MarshalAs(UnmanagedType.BStr)] string sVal, [In] ParamsSide psSide = ParamsSide.psBothSides);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809352)]
	[return: MarshalAs(UnmanagedType.BStr)]
	public virtual extern string GetOption([In][MarshalAs(UnmanagedType.BStr)] string sName, [In] ParamsSide psSide = ParamsSide.psBothSides);
	/// <summary>
	/// The names go across as a SAFEARRAY in both directions, so the caller's array variable may
	/// point to a different array afterwards.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809353)]
	public virtual extern void SetHierarchies([In][Out] ref string[] sHierNames, [In] ParamsSide psSide = ParamsSide.psBothSides);
	/// <summary>
	/// The side is passed by reference, so its value may be changed by the call as well as read by
	/// it.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809354)]
	public virtual extern string[] GetHierarchies([In][Out][Optional][DefaultParameterValue(ParamsSide.psBothSides)] ref ParamsSide psSide);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809355)]
	public virtual extern void SetObjectList([In][MarshalAs(UnmanagedType.BStr)] string ObjSetID, [In][Out] ref string[] ObjIDs, [In] ParamsSide psSide = ParamsSide.psBothSides);
	/// <summary>
	/// Here psSide is an object marshalled as a VARIANT whose default is the integer 2. A boxed
	/// ParamsSide or any other VARIANT-compatible value can therefore be passed, unlike the
	/// enum-typed setter.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809356)]
	public virtual extern void GetObjectList([In][Out][MarshalAs(UnmanagedType.BStr)] ref string ObjSetID, [In][Out] ref string[] ObjIDs, [In][Optional][DefaultParameterValue(2)][MarshalAs(UnmanagedType.Struct)] object psSide);
	/// <summary>
	/// Each omitted optional string is sent as an empty BSTR, not as null.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809357)]
	public virtual extern void SetDestinationTypeHTTP([In][MarshalAs(UnmanagedType.BStr)] string sURL, [In][MarshalAs(UnmanagedType.BStr)] string sUser, [In][MarshalAs(UnmanagedType.BStr)] string sPwd, [In][MarshalAs(UnmanagedType.BStr)] string sSaveSignature = "", [In][MarshalAs(UnmanagedType.BStr)] string sConnection = "", [In][MarshalAs(UnmanagedType.BStr)] string sFilter = "", [In][MarshalAs(UnmanagedType.BStr)] string sRefSign = "");
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809358)]
	[return: MarshalAs(UnmanagedType.BStr)]
	public virtual extern string GetDestinationType();
	/// <summary>
	/// All seven arguments are by reference, and each one receives its stored value from the native
	/// object.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809359)]
	public virtual extern void GetDestinationTypeHTTP([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sURL, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sUser, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sPwd, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sSaveSignature, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sConnection, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sFilter, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sRefSign);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809360)]
	public virtual extern void SetDestinationTypeFile([In][MarshalAs(UnmanagedType.BStr)] string sDir, [In][MarshalAs(UnmanagedType.BStr)] string sSaveSignature = "", [In][MarshalAs(UnmanagedType.BStr)] string sPackage = "", [In][MarshalAs(UnmanagedType.BStr)] string sFilter = "", [In][MarshalAs(UnmanagedType.BStr)] string sRefSign = "");
	/// <summary>
	/// Mirrors SetDestinationTypeFile. The directory must always be passed, and the remaining four
	/// values come back through their ref arguments.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809361)]
	public virtual extern void GetDestinationTypeFile([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sDir, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sSaveSignature, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sPackage, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sFilter, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sRefSign);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809362)]
	public virtual extern void SetIncremental([In] bool fIncremental);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809363)]
	public virtual extern bool GetIncremental();
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809364)]
	public virtual extern void SetFilter([In] bool fFilter);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809365)]
	public virtual extern bool GetFilter();
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809366)]
	public virtual extern bool GetUserInput([In][Optional][MarshalAs(UnmanagedType.IDispatch)][IDispatchConstant] object frmParent);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809368)]
	public virtual extern bool GetUserPersonalizedInput([In][MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In][Optional][MarshalAs(UnmanagedType.IDispatch)][IDispatchConstant] object frmParent);
	/// <summary>
	/// As with GetObjectList, psSide travels as a VARIANT with the integer default 2. The bool
	/// result is returned as-is from the native call.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809369)]
	public virtual extern bool Execute([In][MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [In][Optional][DefaultParameterValue(2)][MarshalAs(UnmanagedType.Struct)] object psSide);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809370)]
	[return: MarshalAs(UnmanagedType.BStr)]
	public virtual extern string GetID();
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809371)]
	public virtual extern void SetID([In][MarshalAs(UnmanagedType.BStr)] string sID);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809372)]
	[return: MarshalAs(UnmanagedType.BStr)]
	public virtual extern string GetDescription();
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809373)]
	public virtual extern void SetDescription([In][MarshalAs(UnmanagedType.BStr)] string sDescription);
	/// <summary>
	/// Each of the thirteen optional flags is an In/Out bool, so the native side can report through
	/// each flag while the method also returns a bool.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809389)]
	public virtual extern bool What2AskFor([In][Out][Optional] ref bool fIncremental, [In][Out][Optional] ref bool fFilter, [In][Out][Optional] ref bool fUser, [In][Out][Optional] ref bool fPwd, [In][Out][Optional] ref bool fOptions, [In][Out][Optional] ref bool fURL, [In][Out][Optional] ref bool fConnection, [In][Out][Optional] ref bool fObjectList, [In][Out][Optional] ref bool fHierarchies, [In][Out][Optional] ref bool fFilterString, [In][Out][Optional] ref bool fRefSignatureString, [In][Out][Optional] ref bool fDirectory, [In][Out][Optional] ref bool fPackageName);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809390)]
	public virtual extern bool AckRequired();
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809391)]
	public virtual extern void SetAckRequired([In] bool fAck);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809411)]
	[return: MarshalAs(UnmanagedType.BStr)]
	public virtual extern string GetReplicationMessages();
	/// <summary>
	/// Takes the hierarchy names wrapped in a VARIANT instead of a typed string array, for callers
	/// that hold the names as an object. The VARIANT is passed by reference, so the native side can
	/// also replace it.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809412)]
	public virtual extern void SetHierarchiesV([In][Out][MarshalAs(UnmanagedType.Struct)] ref object sHierNamesV, [In] ParamsSide psSide = ParamsSide.psBothSides);
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809413)]
	public virtual extern void LoadAllContent([In][MarshalAs(UnmanagedType.BStr)] string sFile);
	/// <summary>
	/// The parameter name goes in as a BSTR, and the matching value is written back into
	/// sParamValue.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809415)]
	public virtual extern void GetDestinationTypeHTTPParam([In][MarshalAs(UnmanagedType.BStr)] string sParamName, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sParamValue);
}
