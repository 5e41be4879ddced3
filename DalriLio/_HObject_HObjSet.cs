using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DalriLio
{
    /// <summary>
    /// Interface _HObject
    /// </summary>
    [ComImport()]
    [Guid("6CEC40A6-3B46-4B0A-952B-928D1D3AE091")]
    [TypeLibType((short)4304)]
    public interface _HObject
    {
        /// <summary>
        /// Method Init
        /// </summary>
        /// <param name="dbt">Parameter dbt</param>
        /// <param name="oc">Parameter oc</param>
        /// <param name="Parent">Parameter Parent</param>
        /// <param name="rs">Parameter rs</param>
        [DispId(1610809347)]
        [return: MarshalAsAttribute(UnmanagedType.Struct)]
        object Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBTree dbt, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.ObjCls oc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.HObject Parent, [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object rs);

        /// <summary>
        /// Method InitTemporary
        /// </summary>
        /// <param name="dbt">Parameter dbt</param>
        /// <param name="oc">Parameter oc</param>
        /// <param name="Parent">Parameter Parent</param>
        /// <param name="dbo">Parameter dbo</param>
        [DispId(1610809348)]
        [return: MarshalAsAttribute(UnmanagedType.Struct)]
        object InitTemporary([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBTree dbt, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.ObjCls oc, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.HObject Parent, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo);

        /// <summary>
        /// Method IsRoot
        /// </summary>
        [DispId(1610809350)]
        bool IsRoot();

        /// <summary>
        /// Method GetLabel
        /// </summary>
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetLabel();

        /// <summary>
        /// Method HasChildren
        /// </summary>
        [DispId(1610809352)]
        bool HasChildren();

        /// <summary>
        /// Method HasVisibleChildren
        /// </summary>
        /// <param name="sUserName">Parameter sUserName</param>
        [DispId(1610809353)]
        bool HasVisibleChildren([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName);

        /// <summary>
        /// Method GetChildren
        /// </summary>
        /// <param name="hf">Parameter hf (optional)</param>
        /// <param name="fLoad">Parameter fLoad (optional)</param>
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.Interface)]
        VBA.Collection GetChildren(
            [Optional, In, Out, MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref DalriLio._IHierarchyFilter hf, 
            [Optional, In, Out, DefaultParameterValue(true), MarshalAs(UnmanagedType.VariantBool)] ref bool fLoad);

        /// <summary>
        /// Method GetParent
        /// </summary>
        [DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DalriLio.HObject GetParent();

        /// <summary>
        /// Method GetDBObject
        /// </summary>
        [DispId(1610809357)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DalriLio.DBObject GetDBObject();

        /// <summary>
        /// Method GetClass
        /// </summary>
        [DispId(1610809358)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TSLDBTreeDef.ObjCls GetClass();

        /// <summary>
        /// Method GetTree
        /// </summary>
        [DispId(1610809359)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DalriLio.DBTree GetTree();

        /// <summary>
        /// Method FindInMemory
        /// </summary>
        /// <param name="dbo">Parameter dbo</param>
        [DispId(1610809361)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DalriLio.HObject FindInMemory([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo);

        /// <summary>
        /// Method FindInMemoryExAny
        /// </summary>
        /// <param name="dbo">Parameter dbo</param>
        /// <param name="oc">Parameter oc</param>
        [DispId(1610809362)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DalriLio.HObject FindInMemoryExAny([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo, [In, Out, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.ObjCls oc);

        /// <summary>
        /// Method DisconnectParent
        /// </summary>
        /// <param name="fMeToo">Parameter fMeToo</param>
        [DispId(1610809363)]
        void DisconnectParent([In, Out, MarshalAs(UnmanagedType.VariantBool)] ref bool fMeToo);

        /// <summary>
        /// Method UsesTable
        /// </summary>
        /// <param name="sTable">Parameter sTable</param>
        [DispId(1610809364)]
        bool UsesTable([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sTable);

        /// <summary>
        /// Method Refresh
        /// </summary>
        [DispId(1610809365)]
        void Refresh();

        /// <summary>
        /// Method SelectiveRefresh
        /// </summary>
        /// <param name="ot">Parameter ot</param>
        [DispId(1610809366)]
        void SelectiveRefresh([In, Out, MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.ObjType ot);

        /// <summary>
        /// Method Marshall
        /// </summary>
        [DispId(1610809367)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Marshall();

        /// <summary>
        /// Method CanLinkHere
        /// </summary>
        /// <param name="ho">Parameter ho</param>
        [DispId(1610809369)]
        bool CanLinkHere([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.HObject ho);

        /// <summary>
        /// Method LinkHere
        /// </summary>
        /// <param name="ho">Parameter ho</param>
        [DispId(1610809370)]
        void LinkHere([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.HObject ho);

        /// <summary>
        /// Method PrepareCopyObject
        /// </summary>
        /// <param name="ho">Parameter ho</param>
        [DispId(1610809371)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DalriLio.HObject PrepareCopyObject([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.HObject ho);

        /// <summary>
        /// Method get_ClientData
        /// </summary>
        /// <param name="sKey">Parameter sKey</param>
        [DispId(0x68030000)]
        [return: MarshalAsAttribute(UnmanagedType.Struct)]
        object get_ClientData([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sKey);

        /// <summary>
        /// Method let_ClientData
        /// </summary>
        /// <param name="sKey">Parameter sKey</param>
        /// <param name="p1">Parameter p1</param>
        [DispId(0x68030000)]
        void let_ClientData([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sKey, [In, MarshalAs(UnmanagedType.Struct)] object p1);

        /// <summary>
        /// Method set_ClientData
        /// </summary>
        /// <param name="sKey">Parameter sKey</param>
        /// <param name="p1">Parameter p1</param>
        [DispId(0x68030000)]
        void set_ClientData([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sKey, [In, MarshalAs(UnmanagedType.Struct)] object p1);

        /// <summary>
        /// Method ExportToXML
        /// </summary>
        /// <param name="xmlParent">Parameter xmlParent</param>
        /// <param name="fWithSubtree">Parameter fWithSubtree</param>
        /// <param name="fExportNulls">Parameter fExportNulls</param>
        [DispId(1610809378)]
        [return: MarshalAs(UnmanagedType.Interface)]
        MSXML2.IXMLDOMElement ExportToXML([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlParent, [In, Out, MarshalAs(UnmanagedType.VariantBool)] ref bool fWithSubtree, [In, Out, MarshalAs(UnmanagedType.VariantBool)] ref bool fExportNulls);

        /// <summary>
        /// Method ExportToXMLEx
        /// </summary>
        /// <param name="xmlParent">Parameter xmlParent</param>
        /// <param name="lOptionsMask">Parameter lOptionsMask</param>
        /// <param name="vExtra">Parameter vExtra (optional)</param>
        [DispId(1610809379)]
        [return: MarshalAs(UnmanagedType.Interface)]
        MSXML2.IXMLDOMElement ExportToXMLEx([In, Out, MarshalAs(UnmanagedType.Interface)] ref MSXML2.IXMLDOMElement xmlParent, [In, Out] ref int lOptionsMask, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object vExtra);

        /// <summary>
        /// Method IsVisible4User
        /// </summary>
        /// <param name="sUserName">Parameter sUserName</param>
        [DispId(1610809380)]
        bool IsVisible4User([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName);

        /// <summary>
        /// Method ExportToSax
        /// </summary>
        /// <param name="cnth">Parameter cnth</param>
        /// <param name="lOptionsMask">Parameter lOptionsMask</param>
        /// <param name="vExtra">Parameter vExtra</param>
        [DispId(1610809393)]
        void ExportToSax([In, MarshalAs(UnmanagedType.Interface)] MSXML2.IVBSAXContentHandler cnth, [In] int lOptionsMask, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object vExtra);
    }

    /// <summary>
    /// _HObjSet Interface
    /// </summary>
    [ComImport()]
    [Guid("005D6243-F4D0-46DE-8034-5693A8C9E5EF")]
    [TypeLibType((short)4304)]
    public interface _HObjSet
    {
        /// <summary>
        /// Method IsPublic
        /// </summary>
        [DispId(1610809346)]
        bool IsPublic();

        /// <summary>
        /// Method SetPublic
        /// </summary>
        /// <param name="fIsPublic">Parameter fIsPublic</param>
        [DispId(1610809347)]
        void SetPublic([In, Out, MarshalAs(UnmanagedType.VariantBool)] ref bool fIsPublic);

        /// <summary>
        /// Method IsDocSet
        /// </summary>
        [DispId(1610809348)]
        bool IsDocSet();

        /// <summary>
        /// Method IsDirty
        /// </summary>
        [DispId(1610809349)]
        bool IsDirty();

        /// <summary>
        /// Method SetAsToBeLoaded
        /// </summary>
        [DispId(1610809350)]
        void SetAsToBeLoaded();

        /// <summary>
        /// Method SetDescDirty
        /// </summary>
        /// <param name="fDescDirty">Parameter fDescDirty</param>
        [DispId(1610809351)]
        void SetDescDirty([In, Out, MarshalAs(UnmanagedType.VariantBool)] ref bool fDescDirty);

        /// <summary>
        /// Method GetID
        /// </summary>
        [DispId(1610809352)]
        int GetID();

        /// <summary>
        /// Method GetName
        /// </summary>
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetName();

        /// <summary>
        /// Method GetUser
        /// </summary>
        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetUser();

        /// <summary>
        /// Method GetAdHoc
        /// </summary>
        [DispId(1610809355)]
        bool GetAdHoc();

        /// <summary>
        /// Method SetID
        /// </summary>
        /// <param name="lID">Parameter lID</param>
        [DispId(1610809356)]
        void SetID([In, Out] ref int lID);

        /// <summary>
        /// Method SetName
        /// </summary>
        /// <param name="sSetName">Parameter sSetName</param>
        [DispId(1610809357)]
        void SetName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sSetName);

        /// <summary>
        /// Method SetUser
        /// </summary>
        /// <param name="sUserName">Parameter sUserName</param>
        [DispId(1610809358)]
        void SetUser([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName);

        /// <summary>
        /// Method SetAdHoc
        /// </summary>
        /// <param name="fAdHoc">Parameter fAdHoc</param>
        [DispId(1610809359)]
        void SetAdHoc([In, Out, MarshalAs(UnmanagedType.VariantBool)] ref bool fAdHoc);

        /// <summary>
        /// Method LoadIfNeeded
        /// </summary>
        [DispId(1610809360)]
        void LoadIfNeeded();

        /// <summary>
        /// Method Load
        /// </summary>
        [DispId(1610809361)]
        void Load();

        /// <summary>
        /// Method Save
        /// </summary>
        [DispId(1610809362)]
        void Save();

        /// <summary>
        /// Method Init
        /// </summary>
        /// <param name="tr">Parameter tr</param>
        [DispId(1610809363)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBTreeRun tr);

        /// <summary>
        /// Method InitDocSet
        /// </summary>
        /// <param name="tr">Parameter tr</param>
        [DispId(1610809364)]
        void InitDocSet([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBTreeRun tr);

        /// <summary>
        /// Method IsObjIn
        /// </summary>
        /// <param name="dbo">Parameter dbo</param>
        [DispId(1610809366)]
        bool IsObjIn([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo);

        /// <summary>
        /// Method Add
        /// </summary>
        /// <param name="dbo">Parameter dbo</param>
        [DispId(1610809367)]
        void Add([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo);

        /// <summary>
        /// Method Add2DB
        /// </summary>
        /// <param name="dbo">Parameter dbo</param>
        [DispId(1610809368)]
        void Add2DB([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo);

        /// <summary>
        /// Method Remove
        /// </summary>
        /// <param name="dbo">Parameter dbo</param>
        [DispId(1610809369)]
        void Remove([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo);

        /// <summary>
        /// Method RemoveFromDB
        /// </summary>
        /// <param name="dbo">Parameter dbo</param>
        [DispId(1610809370)]
        void RemoveFromDB([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo);

        /// <summary>
        /// Method RemoveAll
        /// </summary>
        [DispId(1610809371)]
        void RemoveAll();

        /// <summary>
        /// Method RemoveAllFromDB
        /// </summary>
        [DispId(1610809372)]
        void RemoveAllFromDB();

        /// <summary>
        /// Method GetCount
        /// </summary>
        [DispId(1610809373)]
        int GetCount();

        /// <summary>
        /// Method GetTObjSetsCount
        /// </summary>
        [DispId(1610809374)]
        int GetTObjSetsCount();

        /// <summary>
        /// Method GetItem
        /// </summary>
        /// <param name="lIndex">Parameter lIndex</param>
        [DispId(1610809375)]
        [return: MarshalAs(UnmanagedType.Interface)]
        DalriLio.TObjSet GetItem([In, Out] ref int lIndex);

        /// <summary>
        /// Method NotifyDeleted
        /// </summary>
        /// <param name="dbo">Parameter dbo</param>
        [DispId(1610809376)]
        void NotifyDeleted([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo);

        /// <summary>
        /// Method NotifyKeyModified
        /// </summary>
        /// <param name="dbo">Parameter dbo</param>
        /// <param name="PrevKeyValue">Parameter PrevKeyValue</param>
        /// <param name="NewKeyValue">Parameter NewKeyValue</param>
        [DispId(1610809377)]
        void NotifyKeyModified([In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.DBObject dbo, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.KeyValue PrevKeyValue, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DalriLio.KeyValue NewKeyValue);

        /// <summary>
        /// Method CreateDBDesc
        /// </summary>
        [DispId(1610809380)]
        void CreateDBDesc();

        /// <summary>
        /// Method UpdateDBDesc
        /// </summary>
        [DispId(1610809381)]
        void UpdateDBDesc();

        /// <summary>
        /// Method DeleteDBDesc
        /// </summary>
        [DispId(1610809382)]
        void DeleteDBDesc();

        /// <summary>
        /// Method GetSetTableSchemaLevel
        /// </summary>
        [DispId(1610809383)]
        int GetSetTableSchemaLevel();

        /// <summary>
        /// Method GetCreationDate
        /// </summary>
        [DispId(1610809384)]
        System.DateTime GetCreationDate();

        /// <summary>
        /// Method IsValidCreationDate
        /// </summary>
        [DispId(1610809385)]
        bool IsValidCreationDate();

        /// <summary>
        /// Method GetModificationDate
        /// </summary>
        [DispId(1610809386)]
        System.DateTime GetModificationDate();

        /// <summary>
        /// Method IsValidModificationDate
        /// </summary>
        [DispId(1610809387)]
        bool IsValidModificationDate();

        /// <summary>
        /// Method SetCreationDate
        /// </summary>
        /// <param name="newDate">Parameter newDate</param>
        [DispId(1610809388)]
        void SetCreationDate([In] System.DateTime newDate);

        /// <summary>
        /// Method SetModificationDate
        /// </summary>
        /// <param name="newDate">Parameter newDate</param>
        [DispId(1610809389)]
        void SetModificationDate([In] System.DateTime newDate);
    }
}
