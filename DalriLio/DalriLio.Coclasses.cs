// The coclass interfaces of the DalriLio type library that the declarations name but don't hold,
// each with its default interface's GUID. With no COM here, the ones the project's code creates
// with New (KeyValue, ObjSetIter, FindCond) name their managed stand-ins (stubs/DalriLio); the
// others name the library's own coclass.
using System.Runtime.InteropServices;

namespace DalriLio
{
    [ComImport, Guid("500F7839-6ADC-4A46-A613-851A388B899C"), CoClass(typeof(AttribValClass))]
    public interface AttribVal : _AttribVal
    {
    }

    [ComImport, Guid("3357D89F-DD90-44D3-8FAC-D655D54B659B"), CoClass(typeof(CachedTableClass))]
    public interface CachedTable : _CachedTable
    {
    }

    [ComImport, Guid("7C32CA5B-BE4A-4459-85D9-05DE1DEF1FD3"), CoClass(typeof(DBObjectClass))]
    public interface DBObject : _DBObject, __DBObject_Event
    {
        /// <summary>_DBObject.GetAttrVal with fBaseToo optional, as the project's code calls it.</summary>
        [DispId(1610809357)]
        [return: MarshalAs(UnmanagedType.Interface)]
        new AttribVal GetAttrVal([MarshalAs(UnmanagedType.BStr), In, Out] ref string sAttrName, [In, Out, Optional] ref bool fBaseToo);
    }

    [ComImport, Guid("5E01D2A8-3C58-49E2-A02A-585C8DBAAACF"), CoClass(typeof(DBTreeClass))]
    public interface DBTree : _DBTree, __DBTree_Event
    {
    }

    [ComImport, Guid("005D6243-F4D0-46DE-8034-5693A8C9E5EF"), CoClass(typeof(HObjSetClass))]
    public interface HObjSet : _HObjSet, __HObjSet_Event
    {
    }

    [ComImport, Guid("6CEC40A6-3B46-4B0A-952B-928D1D3AE091"), CoClass(typeof(HObjectClass))]
    public interface HObject : _HObject
    {
    }

    [ComImport, Guid("69D338CB-074F-48AA-829C-3596971951FE"), CoClass(typeof(IDictHelperClass))]
    public interface IDictHelper : _IDictHelper
    {
    }

    [ComImport, Guid("899D921E-316B-4FDF-8698-25BE311A84B3"), CoClass(typeof(IHierarchyFilterClass))]
    public interface IHierarchyFilter : _IHierarchyFilter
    {
    }

    [ComImport, Guid("8ACA3C80-B69F-4999-9EFA-4C64BD511AC1"), CoClass(typeof(InfoScopeHFClass))]
    public interface InfoScopeHF : _InfoScopeHF, __InfoScopeHF_Event
    {
    }

    [ComImport, Guid("E9286859-2325-4C6B-94FD-B21AD99271EB"), CoClass(typeof(KeyValueStandIn))]
    public interface KeyValue : _KeyValue
    {
    }

    [ComImport, Guid("0F428BBA-ABE4-4304-B865-D08E1B2A4068"), CoClass(typeof(ObjFactoryClass))]
    public interface ObjFactory : _ObjFactory
    {
    }

    [ComImport, Guid("18AF155B-72AA-4BA1-98FC-B568F75589B5"), CoClass(typeof(ObjSetIterStandIn))]
    public interface ObjSetIter : _ObjSetIter
    {
    }

    /// <summary>The run-time side of a database's definitions: its hierarchies and objects.</summary>
    [ComImport, Guid("1811034D-ED33-4EC9-837B-7E18E1287DA9")]
    public interface _DBTreeRun
    {
        /// <summary>The hierarchy of that name.</summary>
        DBTree GetDBTree(string sTreeName);

        TSLDBTreeDef.DBTreeDef GetDBTreeDef();

        /// <summary>The object of that type with that key, or null when the database has none.</summary>
        DBObject GetExistingObject(TSLDBTreeDef.ObjType ot, KeyValue kv);

        /// <summary>As GetExistingObject, through the object cache.</summary>
        DBObject GetExistingObjectWithCache(TSLDBTreeDef.ObjType ot, KeyValue kv);
    }

    [ComImport, Guid("1811034D-ED33-4EC9-837B-7E18E1287DA9")]
    public interface DBTreeRun : _DBTreeRun
    {
    }

    /// <summary>A row of a CachedTable; the declarations name it as a parameter type only.</summary>
    [ComImport, Guid("D790E230-11CD-4FB5-A1BD-E0A67D84F056")]
    public interface CachedRow
    {
    }

    /// <summary>One object type's part of an HObjSet; the declarations name it as a return type only.</summary>
    [ComImport, Guid("EDA387FA-56C4-4BFF-B36B-A9483D21A05A")]
    public interface TObjSet
    {
    }

    /// <summary>Finds the objects of a type that meet every condition of a collection of FindCond.</summary>
    [ComImport, Guid("34478D2D-8B1B-4F60-A54B-97D43D68D79D")]
    public interface FindObj
    {
        /// <summary>The objects found, or null.</summary>
        HObjSet Find(DBTreeRun dbr, TSLDBTreeDef.ObjType ot, VBA.Collection colConds);
    }

    /// <summary>One search condition: an attribute of an object type, a comparison and a value.</summary>
    [ComImport, Guid("A8F29BBF-23D5-4DC8-80FC-11C1D0B5E8A7"), CoClass(typeof(FindCondStandIn))]
    public interface FindCond
    {
        TSLDBTreeDef.AttribDef m_AttribDef { get; set; }
        TSLDBTreeDef.ObjType m_ObjType { get; set; }
        /// <summary>The comparison: equal 0, not equal 1, like 2, not like 3, begins with 4, contains 5,
        /// is null 6, in 7, equal as string 8, less 9, greater 10, less or equal 11, greater or equal 12.</summary>
        short m_iCondition { get; set; }
        string m_sValue { get; set; }
    }

    /// <summary>How HObject.ExportToXMLEx writes an object.</summary>
    public enum ObjectExportModeEnum
    {
        /// <summary>As XML elements, with no option bits set.</summary>
        objectExportXML = 0,
    }
}
