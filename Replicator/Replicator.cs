/*
 * Declares managed views of four COM interfaces so .NET code can call a replication component: a
 * replication profile, a progress reporter, a profile iterator and a profile container. None of
 * the members has a body, so every call crosses into the COM object behind the runtime callable
 * wrapper. The container is given an HDocBase.Base, stores, fetches, deletes and runs
 * ReplicationProfile objects by ID, and hands out an iterator. The iterator is initialized with a
 * ProfilesContainer and walks, adds, updates or deletes profiles. A profile carries its settings
 * as XML, named options, hierarchy and object lists and an HTTP or file destination.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Replicator
{
	/// <summary>
	/// The GUID binds this declaration to the COM interface. No InterfaceType attribute is given,
	/// so the runtime treats it as dual, and the member order here must match the COM vtable:
	/// reordering, inserting or removing members shifts every later slot and makes calls land on
	/// the wrong method.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[Guid("178CDAF3-13CA-4F80-8CD1-4C661914E064")]
	public interface ReplicationProfile___v1
	{
		/// <summary>
		/// The whole profile can be exchanged as an MSXML element (this pair) or as an XML string
		/// (the pair below), and LoadAllContent further down reads it from a file path.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809345)]
		void SetAllContent([In][MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMElement xe);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809346)]
		[return: MarshalAs(UnmanagedType.Interface)]
		MSXML2.IXMLDOMElement GetAllContent();

		/// <summary>
		/// The string is passed by reference with In and Out, so the COM object can replace it and
		/// the new BSTR is copied back into the caller's variable.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809347)]
		void SetAllContentXML([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sXML);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809348)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetAllContentXML();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809349)]
		[return: MarshalAs(UnmanagedType.Interface)]
		MSXML2.IXMLDOMDocument2 GetProfileDoc();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809350)]
		void SetProfileDoc([In][MarshalAs(UnmanagedType.Interface)] MSXML2.IXMLDOMDocument2 xdProfile);

		/// <summary>
		/// Options are keyed by name and held per ParamsSide. A caller that omits psSide gets
		/// psBothSides.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809351)]
		void SetOption([In][MarshalAs(UnmanagedType.BStr)] string sName, [In][MarshalAs(UnmanagedType.BStr)] string sVal, [Optional][DefaultParameterValue(ParamsSide.psBothSides)][In] ParamsSide psSide);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809352)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetOption([In][MarshalAs(UnmanagedType.BStr)] string sName, [Optional][DefaultParameterValue(ParamsSide.psBothSides)][In] ParamsSide psSide);

		/// <summary>
		/// By default, string arrays on COM interface methods marshal as SAFEARRAYs of BSTRs.
		/// Passing by reference lets the callee return a different array.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809353)]
		void SetHierarchies([In][Out] ref string[] sHierNames, [In][Optional][DefaultParameterValue(ParamsSide.psBothSides)] ParamsSide psSide);

		/// <summary>
		/// Unlike the setter, the side is passed by reference here, so the COM object may write a
		/// side value back.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809354)]
		string[] GetHierarchies([In][Out][Optional][DefaultParameterValue(ParamsSide.psBothSides)] ref ParamsSide psSide);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809355)]
		void SetObjectList([In][MarshalAs(UnmanagedType.BStr)] string ObjSetID, [In][Out] ref string[] ObjIDs, [In][Optional][DefaultParameterValue(ParamsSide.psBothSides)] ParamsSide psSide);

		/// <summary>
		/// Unlike SetObjectList, psSide here is a plain object marshalled as a VARIANT, with a
		/// boxed integer 2 as its default. An enum value passed by the caller travels boxed inside
		/// that VARIANT. ObjSetID is by reference so the set ID can be returned alongside the IDs.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809356)]
		void GetObjectList([In][Out][MarshalAs(UnmanagedType.BStr)] ref string ObjSetID, [In][Out] ref string[] ObjIDs, [In][Optional][DefaultParameterValue(2)][MarshalAs(UnmanagedType.Struct)] object psSide);

		/// <summary>
		/// URL, user and password are required. The four trailing strings default to empty when
		/// omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809357)]
		void SetDestinationTypeHTTP([In][MarshalAs(UnmanagedType.BStr)] string sURL, [In][MarshalAs(UnmanagedType.BStr)] string sUser, [In][MarshalAs(UnmanagedType.BStr)] string sPwd, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In] string sSaveSignature, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In] string sConnection, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In] string sFilter, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In] string sRefSign);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809358)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetDestinationType();

		/// <summary>
		/// Every destination field comes back through a by-reference BSTR, including the optional
		/// ones, so the caller supplies variables for the COM object to fill.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809359)]
		void GetDestinationTypeHTTP([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sURL, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sUser, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sPwd, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sSaveSignature, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sConnection, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sFilter, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sRefSign);

		/// <summary>
		/// The file variant mirrors the HTTP one: only the directory is required, and the rest
		/// default to empty strings.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809360)]
		void SetDestinationTypeFile([In][MarshalAs(UnmanagedType.BStr)] string sDir, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In] string sSaveSignature, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In] string sPackage, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In] string sFilter, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In] string sRefSign);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809361)]
		void GetDestinationTypeFile([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sDir, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sSaveSignature, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sPackage, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sFilter, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sRefSign);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809362)]
		void SetIncremental([In] bool fIncremental);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809363)]
		bool GetIncremental();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809364)]
		void SetFilter([In] bool fFilter);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809365)]
		bool GetFilter();

		/// <summary>
		/// frmParent is marshalled as an IDispatch pointer and may be left out. The result is a
		/// bool, which COM interface methods marshal as VARIANT_BOOL by default.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809366)]
		bool GetUserInput([Optional][MarshalAs(UnmanagedType.IDispatch)][IDispatchConstant][In] object frmParent);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809368)]
		bool GetUserPersonalizedInput([In][MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [Optional][MarshalAs(UnmanagedType.IDispatch)][IDispatchConstant][In] object frmParent);

		/// <summary>
		/// Running the profile needs an HDocBase.Base. psSide is again a VARIANT with a boxed 2 as
		/// default, as in GetObjectList.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809369)]
		bool Execute([In][MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase, [Optional][DefaultParameterValue(2)][MarshalAs(UnmanagedType.Struct)][In] object psSide);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809370)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetID();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809371)]
		void SetID([In][MarshalAs(UnmanagedType.BStr)] string sID);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809372)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetDescription();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809373)]
		void SetDescription([In][MarshalAs(UnmanagedType.BStr)] string sDescription);

		/// <summary>
		/// Each of the thirteen flags is optional and passed by reference, so the COM object can
		/// set any of them and the caller reads them back after the call. The method also returns
		/// its own bool.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809389)]
		bool What2AskFor([Optional][In][Out] ref bool fIncremental, [Optional][In][Out] ref bool fFilter, [Optional][In][Out] ref bool fUser, [Optional][In][Out] ref bool fPwd, [Optional][In][Out] ref bool fOptions, [Optional][In][Out] ref bool fURL, [Optional][In][Out] ref bool fConnection, [Optional][In][Out] ref bool fObjectList, [Optional][In][Out] ref bool fHierarchies, [Optional][In][Out] ref bool fFilterString, [Optional][In][Out] ref bool fRefSignatureString, [Optional][In][Out] ref bool fDirectory, [Optional][In][Out] ref bool fPackageName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809390)]
		bool AckRequired();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809391)]
		void SetAckRequired([In] bool fAck);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809411)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetReplicationMessages();

		/// <summary>
		/// Carries the hierarchy names inside a VARIANT instead of a typed string array, so the
		/// caller passes an object holding the array.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809412)]
		void SetHierarchiesV([In][Out][MarshalAs(UnmanagedType.Struct)] ref object sHierNamesV, [In][Optional][DefaultParameterValue(ParamsSide.psBothSides)] ParamsSide psSide);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809413)]
		void LoadAllContent([In][MarshalAs(UnmanagedType.BStr)] string sFile);

		/// <summary>
		/// Looks up a single named HTTP destination parameter and returns its value through the
		/// by-reference string.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809415)]
		void GetDestinationTypeHTTPParam([In][MarshalAs(UnmanagedType.BStr)] string sParamName, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sParamValue);
	}

	/// <summary>
	/// The FDual and FDispatchable flags let this interface be reached either through its vtable or
	/// late-bound through IDispatch by the DispIds below.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("5C9BB1D9-415B-405C-85AA-1BF776C643A3")]
	public interface _IProgress
	{
		/// <summary>
		/// Every argument is by reference, so the COM object may change the message, the maximum or
		/// the close flag. CloseAutomatically defaults to false when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809344)]
		void Start([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sMsg, [In][Out] ref double dfMax, [Optional][MarshalAs(UnmanagedType.IDispatch)][IDispatchConstant][In] object frmParent, [Optional][DefaultParameterValue(false)][In][Out] ref bool CloseAutomatically);

		/// <summary>
		/// Takes the current value as a double next to the message. How it relates to the dfMax
		/// given to Start is up to the COM object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809345)]
		void SetProgress([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sMsg, [In][Out] ref double dfCur);

		/// <summary>
		/// EnableClose defaults to false when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809346)]
		void Finish([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sMsg, [Optional][DefaultParameterValue(false)][In][Out] ref bool EnableClose);
	}

	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("30239A91-419A-4A0C-A6B5-94DA40A6C6C1")]
	public interface _ProfileIterator
	{
		/// <summary>
		/// Takes the coclass type ProfilesContainer rather than _ProfilesContainer. The profile ID
		/// defaults to an empty string and fUpdate to false.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809344)]
		void Initialize([In][MarshalAs(UnmanagedType.Interface)] ProfilesContainer cont, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In] string sProfileID, [Optional][DefaultParameterValue(false)][In] bool fUpdate);

		/// <summary>
		/// GetNextProfile and EOF form the loop for walking profiles, and CloseIterator ends the
		/// session.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809345)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ReplicationProfile GetNextProfile();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809346)]
		bool EOF();

		/// <summary>
		/// Both an ID and a profile are required. The description is optional.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809347)]
		void AddNewProfile([In][MarshalAs(UnmanagedType.BStr)] string sProfileID, [In][MarshalAs(UnmanagedType.Interface)] ReplicationProfile RepProf, [Optional][MarshalAs(UnmanagedType.BStr)][In] string sDescription);

		/// <summary>
		/// vDescription is an object marshalled as a VARIANT. When a C# caller omits it,
		/// Type.Missing is sent, so the COM object sees a missing parameter rather than an empty
		/// string.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809348)]
		void UpdateProfile([In][MarshalAs(UnmanagedType.Interface)] ReplicationProfile RepProf, [Optional][MarshalAs(UnmanagedType.Struct)][In] object vDescription);

		/// <summary>
		/// Takes no ID, unlike the container's DeleteProfile, so the COM object decides which
		/// profile is removed.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809349)]
		void DeleteProfile();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809350)]
		void CloseIterator();
	}
    
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("11F4C2ED-F115-45B0-83D0-DB0D9C031C08")]
    public interface _ProfilesContainer
    {
        /// <summary>
        /// Receives the HDocBase.Base the container works against. GetHDocBase at the end of the
        /// interface returns an HDocBase.Base.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        void Init([In][MarshalAs(UnmanagedType.Interface)] HDocBase.Base HDBase);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ReplicationProfile GetProfile([In][MarshalAs(UnmanagedType.BStr)] string sProfileID);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        void SetProfile([In][MarshalAs(UnmanagedType.BStr)] string sProfileID, [In][MarshalAs(UnmanagedType.Interface)] ReplicationProfile RepProf);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        void DeleteProfile([In][MarshalAs(UnmanagedType.BStr)] string sProfileID);

        /// <summary>
        /// Execute runs a stored profile chosen by ID, and ExecuteProfile runs a profile object
        /// passed directly. Both default to psBothSides and no progress display, and take an
        /// optional IDispatch parent.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        bool Execute([In][MarshalAs(UnmanagedType.BStr)] string sProfileID, [Optional][DefaultParameterValue(ParamsSide.psBothSides)][In] ParamsSide psSide, [Optional][DefaultParameterValue(false)][In] bool fShowProgress, [Optional][MarshalAs(UnmanagedType.IDispatch)][IDispatchConstant][In] object frmParent);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        bool ExecuteProfile([In][MarshalAs(UnmanagedType.Interface)] ReplicationProfile rp, [Optional][DefaultParameterValue(ParamsSide.psBothSides)][In] ParamsSide psSide, [Optional][DefaultParameterValue(false)][In] bool fShowProgress, [Optional][MarshalAs(UnmanagedType.IDispatch)][IDispatchConstant][In] object frmParent);

        /// <summary>
        /// The iterator comes back as a VARIANT mapped to object, so the caller must cast it to the
        /// interface it expects before use.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object CreateProfileIterator();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.Interface)]
        HDocBase.Base GetHDocBase();
    }
}
