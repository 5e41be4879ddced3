// Stand-in for the DalriLio FindObj and FindCond components of the HyperDoc database: a search
// condition, and the search of a type's objects by a collection of conditions. The search comes
// with the database stand-in.
using System;
using TSLDBTreeDef;

namespace DalriLio
{
    public class FindObjClass : FindObj
    {
        public HObjSet Find(DBTreeRun dbr, ObjType ot, VBA.Collection colConds)
        {
            throw new NotImplementedException();
        }
    }

    public class FindCondStandIn : FindCond
    {
        public AttribDef m_AttribDef { get; set; }
        public ObjType m_ObjType { get; set; }
        public short m_iCondition { get; set; }
        public string m_sValue { get; set; }
    }
}
