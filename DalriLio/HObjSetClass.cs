/*
 * Wraps a COM-created object behind a managed class. Every method is an extern InternalCall stub,
 * so no managed code runs: the runtime marshals the arguments, forwards the call to the COM object
 * identified by the class GUID, and marshals the result back. The object is reached through the
 * _HObjSet and HObjSet interfaces, and __HObjSet_Event carries its events. Any state, and any
 * order in which calls must be made, lives inside the COM object, not in this declaration.
 */
namespace DalriLio {
    /// <summary>
    /// With ComImport and the Guid below, new HObjSetClass() activates the COM class registered
    /// under that class ID instead of building a managed object, so construction throws if that
    /// class is not registered. FCanCreate marks it creatable, ClassInterfaceType.None adds no
    /// generated class interface, and ComSourceInterfaces holds a null-terminated list naming the
    /// outgoing event interface.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.Guid("9B4E3C33-9980-11D2-9156-0000C07565EF")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfaces("DalriLio.__HObjSet\0\0")]
    public class HObjSetClass : _HObjSet, HObjSet, __HObjSet_Event {
        
        /// <summary>
        /// The DispId is the dispatch number late-bound callers use to reach this member, so
        /// changing it breaks them. No PreserveSig is set, so a failing HRESULT from the COM object
        /// surfaces as an exception rather than as a return value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809346)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsPublic();
        
        /// <summary>
        /// In plus Out on a ref parameter marshals the value to the COM object and copies it back
        /// afterwards. The argument must therefore be an assignable variable, and it may hold a
        /// different value once the call returns.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809347)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetPublic([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref bool fIsPublic);
        
        /// <summary>
        /// The bool result is converted from the COM boolean by the default interop marshaler.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809348)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsDocSet();
        
        [System.Runtime.InteropServices.DispId(1610809349)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsDirty();
        
        /// <summary>
        /// Takes no arguments and returns nothing, so its effect is visible only through later
        /// calls on the same object.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809350)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetAsToBeLoaded();
        
        /// <summary>
        /// Uses the same in-and-out ref bool convention as SetPublic, so the caller's flag can be
        /// rewritten by the call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809351)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetDescDirty([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref bool fDescDirty);
        
        /// <summary>
        /// Returns a 32-bit int, the same type that SetID takes by reference.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809352)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetID();
        
        /// <summary>
        /// The BSTR result is converted into a managed string and the native copy is released by
        /// the marshaler. A null BSTR arrives as a null string.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809353)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern string GetName();
        
        /// <summary>
        /// Marshals its result the same way as GetName.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809354)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern string GetUser();
        
        [System.Runtime.InteropServices.DispId(1610809355)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool GetAdHoc();
        
        /// <summary>
        /// The int passes by reference in both directions, so the caller's variable may be updated
        /// from the COM side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809356)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetID([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref int lID);
        
        /// <summary>
        /// The string is copied into a new BSTR going in. If the COM object replaces it, the
        /// caller's variable receives the new string, and a null string goes across as a null BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809357)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetName([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sSetName);
        
        /// <summary>
        /// Follows the same BSTR by-reference convention as SetName.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809358)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetUser([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sUserName);
        
        /// <summary>
        /// Uses the same in-and-out ref bool convention as SetPublic.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809359)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetAdHoc([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref bool fAdHoc);
        
        /// <summary>
        /// Has no arguments and no result, like Load and Save below, so success can only be
        /// observed through the absence of an exception.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809360)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void LoadIfNeeded();
        
        [System.Runtime.InteropServices.DispId(1610809361)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Load();
        
        [System.Runtime.InteropServices.DispId(1610809362)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Save();
        
        /// <summary>
        /// The DBTreeRun argument crosses as an interface pointer. Because it is ref with In and
        /// Out, the COM object may hand back a different interface, which replaces the caller's
        /// reference.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809363)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Init([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBTreeRun tr);
        
        /// <summary>
        /// Takes the same by-reference DBTreeRun as Init, with the same possibility that the
        /// caller's reference is replaced.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809364)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void InitDocSet([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBTreeRun tr);
        
        /// <summary>
        /// The DBObject goes across as an interface pointer by reference, and the bool answer comes
        /// back through the return value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809366)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsObjIn([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo);
        
        /// <summary>
        /// Add and Add2DB have identical signatures, as do Remove and RemoveFromDB, so calling the
        /// wrong one of a pair still compiles.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809367)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Add([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo);
        
        [System.Runtime.InteropServices.DispId(1610809368)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Add2DB([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo);
        
        [System.Runtime.InteropServices.DispId(1610809369)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Remove([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo);
        
        [System.Runtime.InteropServices.DispId(1610809370)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RemoveFromDB([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo);
        
        /// <summary>
        /// Like RemoveAllFromDB, takes no argument, so its scope is fixed entirely by the COM
        /// object.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809371)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RemoveAll();
        
        [System.Runtime.InteropServices.DispId(1610809372)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RemoveAllFromDB();
        
        /// <summary>
        /// Returns a plain int count. GetTObjSetsCount below is a separate count query, and neither
        /// one constrains the other in this declaration.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809373)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetCount();
        
        [System.Runtime.InteropServices.DispId(1610809374)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetTObjSetsCount();
        
        /// <summary>
        /// The index goes across by reference, so the caller's variable may be changed by the call.
        /// The TObjSet result arrives as an interface pointer wrapped by the runtime.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809375)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern TObjSet GetItem([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] ref int lIndex);
        
        /// <summary>
        /// Receives the DBObject by reference as an interface, like the other DBObject methods.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809376)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void NotifyDeleted([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo);
        
        /// <summary>
        /// Both key arguments are KeyValue interfaces passed by reference, the previous key before
        /// the new one. Swapping them still compiles, and either reference may be replaced on
        /// return.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809377)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void NotifyKeyModified([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref DBObject dbo, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref KeyValue PrevKeyValue, [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref KeyValue NewKeyValue);
        
        /// <summary>
        /// CreateDBDesc, UpdateDBDesc and DeleteDBDesc take no arguments and return nothing, so
        /// errors reach the caller only as exceptions.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809380)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void CreateDBDesc();
        
        [System.Runtime.InteropServices.DispId(1610809381)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void UpdateDBDesc();
        
        [System.Runtime.InteropServices.DispId(1610809382)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DeleteDBDesc();
        
        /// <summary>
        /// Returns a plain int, with no range stated in this declaration.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809383)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int GetSetTableSchemaLevel();
        
        /// <summary>
        /// The DateTime is marshaled from a COM DATE. A separate validity query follows because
        /// this signature has no way to report a missing date.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809384)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern System.DateTime GetCreationDate();
        
        [System.Runtime.InteropServices.DispId(1610809385)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsValidCreationDate();
        
        /// <summary>
        /// Marshals its date the same way as GetCreationDate, with IsValidModificationDate as its
        /// companion check.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809386)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern System.DateTime GetModificationDate();
        
        [System.Runtime.InteropServices.DispId(1610809387)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsValidModificationDate();
        
        /// <summary>
        /// Unlike the setters above, the date goes by value and is marked In only, so nothing is
        /// copied back to the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809388)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetCreationDate([System.Runtime.InteropServices.In()] System.DateTime newDate);
        
        /// <summary>
        /// Passes its date in one direction only, like SetCreationDate.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610809389)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetModificationDate([System.Runtime.InteropServices.In()] System.DateTime newDate);
    }
}
