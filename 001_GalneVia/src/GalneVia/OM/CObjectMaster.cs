namespace GalneVia.OM
{
    /// <summary>
    /// Ordered store of named objects, each holding named sections of named keywords. Objects,
    /// sections and keywords all keep their insertion order. A missing object, section or keyword
    /// reads as null, "" or 0.
    /// </summary>
    class CObjectMaster
    {
        private CMap m_objectList;

        public CObjectMaster()
        {
            this.m_objectList = new CMap();
        }

        /// <summary>
        /// Deep copy: every object is cloned with its sections, and keyword values are cloned as
        /// CMap.Clone clones them.
        /// </summary>
        public CObjectMaster Clone()
        {
            CObjectMaster om = new CObjectMaster();

            for (int i = 0; i < this.m_objectList.Count(); i++)
            {
                COMObject omObject = (COMObject)this.m_objectList.Item(i);
                om.m_objectList.Add(this.m_objectList.Key(i), omObject.Clone());
            }
            return om;
        }

        /// <summary>
        /// An object already present is left as it is.
        /// </summary>
        public void AddObject(string name, string type)
        {
            if (IsObjectPresent(name))
            {
                return;
            }

            COMObject omObject = new COMObject();
            omObject.name = name;
            omObject.objType = type;
            this.m_objectList.Add(name, omObject);
        }

        public void AddObject2(COMObject omObject, string name)
        {
            this.m_objectList.Add(name, omObject);
        }

        /// <summary>
        /// An index equal to Count appends, which CMap.Insert refuses; so an object removed from a
        /// list it was alone in can be put back at 0.
        /// </summary>
        public void InsertObject(string name, COMObject omObject, int index)
        {
            if (index == this.m_objectList.Count())
            {
                this.m_objectList.Add(name, omObject);
                return;
            }
            this.m_objectList.Insert(name, omObject, index);
        }

        public COMObject GetObject(string name)
        {
            return (COMObject)this.m_objectList.Item(name);
        }

        public void RemoveObject(string name)
        {
            this.m_objectList.Remove(name);
        }

        public void RemoveObject(int index)
        {
            this.m_objectList.Remove(index);
        }

        public void RemoveAllObjects()
        {
            this.m_objectList.RemoveAll();
        }

        public int Count()
        {
            return this.m_objectList.Count();
        }

        /// <summary>
        /// Returns -1 when the name is absent.
        /// </summary>
        public int GetObjectIndex(string name)
        {
            return this.m_objectList.GetItemIndex(name);
        }

        public string GetObjectName(int index)
        {
            return this.m_objectList.Key(index);
        }

        /// <summary>
        /// The object keeps its position. The new name must not be present already.
        /// </summary>
        public void SetObjectName(string name, string name2)
        {
            COMObject omObject = GetObject(name);
            if (omObject == null)
            {
                return;
            }

            this.m_objectList.SetKey(name, name2);
            omObject.name = name2;
        }

        public bool IsObjectPresent(string name)
        {
            return this.m_objectList.IsItemPresent(name);
        }

        private CSection GetSection(string objName, string secName)
        {
            COMObject omObject = GetObject(objName);
            if (omObject == null)
            {
                return null;
            }
            return (CSection)omObject.pSectionList.Item(secName);
        }

        /// <summary>
        /// The section is created when missing. A keyword already present takes the new value in
        /// its place, so a later pair wins. Nothing is added to an absent object.
        /// </summary>
        public void AddKeyword(string objName, string secName, string keyName, object value)
        {
            COMObject omObject = GetObject(objName);
            if (omObject == null)
            {
                return;
            }

            CSection pSection = (CSection)omObject.pSectionList.Item(secName);
            if (pSection == null)
            {
                pSection = new CSection();
                pSection.name = secName;
                omObject.pSectionList.Add(secName, pSection);
            }
            pSection.pItemList.SetItem(keyName, value);
        }

        /// <summary>
        /// Adds the keyword, and its section, when absent.
        /// </summary>
        public void SetKeywordValue(string objName, string secName, string keyName, object value)
        {
            AddKeyword(objName, secName, keyName, value);
        }

        public object GetKeywordValue(string objName, string secName, string keyName)
        {
            CSection pSection = GetSection(objName, secName);
            if (pSection == null)
            {
                return null;
            }
            return pSection.pItemList.Item(keyName);
        }

        public object GetKeywordValue(string objName, string secName, int index)
        {
            CSection pSection = GetSection(objName, secName);
            if (pSection == null)
            {
                return null;
            }
            return pSection.pItemList.Item(index);
        }

        public object GetObjectKeywordValue(string objName, string secName, string keyName)
        {
            return GetKeywordValue(objName, secName, keyName);
        }

        public bool IsKeywordPresent(string objName, string secName, string keyName)
        {
            CSection pSection = GetSection(objName, secName);
            if (pSection == null)
            {
                return false;
            }
            return pSection.pItemList.IsItemPresent(keyName);
        }

        public void RemoveSection(string objName, string secName)
        {
            COMObject omObject = GetObject(objName);
            if (omObject == null)
            {
                return;
            }
            omObject.pSectionList.Remove(secName);
        }

        public int GetKeywordCount(string objName, string secName)
        {
            CSection pSection = GetSection(objName, secName);
            if (pSection == null)
            {
                return 0;
            }
            return pSection.pItemList.Count();
        }

        public string GetKeywordName(string objName, string secName, int index)
        {
            CSection pSection = GetSection(objName, secName);
            if (pSection == null)
            {
                return "";
            }
            return pSection.pItemList.Key(index);
        }
    }
}
