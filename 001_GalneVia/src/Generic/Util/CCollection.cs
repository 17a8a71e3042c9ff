using System;
using System.Collections;
using System.Collections.Specialized;

// STL Map does not provide reverse to forward
// STL map (look up) and Linked List (indexed list) are not each other's substitute
// as map index is a key, means a name

// There is SortedList class, should be useful
// SortedList is cool, but cannot delete object inside a for loop
// CCollection derives from nothing like MS JScript Array derives from nothing

namespace Generic.Util
{
    // Keyed collection that keeps insertion order

    public class CCollection
    {
        private System.Collections.Hashtable m_map;
        /// <summary>
        /// m_keyList keeps key order for index access, and the Hashtable gives the key lookup; both
        /// must be changed together.
        /// </summary>
        private System.Collections.Specialized.StringCollection m_keyList;

        public CCollection()
        {
            m_map = new System.Collections.Hashtable();
            m_keyList = new System.Collections.Specialized.StringCollection();
        }

        private Object ToString(Object obj)
        {
            try
            {
                String str = (String)obj;
                return str;
            }
            catch (Exception exception)
            {
                String msg = exception.Message;
            }
            return obj;
        }


        public void Clear()
        {
            m_keyList.Clear();
            m_map.Clear();
        }

        public void Remove(int index)
        {
            try
            {
                String key = m_keyList[index];
                m_keyList.RemoveAt(index);
                m_map.Remove(key);
            }
            catch
            {
            }
        }

        public void Remove(String key)
        {
            try
            {
                // StringCollection.Remove drops only the first matching key, which is enough
                // because Add refuses duplicates.
                m_keyList.Remove(key);
                m_map.Remove(key);
            }
            catch
            {
            }
        }


        public void Add(String key, Object objValue)
        {
            // A duplicate key is ignored and the existing value is kept.
            if (Exists(key)) return;
            m_keyList.Add(key);
            m_map.Add(key, objValue);
        }

        public void Insert(String key, Object objValue, int index)
        {
            // The index must already exist, so this cannot append; with a key already present,
            // Hashtable.Add throws before the key list changes.
            if (!Exists(index)) return;
            m_map.Add(key, objValue);
            m_keyList.Insert(index, key);
        }

        public int Count
        {
            get
            {
                return m_keyList.Count;
            }
        }

        public Object Item(String key)
        {
            if (key == null) return null;
            try
            {
                return m_map[key];
            }
            catch
            {
                return null;
            }
        }

        public Object Item(int index)
        {
            if (!Exists(index)) return null;
            try
            {
                String key = m_keyList[index];
                return m_map[key];
            }
            catch
            {
                return null;
            }
        }

        public bool Exists(String key)
        {
            if (key == null) return false;
            return m_map.Contains(key);
        }

        public bool Exists(int index)
        {
            if (index >= 0 && index < m_keyList.Count)
            {
                return true;
            }
            return false;
        }

        public String Key(int index)
        {
            // An out-of-range index gives an empty key rather than null.
            if (!Exists(index)) return "";
            try
            {
                return m_keyList[index];
            }
            catch
            {
                return "";
            }
        }

        public void SetItem(String key, Object objValue)
        {
            if (Exists(key))
            {
                m_map[key] = objValue;
            }
        }

        public void SetItem(int index, Object objValue)
        {
            if (Exists(index))
            {
                String key = m_keyList[index];
                m_map[key] = objValue;
            }
        }

        public String GetDump()
        {
            String delimiter = ";";
            String eq = "=";
            CCollection prop = this;
            String ret;
            int i;
            int count = prop.Count;
            ret = "";
            for (i = 0; i < count; i++)
            {
                // Null values print as empty text; entries look like "a=1;b=2" with no trailing
                // delimiter.
                ret = ret + prop.Key(i) + eq + prop.Item(i);
                if (i != (count - 1))
                {
                    ret = ret + delimiter;
                }
            }
            return ret;
        }
    }
}
