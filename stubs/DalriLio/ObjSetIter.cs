// Stand-in for the DalriLio ObjSetIter component of the HyperDoc database: walks the objects of
// an HObjSet within one hierarchy. Its behaviour comes with the database stand-in.
using System;

namespace DalriLio
{
    public class ObjSetIterStandIn : ObjSetIter
    {
        public void Init(ref HObjSet hos)
        {
            throw new NotImplementedException();
        }

        public void SetDBTree(ref DBTree t)
        {
            throw new NotImplementedException();
        }

        public HObject GetFirst()
        {
            throw new NotImplementedException();
        }

        public HObject GetNext()
        {
            throw new NotImplementedException();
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
