/*
 * Keeps an insertion-ordered map from string keys to values, stored three ways that every mutating
 * method keeps in step: a Hashtable for lookup by key, and parallel ArrayList and StringCollection
 * holding the values and keys at the same positions. Keys are unique, and Add ignores a key
 * already present. Clone builds a new map in the same order, cloning values of three recognised
 * types and carrying any other value across by reference.
 */
namespace GalneVia.OM
{
    using System;
    using System.Collections;
    using System.Collections.Specialized;


    class CMap
    {
        const string CObjectMaster_Namespace= "GalneVia.OM.CObjectMaster";
        const string CObject_Namespace= "SelvaNex.AceView.CObject";
        const string CPage_Namespace= "SelvaNex.AceView.CPage";


        private Hashtable m_map;
        /// <summary>
        /// Values in position order; m_keyList[i] is always the key of m_vector[i].
        /// </summary>
        private ArrayList m_vector;

        private StringCollection m_keyList;

        public CMap()
        {
            this.m_map = new Hashtable();
            this.m_vector = new ArrayList();
            this.m_keyList = new StringCollection();
        }

        public CMap Clone()
        {
            CMap pMap = new CMap();
            object t;
            string key;
            object newObject = null;

            for (int i = 0; i < this.m_vector.Count; i++)
            {
                key = this.m_keyList[i];
                t = this.m_vector[i];

                // The value's string form, which is "" for null, is compared with the three
                // type-name constants to choose a Clone method; a null value matches none and is
                // carried over as null.
                string objectName = Convert.ToString(t);

                newObject = GetObject(t, objectName);
                pMap.Add(key, newObject);
            }
    	    
            return  pMap;
        }

        private object GetObject(object t, string objectName)
        {
            object newObject = null;

            if(objectName == CObjectMaster_Namespace) {
                CObjectMaster pObject = (CObjectMaster)t;

                if(pObject != null) {
                    newObject = pObject.Clone();
                }
            }
            else if(objectName == CObject_Namespace) {
                SelvaNex.AceView.CObject pObject = (SelvaNex.AceView.CObject)t;

                if(pObject != null) {
                    newObject = pObject.Clone();
                }
            }
            else if(objectName == CPage_Namespace) {
                SelvaNex.AceView.CPage pObject = (SelvaNex.AceView.CPage)t;

                if(pObject != null) {
                    newObject = pObject.Clone();
                }
            }
            else
                newObject = ToString(t);

            return newObject;
        }


        /// <summary>
        /// Returns obj itself either way: the cast succeeds for strings and null, and the
        /// InvalidCastException for any other type is caught, so unrecognised values are shared
        /// between the original and the clone.
        /// </summary>
        private object ToString( object obj )
        {
            try {
                string val  = (string)obj;
                return val;
            }
            catch(Exception e) {
                string msg = e.Message;
                return obj;
            }
        }

        public void Clear()
        {
            this.m_map.Clear();
            this.m_vector.Clear();
            this.m_keyList.Clear();
        }

        public void RemoveAll()
        {
            this.Clear();
        }

        public void Remove(int index)
        {
            if (!IsItemPresent(index))
            {
                return;
            }

            string key = this.m_keyList[index];

            this.m_map.Remove(key);
            this.m_keyList.RemoveAt(index);
            this.m_vector.RemoveAt(index);
        }

        public void Remove(string key)
        {
            // A linear scan of m_keyList finds the position; a missing key leaves the map
            // unchanged.
            int index = GetItemIndex(key);

            if (index < 0)
            {
                return;
            }

            this.m_map.Remove(key);
            this.m_keyList.RemoveAt(index);
            this.m_vector.RemoveAt(index);
        }

        public void Add(string key, object t)
        {
            // A duplicate key is ignored silently, so an existing value is never replaced here;
            // SetItem does that.
            if (IsItemPresent(key))
            {
                return;
            }

            this.m_map.Add(key, t);
            this.m_vector.Add(t);
            this.m_keyList.Add(key);
        }

        public void Insert(string key, object t, int index)
        {
            // Only an existing position is accepted, so an index equal to Count is rejected and
            // appending must go through Add; the key is not checked first, so a key already
            // present makes Hashtable.Add throw before either list changes.
            if (index < 0 || index >= m_keyList.Count)
            {
                return;
            }

            this.m_map.Add(key, t);
            this.m_vector.Insert(index, t);
            
            this.m_keyList.Insert(index, key);
        }

        public int Count()
        {
            return this.m_vector.Count;
        }

        public object Item(string key)
        {
            // A missing key returns null from the Hashtable indexer, which looks the same as a
            // stored null.
            return this.m_map[key];
        }

        public object Item(int index)
        {
            if (index >= 0 && index < this.m_vector.Count)
            {
                return this.m_vector[index];
            }
            return null;
        }

        public bool IsItemPresent(string key)
        {
           return this.m_map.Contains(key);
        }

        public bool IsItemPresent(int index)
        {
             if (index >= 0 && index < this.m_vector.Count)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// This is a linear ordinal search, so lookups by index grow slower as the map grows.
        /// </summary>
        public int GetItemIndex(string key)
        {
            for (int i = 0; i < this.m_keyList.Count; i++)
            {
                if (string.CompareOrdinal(this.m_keyList[i], key) == 0)
                {
                    return i;
                }
            }
            return -1;
        }

        public string Key(int index)
        {
            if (!IsItemPresent(index))
            {
                return "";
            }

            return this.m_keyList[index];
        }

        public StringCollection GetKeyList()
        {
            // Returns the map's own key list, not a copy; changing it directly puts it out of step
            // with m_map and m_vector, and the same holds for GetValueList.
            return this.m_keyList;
        }

        public ArrayList GetValueList()
        {
            return this.m_vector;
        }

        public void SetItem(string key, object t)
        {
             // An existing key is overwritten in place in both the Hashtable and the value list,
             // keeping its position; a new key is appended through Add.
             int index = GetItemIndex(key);

            if (index < 0)
            {
                Add(key, t);
                return;
            }
            this.m_map[key] = t;
            this.m_vector[index] = t;
        }

        /// <summary>
        /// The item keeps its position. If key2 is already present, Hashtable.Add throws before the
        /// old key is removed.
        /// </summary>
        public void SetKey(string key, string key2)
        {
            int index = GetItemIndex(key);
            if (index < 0 || key2 == key)
                return;

            // The new key is added before the old one is removed, so the value is never missing
            // from m_map in between; m_vector needs no change.
            this.m_map.Add(key2, this.m_vector[index]);
            this.m_map.Remove(key);
            this.m_keyList[index] = key2;
        }
    }
}
