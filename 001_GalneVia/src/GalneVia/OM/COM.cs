/*
 * Holds named objects made of named sections, each section holding its items in a CMap, and
 * deep-copies that tree: COMObject.Clone clones each section, and each section clones its item
 * map.
 */
namespace GalneVia.OM
{
    using System;

    class CSection
    {
        public string name;
        /// <summary>
        /// Items keyed by name, in insertion order.
        /// </summary>
        public CMap pItemList;

        public CSection()
        {
            this.name = "";
            this.pItemList = new CMap();
        }

        public CSection Clone()
        {
            CSection pSection = new CSection();

            pSection.name = this.name;

            // If cloning the items throws, the failure is passed on to the caller.
            try {
                pSection.pItemList = this.pItemList.Clone();
            }

            catch(Exception e) {
                string msg = e.Message;
                throw;
            }

            return pSection;
        }
    };

    class COMObject
    {
        public string name;
        public string objType;
        public CMap pSectionList;

        public COMObject()
        {
            this.name = "";
            this.objType = "";
            this.pSectionList = new CMap();
        }

        public COMObject Clone()
        {
            COMObject omObject = new COMObject();

            omObject.name = this.name;
            omObject.objType = this.objType;

            CSection pSection;

            int i, count = this.pSectionList.Count();

            for (i = 0; i < count; i++)
            {
                // Null entries are skipped, and each clone is keyed by its name, so a later
                // section with the same name as an earlier one is dropped by CMap.Add.
                pSection = (CSection)this.pSectionList.Item(i);

                if (pSection != null)
                {
                    CSection pSection2 = pSection.Clone();
                    omObject.pSectionList.Add(pSection2.name, pSection2);
                }
            }
            return omObject;
        }
    }
}
