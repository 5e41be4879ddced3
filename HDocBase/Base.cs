/*
 * Declares the COM interface through which managed code drives one native component: it hands over
 * or returns a UI sink, a _DBA object, a logger, document, presentation and link services, and it
 * opens and closes a database. Every member is an extern runtime call, so all behaviour lives in
 * the component. This declaration fixes only the interface identity, the dispatch ids and how each
 * argument crosses the boundary. When code casts an object to Base, the runtime asks for the GUID
 * on the interface. Late-bound callers dispatch by DispId, so both must match the component
 * exactly.
 */
using TSLDBA;
using DalriLio;
using VBA;
using TSLDBTreeDef;
using TSLDocMan;
using TSLPresents;
using TSLLinks;
using MSXML2;
using System;
using System.Runtime;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace HDocBase
{
	[ComImport, Guid("834B0166-D914-41BC-829A-801B1FB222A8")]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public partial interface Base
	{
		#region Vanilla methods

		/// <summary>
		/// In a ComImport interface the runtime maps members to vtable slots in declaration order.
		/// Inserting, removing or reordering a member shifts every slot after it, and early-bound
		/// calls then reach the wrong method even when the DispIds are still right.
		/// </summary>
		[DispId(1610809344)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void SetUISink([MarshalAs(UnmanagedType.Interface), In] IUISink uis);

		/// <summary>
		/// The component's interface pointer comes back wrapped for managed use, and a null pointer
		/// arrives as null.
		/// </summary>
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		IUISink GetUISink();

		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void CloneFromPeer([MarshalAs(UnmanagedType.Interface), In] Base PeerHDBase);

		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		_DBA GetDBA();

		/// <summary>
		/// The component returns a BSTR, which the marshaler turns into a managed string; a null
		/// BSTR arrives as null.
		/// </summary>
		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetCommonLoginUserName();

		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetCommonLoginPassword();

		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetLoginTable();

		/// <summary>
		/// VariantBool sends the flag as a 16-bit VARIANT_BOOL, with true passed as -1 and false as
		/// 0, the form COM automation expects.
		/// </summary>
		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void BackgroundProcessingNeeded([MarshalAs(UnmanagedType.VariantBool), In] bool fNeeded);

		/// <summary>
		/// There is no MarshalAs here, but on a COM interop method bool defaults to VARIANT_BOOL
		/// anyway, so it matches the explicit form used for parameters.
		/// </summary>
		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool IsBackgroundProcessingNeeded();

		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void RaiseBackgroundProcessingEvent();

		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void SetHDocAppName([MarshalAs(UnmanagedType.BStr), In] string sAppName);

		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		DBTreeRun GetDBTreeRun();

		[DispId(1610809356)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Collection GetDocTypes();

		[DispId(1610809357)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ObjType GetBaseDocType();

		[DispId(1610809358)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		AttribDef GetTypeIDAttrDef();

		[DispId(1610809359)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		DocumentDatabase GetDocMan();

		[DispId(1610809360)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void UnInitDocMan();

		[DispId(1610809361)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Presents GetPresents();

		[DispId(1610809362)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void UnInitPresents();

		[DispId(1610809363)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Links GetLinks();

		/// <summary>
		/// The argument must be an MSXML2 DOM element, not a System.Xml node.
		/// </summary>
		[DispId(1610809364)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool InitToolsFromXML([MarshalAs(UnmanagedType.Interface), In] IXMLDOMElement xmlCfg);

		[DispId(1610809365)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool InitTools([MarshalAs(UnmanagedType.Interface), In] _DBA DB);

		[DispId(1610809366)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void UnInitTools();

		[DispId(1610809367)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void SetOpenDBParams([MarshalAs(UnmanagedType.VariantBool), In] bool fMSAccess, [MarshalAs(UnmanagedType.BStr), In] string sExternalMDB, [MarshalAs(UnmanagedType.BStr), In] string sExternalMDA);

		[DispId(1610809368)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void ClearOpenDBParams();

		/// <summary>
		/// sUserName and sPassword are ref with In and Out, so the component may overwrite them and
		/// callers should read them again after the call. Because the interface is ComImport, C#
		/// callers may omit both sVariantID, which has a declared default, and the optional ref
		/// VARIANT vDBActVer, which then receives Type.Missing.
		/// </summary>
		[DispId(1610809369)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		_DBA OpenDB([MarshalAs(UnmanagedType.BStr), In, Out] ref string sUserName, [MarshalAs(UnmanagedType.BStr), In, Out] ref string sPassword, [MarshalAs(UnmanagedType.BStr), In] string sDBVer, [MarshalAs(UnmanagedType.VariantBool), In] bool fDoubleLogin, [MarshalAs(UnmanagedType.BStr), In] string parIniFileName, [MarshalAs(UnmanagedType.BStr), In, Optional, DefaultParameterValue("")] string sVariantID, [MarshalAs(UnmanagedType.Struct), In, Out, Optional] ref object vDBActVer);

		[DispId(1610809370)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void CloseDB();

		[DispId(1610809381)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		TSLLOG.Logger GetLogger();

		[DispId(1610809382)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetSysTableName([MarshalAs(UnmanagedType.BStr), In] string sMetaName);

		[DispId(1610809383)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Collection GetColSysTableNames();

		/// <summary>
		/// Dispatch depends only on the DispId value, and vtable position depends only on
		/// declaration order. So this id and AllowAdm's may stay outside the run used above without
		/// affecting either.
		/// </summary>
		[DispId(1610809396)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetDBVersion();

		[DispId(1610809375)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool AllowAdm();

		#endregion

		/// <summary>
		/// The getter and setter share one DispId; IDispatch tells them apart by invoke kind,
		/// property get versus property put.
		/// </summary>
		[DispId(1745027125)]
		bool DisableWindowsAuthentication { [DispId(1745027125), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: In] set; [DispId(1745027125), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
	}
}
