// Stand-in for VBA.Collection of the Visual Basic for Applications type library: a managed
// collection with the same rules (1-based positions, optional string keys matched without
// regard to case, For Each in order of position).
using System;
using System.Collections;
using System.Collections.Generic;

namespace VBA
{
    public class Collection : IEnumerable
    {
        private readonly List<object> m_Items = new List<object>();
        private readonly List<string> m_Keys = new List<string>();

        /// <summary>Adds an item at the end, or before/after the item that Before or After names.</summary>
        public void Add(object Item, object Key = null, object Before = null, object After = null)
        {
            string sKey = Key == null ? null : Convert.ToString(Key);
            if (sKey != null && IndexOfKey(sKey) >= 0)
                throw new ArgumentException("This key is already associated with an element of this collection.", nameof(Key));
            int i = m_Items.Count;
            if (Before != null)
                i = IndexOf(Before);
            else if (After != null)
                i = IndexOf(After) + 1;
            m_Items.Insert(i, Item);
            m_Keys.Insert(i, sKey);
        }

        /// <summary>A number is a 1-based position, a string a key.</summary>
        public object Item(object Index)
        {
            return m_Items[IndexOf(Index)];
        }

        public int Count()
        {
            return m_Items.Count;
        }

        public void Remove(object Index)
        {
            int i = IndexOf(Index);
            m_Items.RemoveAt(i);
            m_Keys.RemoveAt(i);
        }

        public IEnumerator GetEnumerator()
        {
            return m_Items.GetEnumerator();
        }

        private int IndexOf(object Index)
        {
            if (Index is string sKey)
            {
                int k = IndexOfKey(sKey);
                if (k < 0)
                    throw new ArgumentException("Invalid key: '" + sKey + "'.", nameof(Index));
                return k;
            }
            int i = Convert.ToInt32(Index);
            if (i < 1 || i > m_Items.Count)
                throw new IndexOutOfRangeException("Index " + i + " is out of range 1.." + m_Items.Count + ".");
            return i - 1;
        }

        private int IndexOfKey(string sKey)
        {
            return m_Keys.FindIndex(k => k != null && string.Equals(k, sKey, StringComparison.OrdinalIgnoreCase));
        }
    }
}
