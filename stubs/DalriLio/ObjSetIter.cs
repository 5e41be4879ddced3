// Stand-in for the DalriLio ObjSetIter component of the HyperDoc database: walks the objects of
// an HObjSet within one hierarchy of the database stand-in, passing over those not placed in it.
using System;
using System.Collections.Generic;
using HyperDoc;

namespace DalriLio
{
    /// <summary>
    /// Init takes the object list of an HObjSetStandIn, and SetDBTree must also run before GetFirst
    /// or GetNext. These look up each object in that tree's hierarchy and skip any object that has
    /// no place there. GetFirst restarts at index zero, and the remaining members throw.
    /// </summary>
    public class ObjSetIterStandIn : ObjSetIter
    {
        private List<DataObject> m_Objects;
        private DBTreeStandIn m_Tree;
        private int m_lNext;

        public void Init(ref HObjSet hos)
        {
            m_Objects = ((HObjSetStandIn)hos).Objects;
            m_lNext = 0;
        }

        public void SetDBTree(ref DBTree t)
        {
            m_Tree = (DBTreeStandIn)t;
        }

        public HObject GetFirst()
        {
            m_lNext = 0;
            return GetNext();
        }

        /// <summary>The next object of the set that has a place in the hierarchy, or null past the last.</summary>
        public HObject GetNext()
        {
            while (m_lNext < m_Objects.Count)
            {
                TreeNode node = TreeNode.Find(m_Tree.GetTreeDef(), m_Objects[m_lNext++]);
                if (node != null)
                    return new HObjectStandIn(node, m_Tree);
            }
            return null;
        }

        public void SetReturnDerived(ref bool fReturnDerived)
        {
            throw new NotImplementedException();
        }

        public void SetAttributes(ref HObjSet hos, ref DBTree t, ref int lCurrTObjSetIndex, ref int lCurrDBObjectIndex)
        {
            throw new NotImplementedException();
        }

        public void SetAttributesEx(ref HObjSet hos, ref DBTree t, ref int lCurrTObjSetIndex, ref int lCurrDBObjectIndex, ref int lCurrHObjectIndex, ref VBA.Collection colHObjects)
        {
            throw new NotImplementedException();
        }

        public ObjSetIter Clone()
        {
            throw new NotImplementedException();
        }

        public DBTree GetDBTree()
        {
            throw new NotImplementedException();
        }

        public DBObject GetFirstDBObject()
        {
            throw new NotImplementedException();
        }

        public DBObject GetNextDBObject()
        {
            throw new NotImplementedException();
        }

        public DBObject GetLastDBObject()
        {
            throw new NotImplementedException();
        }

        public DBObject GetPrevDBObject()
        {
            throw new NotImplementedException();
        }

        public HObject GetLast()
        {
            throw new NotImplementedException();
        }

        public HObject GetPrev()
        {
            throw new NotImplementedException();
        }
    }
}
