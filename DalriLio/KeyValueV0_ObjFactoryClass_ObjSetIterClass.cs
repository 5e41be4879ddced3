#pragma warning disable 1591

namespace DalriLio
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    /// <summary>
    /// ComImport with a Guid declares an existing COM interface identified by that IID. With no
    /// InterfaceType attribute it is treated as dual, so the order in which methods are declared
    /// fixes their vtable slots. Reordering or inserting members would send calls to the wrong
    /// slot. FHidden only hides the interface from type-library browsers.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("7F74E7AF-FAE6-454C-AC4A-6926396D7FBE")]
    public interface KeyValue___v0
    {
        /// <summary>
        /// kd is passed by reference in both directions, so the COM side can replace the KeyDef
        /// reference the caller holds.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        void SetKeyDef([In, Out, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd);
        [DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        TSLDBTreeDef.KeyDef GetKeyDef();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        [return: MarshalAs(UnmanagedType.Interface)]
        KeyValue Clone();
        /// <summary>
        /// rs is sent as a raw IDispatch pointer, so any late-bound object can be passed. sTable is
        /// marked Optional with an empty-string default, so callers may leave it out.
        /// </summary>
        [DispId(0x60030004)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LoadFromRS([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object rs, [Optional, In, Out, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string sTable);
        [DispId(0x60030005)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetRow([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object Row, [Optional, In, Out, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string sTable);
        [DispId(0x60030006)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd, [In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection colRow);
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        VBA.Collection GetRow();
        /// <summary>
        /// The result and fCheckSchema both marshal as VARIANT_BOOL, and fCheckSchema can be
        /// written back because it is passed by ref.
        /// </summary>
        [DispId(0x60030008)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsEqual([In, Out, MarshalAs(UnmanagedType.Interface)] ref KeyValue kv, [In, Out] ref bool fCheckSchema);
        [DispId(0x60030009)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSignature();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000a)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TSLDBTreeDef.AttribDef GetAttribDef1();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000b)]
        void InitFromVar([In, Out, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object v);
        /// <summary>
        /// Dispatch IDs run in sequence here except that 0x6003000c is absent. Late-bound callers
        /// use these numbers, so they must match the type library, while vtable calls depend only
        /// on declaration order.
        /// </summary>
        [DispId(0x6003000d)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetVal1();
        /// <summary>
        /// Both vKey and the result cross as VARIANTs. The runtime type of the returned object
        /// therefore depends on what the COM side stored, and callers must test or cast it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0x6003000e)]
        object GetValByName([In, Out, MarshalAs(UnmanagedType.Struct)] ref object vKey);
    }
    
    /// <summary>
    /// The Guid is the CLSID. ClassInterfaceType.None means no class interface is generated, so
    /// these members are reached through _ObjFactory and ObjFactory. Unlike ObjSetIterClass, this
    /// class carries no FCanCreate type-library flag.
    /// </summary>
    [Guid("9B4E3C3D-9980-11D2-9156-0000C07565EF")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class ObjFactoryClass : _ObjFactory, ObjFactory
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ot, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTreeRun tr);
        /// <summary>
        /// Takes a KeyValue and returns a DBObject interface pointer. A null pointer from COM
        /// arrives as a null reference.
        /// </summary>
        [DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern DBObject FindCachedObject([In, Out, MarshalAs(UnmanagedType.Interface)] ref KeyValue kv);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60030003)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern DBObject GetObjectWithKey([In, Out, MarshalAs(UnmanagedType.Interface)] ref KeyValue kv);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DBObject GetObjectWithRS([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object rs, [In, Out, Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string sAlias);
        [DispId(0x60030006)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AfterDeleteObject([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);
        /// <summary>
        /// The previous and new KeyValue both go by reference, so the callee can swap either
        /// reference the caller holds.
        /// </summary>
        [DispId(0x60030007)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AfterKeyModified([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbo, [In, Out, MarshalAs(UnmanagedType.Interface)] ref KeyValue PrevKeyValue, [In, Out, MarshalAs(UnmanagedType.Interface)] ref KeyValue NewKeyValue);
        /// <summary>
        /// The result is marshaled as plain IDispatch rather than a typed interface, so callers get
        /// a late-bound object they must cast or use dynamically.
        /// </summary>
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030008)]
        public virtual extern object ReadObjects([In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection colKeyVals, [In, Out] ref bool fForForm);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030009)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object ReadObject([In, Out, MarshalAs(UnmanagedType.Interface)] ref KeyValue kv, [In, Out] ref bool fForForm);
        [DispId(0x6003000a)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RefreshFoot();
        [DispId(0x6003000b)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool NoRecordsAtAll();
        [DispId(0x6003000c)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void InvalidateNRAA();
    }
    
    /// <summary>
    /// FCanCreate marks this coclass as creatable. Because it is a ComImport class with a Guid,
    /// constructing it with new asks COM to create the object under that CLSID.
    /// </summary>
    [Guid("9B4E3C37-9980-11D2-9156-0000C07565EF")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class ObjSetIterClass : _ObjSetIter, ObjSetIter
    {
        [DispId(0x60030000)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetReturnDerived([In, Out] ref bool fReturnDerived);
        /// <summary>
        /// The two index arguments are 32-bit ints passed by ref in both directions, so the COM
        /// side can write updated positions back into the caller's variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        public virtual extern void SetAttributes([In, Out, MarshalAs(UnmanagedType.Interface)] ref HObjSet hos, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTree t, [In, Out] ref int lCurrTObjSetIndex, [In, Out] ref int lCurrDBObjectIndex);
        /// <summary>
        /// Extends SetAttributes with a third index and a VBA.Collection, all passed by reference
        /// in the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        public virtual extern void SetAttributesEx([In, Out, MarshalAs(UnmanagedType.Interface)] ref HObjSet hos, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTree t, [In, Out] ref int lCurrTObjSetIndex, [In, Out] ref int lCurrDBObjectIndex, [In, Out] ref int lCurrHObjectIndex, [In, Out, MarshalAs(UnmanagedType.Interface)] ref VBA.Collection colHObjects);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ObjSetIter Clone();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref HObjSet hos);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030006)]
        public virtual extern void SetDBTree([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBTree t);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DBTree GetDBTree();
        /// <summary>
        /// Navigation comes in two families, one returning DBObject and one returning HObject, each
        /// with first, next, last and previous. None of these getters takes an argument, so the
        /// current position is kept on the COM side and not in managed state.
        /// </summary>
        [DispId(0x60030008)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern DBObject GetFirstDBObject();
        [DispId(0x60030009)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern DBObject GetNextDBObject();
        [DispId(0x6003000a)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern DBObject GetLastDBObject();
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x6003000b)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern DBObject GetPrevDBObject();
        [DispId(0x6003000c)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HObject GetFirst();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000d)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HObject GetLast();
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x6003000e)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern HObject GetNext();
        /// <summary>
        /// Like every interface pointer returned here, the HObject is wrapped in a runtime-callable
        /// wrapper. The underlying COM reference is released when that wrapper is collected or when
        /// Marshal.ReleaseComObject is called on it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000f)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern HObject GetPrev();
    }
}
