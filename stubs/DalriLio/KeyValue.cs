// Stand-in for the DalriLio KeyValue component of the HyperDoc database: a key definition with
// one row of key values (a 1-based VBA.Collection). What needs the database comes with the
// database stand-in.
using System;
using TSLDBTreeDef;

namespace DalriLio
{
    /// <summary>
    /// Keeps the KeyDef and row given to Init and returns both unchanged; SetKeyDef replaces only
    /// the KeyDef, and the remaining members throw NotImplementedException.
    /// </summary>
    public class KeyValueStandIn : KeyValue
    {
        private KeyDef m_KeyDef;
        private VBA.Collection m_Row;

        public void Init(ref KeyDef kd, ref VBA.Collection colRow)
        {
            m_KeyDef = kd;
            m_Row = colRow;
        }

        public VBA.Collection GetRow()
        {
            return m_Row;
        }

        public void SetKeyDef(ref KeyDef kd)
        {
            m_KeyDef = kd;
        }

        public KeyDef GetKeyDef()
        {
            return m_KeyDef;
        }

        public KeyValue Clone()
        {
            throw new NotImplementedException();
        }

        public void LoadFromRS(ref object rs, ref string sTable)
        {
            throw new NotImplementedException();
        }

        public void SetRow(ref object Row, ref string sTable)
        {
            throw new NotImplementedException();
        }

        public bool IsEqual(ref KeyValue kv, ref bool fCheckSchema)
        {
            throw new NotImplementedException();
        }

        public string GetSignature()
        {
            throw new NotImplementedException();
        }

        public AttribDef GetAttribDef1()
        {
            throw new NotImplementedException();
        }

        public void InitFromVar(ref KeyDef kd, ref object v)
        {
            throw new NotImplementedException();
        }

        public object GetVal1()
        {
            throw new NotImplementedException();
        }

        public object GetValByName(ref object vKey)
        {
            throw new NotImplementedException();
        }
    }
}
