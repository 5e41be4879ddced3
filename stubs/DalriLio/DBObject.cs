// Stand-in for the DalriLio DBObject and AttribVal components of the HyperDoc database: an object
// of the database stand-in (HyperDoc.DataObject) and the value of one of its attributes. A field
// of the object's type that holds no value in the data file gives the empty string.
using System;
using System.Xml;
using HyperDoc;
using MSXML2;
using TSLDBTreeDef;
using VBA;

namespace DalriLio
{
    public class DBObjectStandIn : DBObject
    {
        private readonly DataObject m_Object;
        private readonly DBTreeRunStandIn m_Run;

        public DBObjectStandIn(DataObject o, DBTreeRunStandIn tr)
        {
            m_Object = o;
            m_Run = tr;
        }

        public DataObject Data
        {
            get { return m_Object; }
        }

        public void SetOriginalCheck(ref bool fCheckOriginal)
        {
            throw new NotImplementedException();
        }

        public int Count()
        {
            throw new NotImplementedException();
        }

        public AttribVal Item(ref object vKey)
        {
            throw new NotImplementedException();
        }

        public void NotifyObjDeleted()
        {
            throw new NotImplementedException();
        }

        public void NotifyObjKeyModified(ref KeyValue PrevKeyValue, ref KeyValue NewKeyValue)
        {
            throw new NotImplementedException();
        }

        public void NotifyObjAttrsModified()
        {
            throw new NotImplementedException();
        }

        public bool LockObj()
        {
            throw new NotImplementedException();
        }

        public void UnlockObj()
        {
            throw new NotImplementedException();
        }

        public ObjType GetObjectType()
        {
            return m_Object.Type;
        }

        public bool IsDerived()
        {
            throw new NotImplementedException();
        }

        public DBObject GetBaseObj()
        {
            throw new NotImplementedException();
        }

        public AttribVal GetAttrVal(ref string sAttrName, ref bool fBaseToo)
        {
            return m_Object.HasField(sAttrName) ? new AttribValStandIn(m_Object, sAttrName) : null;
        }

        public AttribDef GetAttrDef(ref string sAttrName, ref bool fBaseToo)
        {
            throw new NotImplementedException();
        }

        public bool IsAttribHere(ref string sAttrName)
        {
            throw new NotImplementedException();
        }

        public bool IsAttribOnForm(ref string sAttrName)
        {
            throw new NotImplementedException();
        }

        public void Invalidate()
        {
            throw new NotImplementedException();
        }

        public bool IsValid()
        {
            throw new NotImplementedException();
        }

        public void Init(ref DBTreeRun tr, ref ObjType ObjectType, ref DBObject dboBase, ref bool fForForm)
        {
            throw new NotImplementedException();
        }

        public DBTreeRun GetDBTreeRun()
        {
            return m_Run;
        }

        public KeyValue GetKeyVal(ref KeyDef kd, ref bool fCurrent)
        {
            KeyDef kdKey = kd ?? m_Object.Type.GetKeyDef();
            Collection colRow = new Collection();
            for (int i = 1; i <= kdKey.Count; i++)
                colRow.Add(m_Object.GetValue(kdKey.Item(i).GetName()) ?? "", kdKey.Item(i).GetName());
            KeyValue kv = new KeyValueStandIn();
            kv.Init(ref kdKey, ref colRow);
            return kv;
        }

        public void LoadFromRS(ref object rs, ref bool fAllAttrs, ref string sAlias)
        {
            throw new NotImplementedException();
        }

        public void Load()
        {
            throw new NotImplementedException();
        }

        public bool IsAnyOfAttribsEmpty(ref KeyDef kd)
        {
            throw new NotImplementedException();
        }

        public bool AddMissing2Select(ref TSLDBA.SQLQuery q)
        {
            throw new NotImplementedException();
        }

        public void LoadMissingValues()
        {
            // Nothing is missing: the values are read from the data file as they are asked for.
        }

        public bool IsModified()
        {
            throw new NotImplementedException();
        }

        public void AfterSave()
        {
            throw new NotImplementedException();
        }

        public void RevertChanges()
        {
            throw new NotImplementedException();
        }

        public bool IsKeyModified()
        {
            throw new NotImplementedException();
        }

        public bool DeleteRaw()
        {
            throw new NotImplementedException();
        }

        public bool Delete()
        {
            throw new NotImplementedException();
        }

        public bool SaveExistingObject()
        {
            throw new NotImplementedException();
        }

        public bool SaveNewObject(ref bool fPreserveKey)
        {
            throw new NotImplementedException();
        }

        public bool SaveNewObjectEx(ref bool fPreserveKey, ref object fPrimaryKeyCollision)
        {
            throw new NotImplementedException();
        }

        public int Save()
        {
            throw new NotImplementedException();
        }

        public int SaveWithCheck()
        {
            throw new NotImplementedException();
        }

        public int SaveAfterDBChangesNotification(ref VBA.Collection colFields, ref TSLDBA._DBA DB)
        {
            throw new NotImplementedException();
        }

