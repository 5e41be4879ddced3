// Stand-in for the DalriLio DBTreeRun and DBTree components of the HyperDoc database: the run-time
// side of the database stand-in (HyperDoc.Database), that is its definitions and objects, and
// one of its hierarchies, whose objects it finds.
using System;
using System.Collections;
using HyperDoc;
using TSLDBTreeDef;
using VBA;

namespace DalriLio
{
    public class DBTreeRunStandIn : DBTreeRun
    {
        private readonly Database m_Db;

        public DBTreeRunStandIn(Database db)
        {
            m_Db = db;
        }

        public Database Database
        {
            get { return m_Db; }
        }

        /// <summary>The hierarchy of that name; throws when the database has none.</summary>
        public DBTree GetDBTree(string sTreeName)
        {
            TreeDef td = m_Db.TreeDef.GetTreeDef(sTreeName);
            if (td == null)
                throw new ArgumentException("The database has no hierarchy '" + sTreeName + "'.", "sTreeName");
            return new DBTreeStandIn(td, this);
        }

        public DBTreeDef GetDBTreeDef()
        {
            return m_Db.TreeDef;
        }

        public DBObject GetExistingObject(ObjType ot, KeyValue kv)
        {
            ArrayList values = new ArrayList();
            foreach (object v in kv.GetRow())
                values.Add(v);
            DataObject o = m_Db.FindObject(ot, kv.GetKeyDef(), values);
            return o == null ? null : new DBObjectStandIn(o, this);
        }

        /// <summary>As GetExistingObject: the stand-in keeps no cache.</summary>
        public DBObject GetExistingObjectWithCache(ObjType ot, KeyValue kv)
        {
            return GetExistingObject(ot, kv);
        }
    }

    public class DBTreeStandIn : DBTree
    {
        private readonly TreeDef m_TreeDef;
        private readonly DBTreeRunStandIn m_Run;

        public DBTreeStandIn(TreeDef td, DBTreeRunStandIn tr)
        {
            m_TreeDef = td;
            m_Run = tr;
        }

        public void Init(ref TreeDef td, ref DBTreeRun tr)
        {
            throw new NotImplementedException();
        }

        public bool IsObjTypeIn(ref ObjType ot)
        {
            throw new NotImplementedException();
        }

        public HObject GetRoot()
        {
            return new HObjectStandIn(TreeNode.GetRoot(m_TreeDef), this);
        }

        public DBTreeRun GetDBTreeRun()
        {
            return m_Run;
        }

        public TreeDef GetTreeDef()
        {
            return m_TreeDef;
        }

        public HObject FindObject(ref DBObject dbo)
        {
            TreeNode node = dbo == null ? null : TreeNode.Find(m_TreeDef, ((DBObjectStandIn)dbo).Data);
            return node == null ? null : new HObjectStandIn(node, this);
        }

        public Collection FindObjectEx(ref DBObject dbo, ref ObjCls oc)
        {
            throw new NotImplementedException();
        }

        public void RefreshNotify(ref HObject hObj)
        {
            throw new NotImplementedException();
        }

        public bool UsesTable(ref string sTable)
        {
            throw new NotImplementedException();
        }

        public void Refresh()
        {
            throw new NotImplementedException();
        }

        public void SelectiveRefresh(ref ObjType ot)
        {
            throw new NotImplementedException();
        }
    }
}
