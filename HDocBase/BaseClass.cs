/*
 * Declares the creatable COM class behind Base: constructing BaseClass with new makes the runtime
 * create the component registered under the class GUID and wrap it. No member has a managed body,
 * so every call is forwarded to that wrapped object. The class implements Base, _Base and
 * __Base_Event, and ComSourceInterfaces names __Base as its outgoing interface, the one
 * __Base_SinkHelper implements. Each member repeats the signature and DispId of its Base
 * counterpart, so it implements that member implicitly.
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
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace HDocBase
{
	/// <summary>
	/// This GUID is the class id, separate from Base's interface id. Construction creates whatever
	/// class is registered under it and fails if none is.
	/// </summary>
	[ComImport, Guid("B03AF8C5-BB08-4657-B12D-4B14B4FABF6A")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("HDocBase.__Base\0\0")]
	public class BaseClass : _Base, Base, __Base_Event
	{
		/// <summary>
		/// With virtual extern and InternalCall/Runtime, the runtime supplies the body and routes
		/// the call to the wrapped COM object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809344)]
		public virtual extern void SetUISink([MarshalAs(UnmanagedType.Interface), In] IUISink uis);
		
		[DispId(1610809345)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern IUISink GetUISink();
		
		/// <summary>
		/// The parameter is the Base interface, not BaseClass, so any object implementing Base can
		/// be passed as an interface pointer.
		/// </summary>
		[DispId(1610809346)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void CloneFromPeer([MarshalAs(UnmanagedType.Interface), In] Base PeerHDBase);
		
		[DispId(1610809347)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern _DBA GetDBA();
		
		[DispId(1610809348)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetCommonLoginUserName();
		
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetCommonLoginPassword();
		
		[DispId(1610809350)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetLoginTable();
		
		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void BackgroundProcessingNeeded([MarshalAs(UnmanagedType.VariantBool), In] bool fNeeded);
		
		[DispId(1610809352)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern bool IsBackgroundProcessingNeeded();
		
		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void RaiseBackgroundProcessingEvent();
		
		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void SetHDocAppName([MarshalAs(UnmanagedType.BStr), In] string sAppName);
		
		[DispId(1610809355)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern DBTreeRun GetDBTreeRun();
		
		[DispId(1610809356)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Collection GetDocTypes();
		
		[DispId(1610809357)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ObjType GetBaseDocType();
		
		[DispId(1610809358)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern AttribDef GetTypeIDAttrDef();
		
		[DispId(1610809359)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern DocumentDatabase GetDocMan();
		
		[DispId(1610809360)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void UnInitDocMan();
		
		[DispId(1610809361)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Presents GetPresents();
		
		[DispId(1610809362)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void UnInitPresents();
		
		[DispId(1610809363)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Links GetLinks();
		
		/// <summary>
		/// The argument must be an MSXML2 IXMLDOMElement.
		/// </summary>
		[DispId(1610809364)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern bool InitToolsFromXML([MarshalAs(UnmanagedType.Interface), In] IXMLDOMElement xmlCfg);
		
		[DispId(1610809365)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern bool InitTools([MarshalAs(UnmanagedType.Interface), In] _DBA DB);
		
		[DispId(1610809366)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void UnInitTools();
		
		/// <summary>
		/// fMSAccess crosses as a VARIANT_BOOL, -1 or 0, and the two paths as BSTRs. All three are
		/// In only, so nothing is written back to the caller.
		/// </summary>
		[DispId(1610809367)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void SetOpenDBParams([MarshalAs(UnmanagedType.VariantBool), In] bool fMSAccess, [MarshalAs(UnmanagedType.BStr), In] string sExternalMDB, [MarshalAs(UnmanagedType.BStr), In] string sExternalMDA);
		
		[DispId(1610809368)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void ClearOpenDBParams();
		
		/// <summary>
		/// This has the same shape as Base.OpenDB, including the optional tail, so calls through
		/// the class or through Base get the same In/Out handling of the user name and password.
		/// </summary>
		[DispId(1610809369)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern _DBA OpenDB([MarshalAs(UnmanagedType.BStr), In, Out] ref string sUserName, [MarshalAs(UnmanagedType.BStr), In, Out] ref string sPassword, [MarshalAs(UnmanagedType.BStr), In] string sDBVer, [MarshalAs(UnmanagedType.VariantBool), In] bool fDoubleLogin, [MarshalAs(UnmanagedType.BStr), In] string parIniFileName, [MarshalAs(UnmanagedType.BStr), In, Optional, DefaultParameterValue("")] string sVariantID, [MarshalAs(UnmanagedType.Struct), In, Out, Optional] ref object vDBActVer);
		
		[DispId(1610809370)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void CloseDB();

		/// <summary>
		/// The type is fully qualified as in Base, and both must name the same TSLLOG.Logger type
		/// for the implicit implementation to hold.
		/// </summary>
		[DispId(1610809381)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern TSLLOG.Logger GetLogger();

		[DispId(1610809382)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetSysTableName([MarshalAs(UnmanagedType.BStr), In] string sMetaName);
	
		[DispId(1610809383)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Collection GetColSysTableNames();

		[DispId(1610809396)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetDBVersion();
 
		/// <summary>
		/// AllowAdm is declared last but its DispId is lower than GetLogger's. Only the value has
		/// to match Base's, not the position.
		/// </summary>
		[DispId(1610809375)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern bool AllowAdm();

		/// <summary>
		/// Each accessor carries the same DispId as the property, so get and put calls dispatch
		/// under the id the interface declares.
		/// </summary>
		[DispId(1745027125)]
		public virtual extern bool DisableWindowsAuthentication { [DispId(1745027125), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [param: In] set; [DispId(1745027125), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
	}
}
