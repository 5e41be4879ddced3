// Stand-in for the VB6Comp VB6Coll component: a VBA.Collection filled with string or object
// items, with no key, a string key or an integer key (kept as its decimal string).
using System.Globalization;

namespace VB6Comp
{
    public class VB6CollStandIn : VB6Coll
    {
        private readonly VBA.Collection m_Coll = new VBA.Collection();

        public VBA.Collection GetColl()
        {
            return m_Coll;
        }

        public void AddStrKeyNo(string sItem)
        {
            m_Coll.Add(sItem);
        }

        public void AddStrKeyStr(string sItem, string sKey)
        {
            m_Coll.Add(sItem, sKey);
        }

        public void AddStrKeyInt(string sItem, int lKey)
        {
            m_Coll.Add(sItem, IntKey(lKey));
        }

        public void AddObjKeyNo(object oItem)
        {
            m_Coll.Add(oItem);
        }

        public void AddObjKeyStr(object oItem, string sKey)
        {
            m_Coll.Add(oItem, sKey);
        }

        public void AddObjKeyInt(object oItem, int lKey)
        {
            m_Coll.Add(oItem, IntKey(lKey));
        }

        public void RemoveKeyStr(string sKey)
        {
            m_Coll.Remove(sKey);
        }

        public void RemoveKeyInt(int lKey)
        {
            m_Coll.Remove(IntKey(lKey));
        }

        public int Count()
        {
            return m_Coll.Count();
        }

        public string ItemStrKeyStr(string sKey)
        {
            return (string)m_Coll.Item(sKey);
        }

        public string ItemStrKeyInt(int lKey)
        {
            return (string)m_Coll.Item(IntKey(lKey));
        }

        public object ItemObjKeyStr(string sKey)
        {
            return m_Coll.Item(sKey);
        }

        public object ItemObjKeyInt(int lKey)
        {
            return m_Coll.Item(IntKey(lKey));
        }

        private static string IntKey(int lKey)
        {
            return lKey.ToString(CultureInfo.InvariantCulture);
        }
    }
}
