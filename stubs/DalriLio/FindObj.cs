// Stand-in for the DalriLio FindObj and FindCond components of the HyperDoc database: a search
// condition, and the search of a type's objects in the database stand-in by a collection of
// conditions, all of which an object must meet (HyperDoc.Database.Meets).
using HyperDoc;
using TSLDBTreeDef;

namespace DalriLio
{
    public class FindObjClass : FindObj
    {
        public HObjSet Find(DBTreeRun dbr, ObjType ot, VBA.Collection colConds)
        {
            return new HObjSetStandIn(((DBTreeRunStandIn)dbr).Database.GetObjects(ot).FindAll(o => MeetsAll(o, colConds)));
        }

        private static bool MeetsAll(DataObject o, VBA.Collection colConds)
        {
            foreach (FindCond fc in colConds)
                if (!Database.Meets(o.GetValue(fc.m_AttribDef.GetName()), fc.m_iCondition, fc.m_sValue, fc.m_AttribDef.IsNumeric()))
                    return false;
            return true;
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
