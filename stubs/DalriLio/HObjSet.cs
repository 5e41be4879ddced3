// Stand-in for the DalriLio HObjSet component of the HyperDoc database: a set of objects of the
// database stand-in, as FindObjClass.Find returns it; ObjSetIter walks it within one hierarchy.
using System;
using System.Collections.Generic;
using HyperDoc;

namespace DalriLio
{
    public class HObjSetStandIn : HObjSet
    {
        private readonly List<DataObject> m_Objects;

        public HObjSetStandIn(List<DataObject> objects)
        {
            m_Objects = objects;
        }

        public List<DataObject> Objects
        {
            get { return m_Objects; }
        }

        public bool IsPublic()
        {
            throw new NotImplementedException();
        }

        public void SetPublic(ref bool fIsPublic)
        {
            throw new NotImplementedException();
        }

        public bool IsDocSet()
        {
            throw new NotImplementedException();
        }

        public bool IsDirty()
        {
            throw new NotImplementedException();
        }

        public void SetAsToBeLoaded()
        {
            throw new NotImplementedException();
        }

        public void SetDescDirty(ref bool fDescDirty)
        {
            throw new NotImplementedException();
        }

        public int GetID()
        {
            throw new NotImplementedException();
        }

        public string GetName()
        {
            throw new NotImplementedException();
        }

        public string GetUser()
        {
            throw new NotImplementedException();
        }

        public bool GetAdHoc()
        {
            throw new NotImplementedException();
        }

        public void SetID(ref int lID)
        {
            throw new NotImplementedException();
        }

        public void SetName(ref string sSetName)
        {
            throw new NotImplementedException();
        }

        public void SetUser(ref string sUserName)
        {
            throw new NotImplementedException();
        }

        public void SetAdHoc(ref bool fAdHoc)
        {
            throw new NotImplementedException();
        }

        public void LoadIfNeeded()
        {
            throw new NotImplementedException();
        }

        public void Load()
        {
            throw new NotImplementedException();
        }

        public void Save()
        {
            throw new NotImplementedException();
        }

        public void Init(ref DBTreeRun tr)
        {
            throw new NotImplementedException();
        }

        public void InitDocSet(ref DBTreeRun tr)
        {
            throw new NotImplementedException();
        }

        public bool IsObjIn(ref DBObject dbo)
        {
            throw new NotImplementedException();
        }

        public void Add(ref DBObject dbo)
        {
            throw new NotImplementedException();
        }

        public void Add2DB(ref DBObject dbo)
        {
            throw new NotImplementedException();
        }

        public void Remove(ref DBObject dbo)
        {
            throw new NotImplementedException();
        }

        public void RemoveFromDB(ref DBObject dbo)
        {
            throw new NotImplementedException();
        }

        public void RemoveAll()
        {
            throw new NotImplementedException();
        }

        public void RemoveAllFromDB()
        {
            throw new NotImplementedException();
        }

        public int GetCount()
        {
            return m_Objects.Count;
        }

        public int GetTObjSetsCount()
        {
            throw new NotImplementedException();
        }

        public TObjSet GetItem(ref int lIndex)
        {
            throw new NotImplementedException();
        }

        public void NotifyDeleted(ref DBObject dbo)
        {
            throw new NotImplementedException();
        }

        public void NotifyKeyModified(ref DBObject dbo, ref KeyValue PrevKeyValue, ref KeyValue NewKeyValue)
        {
            throw new NotImplementedException();
        }

        public void CreateDBDesc()
        {
            throw new NotImplementedException();
        }

        public void UpdateDBDesc()
        {
            throw new NotImplementedException();
        }

        public void DeleteDBDesc()
        {
            throw new NotImplementedException();
        }

        public int GetSetTableSchemaLevel()
        {
            throw new NotImplementedException();
        }

        public System.DateTime GetCreationDate()
        {
            throw new NotImplementedException();
        }

        public bool IsValidCreationDate()
        {
            throw new NotImplementedException();
        }

        public System.DateTime GetModificationDate()
        {
            throw new NotImplementedException();
        }

        public bool IsValidModificationDate()
        {
            throw new NotImplementedException();
        }

        public void SetCreationDate(System.DateTime newDate)
        {
            throw new NotImplementedException();
        }

        public void SetModificationDate(System.DateTime newDate)
        {
            throw new NotImplementedException();
        }
    }
}