        public VBA.Collection GetFieldDescs(ref TSLDBA._DBA DB, ref bool fModifiedByOthers)
        {
            throw new NotImplementedException();
        }

        public bool AddNewEx(ref bool fPreserveKey, ref object fPrimaryKeyCollision)
        {
            throw new NotImplementedException();
        }

        public void AddNew(ref bool fPreserveKey)
        {
            throw new NotImplementedException();
        }

        public void AddAttribDef(ref AttribDef ad)
        {
            throw new NotImplementedException();
        }

        public void AddAttribDefsCollection(ref VBA.Collection colAttribDefs)
        {
            throw new NotImplementedException();
        }

        public void AddAttribDefsFromObjType()
        {
            throw new NotImplementedException();
        }

        public void AddAttribDefsFromFormDef()
        {
            m_Object.Type.AddAttribDefsFromFormDef();
        }

        public void AddAttribDefOnTheProperLevel(ref AttribDef ad)
        {
            throw new NotImplementedException();
        }

        public bool IsAttribEmpty(ref string sAttrName)
        {
            throw new NotImplementedException();
        }

        public object GetAttribOrigVal(ref string sAttrName)
        {
            throw new NotImplementedException();
        }

        public object GetAttribCurrVal(ref string sAttrName)
        {
            if (!m_Object.HasField(sAttrName))
                throw new ArgumentException("Object type '" + m_Object.Type.GetName() + "' has no attribute '" + sAttrName + "'.", "sAttrName");
            return m_Object.GetValue(sAttrName) ?? "";
        }

        public void SetAttribCurrVal(ref object vVal, ref string sAttrName)
        {
            throw new NotImplementedException();
        }

        public void InitAttribVal(ref object vVal, ref string sAttrName, ref AttribDef ad)
        {
            throw new NotImplementedException();
        }

        public void SetKeyValue(ref KeyValue kv, ref bool fModify)
        {
            throw new NotImplementedException();
        }

        public DBObject Clone()
        {
            throw new NotImplementedException();
        }

        public void AddAttrToXMLNode(ref IXMLDOMElement xmlObjNode, ref string sAttrName, ref bool fExportNulls)
        {
            throw new NotImplementedException();
        }

        public void AddAttrsToXMLNode(ref IXMLDOMElement xmlObjNode)
        {
            throw new NotImplementedException();
        }

        public IXMLDOMElement ExportToXML(ref IXMLDOMElement xmlParent, ref int lOptionsMask, ref object vExtra)
        {
            bool fExportNulls = (lOptionsMask & (int)HObjectExportXMLMasks.hobjxmlExportNulls) != 0;
            return XmlBridge.AppendTo(xmlParent, m_Object.Export(new XmlDocument(), "DBObject", "Type", fExportNulls));
        }

        public object GetSecurityClassIDNoLoad()
        {
            throw new NotImplementedException();
        }

        public object GetSecurityClassID()
        {
            throw new NotImplementedException();
        }

        public bool CheckRights(ref string sUserName, ref int RequestedRights)
        {
            throw new NotImplementedException();
        }

        public bool IsVisible4User(ref string sUserName)
        {
            throw new NotImplementedException();
        }

        public HObject WhereVisible4User(string sUserName, TreeDef tdStart)
        {
            throw new NotImplementedException();
        }

        public void SetSecurityClassID(ref object vSecurityClassID)
        {
            throw new NotImplementedException();
        }

        public void AddAttrToSaxNode(IVBSAXContentHandler cnth, ref string sAttrName, bool fExportNulls)
        {
            throw new NotImplementedException();
        }

        public void ExportToSax(IVBSAXContentHandler cnth, int lOptionsMask, ref object vExtra)
        {
            throw new NotImplementedException();
        }
    }

    public class AttribValStandIn : AttribVal
    {
        private readonly DataObject m_Object;
        private readonly string m_sName;

        public AttribValStandIn(DataObject o, string sName)
        {
            m_Object = o;
            m_sName = sName;
        }

        public void Invalidate()
        {
            throw new NotImplementedException();
        }

        public void InitEmpty(ref AttribDef ad)
        {
            throw new NotImplementedException();
        }

        public AttribDef GetAttribDef()
        {
            throw new NotImplementedException();
        }

        public string GetName()
        {
            throw new NotImplementedException();
        }

        public void InitValue(ref object vValue, ref AttribDef ad)
        {
            throw new NotImplementedException();
        }

        public void RevertChanges()
        {
            throw new NotImplementedException();
        }

        public bool IsModified()
        {
            throw new NotImplementedException();
        }

        public bool IsValid()
        {
            throw new NotImplementedException();
        }

        public bool IsEmpty()
        {
            throw new NotImplementedException();
        }

        public void AfterSave()
        {
            throw new NotImplementedException();
        }

        public object GetOrigValue()
        {
            throw new NotImplementedException();
        }

        public void SetOrigValue(ref object vValue)
        {
            throw new NotImplementedException();
        }

        public object GetCurrValue()
        {
            return m_Object.GetValue(m_sName) ?? "";
        }

        public void SetCurrValue(ref object vValue)
        {
            throw new NotImplementedException();
        }
    }
}
