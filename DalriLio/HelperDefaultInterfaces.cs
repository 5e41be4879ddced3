/*
 * Declares the COM interfaces that .NET code uses to call helper objects over a database tree of
 * object types. Their methods cover translating dictionary values and keys, testing HObject items
 * against a filter or a scope set, building and comparing KeyValue objects from recordsets, rows
 * or variants, and a factory that looks up, reads and tracks DBObject instances by KeyValue. One
 * iterator walks an HObjSet, returning either DBObject or HObject items forwards and backwards.
 * KeyValue ties them together: the factory's lookups and reads take it, and KeyValue.Clone and
 * ObjSetIter.Clone hand back further COM objects of these types.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DalriLio
{
    /// <summary>
    /// ComImport with Guid makes the runtime query the COM object for this interface ID on a cast
    /// or call. Members must stay in the COM interface's slot order, because calls go by position;
    /// reordering or inserting members sends calls to the wrong method.
    /// </summary>
    [ComImport]
    [Guid("69D338CB-074F-48AA-829C-3596971951FE")]
    [TypeLibType((short)4304)]
    public interface _IDictHelper
    {
        /// <summary>
        /// Both methods take the object type and field definition by reference, so the COM side may
        /// replace the caller's variables. This one takes the dictionary value as a BSTR and
        /// returns a VARIANT, boxed here as object.
        /// </summary>
        [DispId(1610809344)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DictValue2Key([In][Out][MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ot, [In][Out][MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.FormFldDef FormFldDef, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sDictValue);

        /// <summary>
        /// This one takes the key as a VARIANT instead of a string and also returns a VARIANT.
        /// </summary>
        [DispId(1610809345)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object TranslateDictKey([In][Out][MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ot, [In][Out][MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.FormFldDef FormFldDef, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object vDictKey);
    }

    [ComImport]
    [Guid("899D921E-316B-4FDF-8698-25BE311A84B3")]
    [TypeLibType((short)4304)]
    public interface _IHierarchyFilter
    {
        /// <summary>
        /// The result is a yes/no answer for a single HObject, and the HObject is passed by
        /// reference.
        /// </summary>
        [DispId(1610809344)]
        bool IsObjectVisible([In][Out][MarshalAs(UnmanagedType.Interface)] ref HObject ho);
    }

    [ComImport]
    [Guid("8ACA3C80-B69F-4999-9EFA-4C64BD511AC1")]
    [TypeLibType((short)4304)]
    public interface _InfoScopeHF
    {
        /// <summary>
        /// Init takes the object set and tree and returns a VARIANT. LoadObjects takes no arguments
        /// and IsInSet tests one HObject.
        /// </summary>
        [DispId(1610809345)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Init([In][Out][MarshalAs(UnmanagedType.Interface)] ref HObjSet hos, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DBTree dbt);
        [DispId(1610809346)]
        void LoadObjects();
        [DispId(1610809347)]
        bool IsInSet([In][Out][MarshalAs(UnmanagedType.Interface)] ref HObject ho);
    }

    [ComImport]
    [Guid("E9286859-2325-4C6B-94FD-B21AD99271EB")]
    [TypeLibType((short)4304)]
    public interface _KeyValue
    {
        [DispId(1610809345)]
        void SetKeyDef([In][Out][MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd);
        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TSLDBTreeDef.KeyDef GetKeyDef();
        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.Interface)]
        KeyValue Clone();
        /// <summary>
        /// The recordset is marshaled as IDispatch, so any automation object can be passed. sTable
        /// is optional; C# callers may leave it out, and an empty string is then sent.
        /// </summary>
        [DispId(1610809348)]
        void LoadFromRS([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object rs, [In][Out][Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)] ref string sTable);
        [DispId(1610809349)]
        void SetRow([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object Row, [In][Out][Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)] ref string sTable);
        /// <summary>
        /// This Init takes both a key definition and a VBA.Collection of row values. GetRow returns
        /// a collection of the same type.
        /// </summary>
        [DispId(1610809350)]
        void Init([In][Out][MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd, [In][Out][MarshalAs(UnmanagedType.Interface)] ref VBA.Collection colRow);
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.Interface)]
        VBA.Collection GetRow();
        /// <summary>
        /// The bool is passed by reference, so the COM side can change the caller's flag.
        /// </summary>
        [DispId(1610809352)]
        bool IsEqual([In][Out][MarshalAs(UnmanagedType.Interface)] ref KeyValue kv, [In][Out] ref bool fCheckSchema);
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSignature();
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TSLDBTreeDef.AttribDef GetAttribDef1();
        /// <summary>
        /// InitFromVar builds the key from a single VARIANT instead of a row collection.
        /// </summary>
        [DispId(1610809355)]
        void InitFromVar([In][Out][MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.KeyDef kd, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object v);
        [DispId(1610809357)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetVal1();
        /// <summary>
        /// The lookup key is a VARIANT, so either a name or another automation value can be passed.
        /// </summary>
        [DispId(1610809358)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetValByName([In][Out][MarshalAs(UnmanagedType.Struct)] ref object vKey);
    }

    [ComImport]
    [Guid("0F428BBA-ABE4-4304-B865-D08E1B2A4068")]
    [TypeLibType((short)4304)]
    public interface _ObjFactory
    {
        /// <summary>
        /// Init receives an object type and a DBTreeRun, and the lookup methods below work from a
        /// KeyValue.
        /// </summary>
        [DispId(1610809345)]
        void Init([In][Out][MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ot, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DBTreeRun tr);
        /// <summary>
        /// FindCachedObject and GetObjectWithKey both map a KeyValue to a DBObject.
        /// </summary>
        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DBObject FindCachedObject([In][Out][MarshalAs(UnmanagedType.Interface)] ref KeyValue kv);
        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DBObject GetObjectWithKey([In][Out][MarshalAs(UnmanagedType.Interface)] ref KeyValue kv);
        /// <summary>
        /// Like LoadFromRS, the recordset is taken as IDispatch, and sAlias defaults to an empty
        /// string when a C# caller omits it.
        /// </summary>
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DBObject GetObjectWithRS([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object rs, [In][Out][Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)] ref string sAlias);

        [DispId(1610809350)]
        void AfterDeleteObject([In][Out][MarshalAs(UnmanagedType.Interface)] ref DBObject dbo);

        /// <summary>
        /// The key change is reported with both the previous and the new KeyValue.
        /// </summary>
        [DispId(1610809351)]
        void AfterKeyModified([In][Out][MarshalAs(UnmanagedType.Interface)] ref DBObject dbo, [In][Out][MarshalAs(UnmanagedType.Interface)] ref KeyValue PrevKeyValue, [In][Out][MarshalAs(UnmanagedType.Interface)] ref KeyValue NewKeyValue);

        /// <summary>
        /// The key values come in a VBA.Collection and the result goes back as a late-bound
        /// IDispatch object. ReadObject below takes a single KeyValue instead.
        /// </summary>
        [DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object ReadObjects([In][Out][MarshalAs(UnmanagedType.Interface)] ref VBA.Collection colKeyVals, [In][Out] ref bool fForForm);

        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object ReadObject([In][Out][MarshalAs(UnmanagedType.Interface)] ref KeyValue kv, [In][Out] ref bool fForForm);

        [DispId(1610809354)]
        void RefreshFoot();

        /// <summary>
        /// NoRecordsAtAll returns a bool and takes no arguments.
        /// </summary>
        [DispId(1610809355)]
        bool NoRecordsAtAll();
        [DispId(1610809356)]
        void InvalidateNRAA();
    }

    [ComImport]
    [Guid("18AF155B-72AA-4BA1-98FC-B568F75589B5")]
    [TypeLibType((short)4304)]
    public interface _ObjSetIter
    {
        [DispId(1610809344)]
        void SetReturnDerived([In][Out] ref bool fReturnDerived);
        /// <summary>
        /// The set, tree and 32-bit position indexes are all passed by reference. SetAttributesEx
        /// adds an HObject index and a collection of HObjects.
        /// </summary>
        [DispId(1610809345)]
        void SetAttributes([In][Out][MarshalAs(UnmanagedType.Interface)] ref HObjSet hos, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DBTree t, [In][Out] ref int lCurrTObjSetIndex, [In][Out] ref int lCurrDBObjectIndex);
        [DispId(1610809346)]
        void SetAttributesEx([In][Out][MarshalAs(UnmanagedType.Interface)] ref HObjSet hos, [In][Out][MarshalAs(UnmanagedType.Interface)] ref DBTree t, [In][Out] ref int lCurrTObjSetIndex, [In][Out] ref int lCurrDBObjectIndex, [In][Out] ref int lCurrHObjectIndex, [In][Out][MarshalAs(UnmanagedType.Interface)] ref VBA.Collection colHObjects);
        /// <summary>
        /// Clone returns a new ObjSetIter COM object rather than the same reference.
        /// </summary>
        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ObjSetIter Clone();

        [DispId(1610809349)]
        void Init([In][Out][MarshalAs(UnmanagedType.Interface)] ref HObjSet hos);
        [DispId(1610809350)]
        void SetDBTree([In][Out][MarshalAs(UnmanagedType.Interface)] ref DBTree t);
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DBTree GetDBTree();
        /// <summary>
        /// The four DBObject methods walk the set forwards and backwards. The HObject methods below
        /// provide a second traversal that yields HObject items instead.
        /// </summary>
        [DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DBObject GetFirstDBObject();
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DBObject GetNextDBObject();
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DBObject GetLastDBObject();
        [DispId(1610809355)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DBObject GetPrevDBObject();
        [DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Interface)]
        HObject GetFirst();
        [DispId(1610809357)]
        [return: MarshalAs(UnmanagedType.Interface)]
        HObject GetLast();
        [DispId(1610809358)]
        [return: MarshalAs(UnmanagedType.Interface)]
        HObject GetNext();
        [DispId(1610809359)]
        [return: MarshalAs(UnmanagedType.Interface)]
        HObject GetPrev();
    }
}
