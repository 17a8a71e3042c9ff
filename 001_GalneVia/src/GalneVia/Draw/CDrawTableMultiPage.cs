/*
 * Splits a table's rows across pages and records, for each page index, which row ranges of which
 * tables go on that page. UpdatePageAdvance walks the row heights and closes a page piece whenever
 * the running height passes the effective page height. Each piece is filed as a pageAdv entry in a
 * collection keyed by the page number as a string. DrawMultiPageObject draws every piece filed
 * under a page, and entries accumulate until Clear is called.
 */
using System.Collections;
using System.Windows.Forms;
using SelvaNex.AceView;
using GalneVia.OM;
using GalneVia.Doc;
using Generic.Util;

namespace GalneVia.Draw
{
    internal class CDrawTableMultiPage
    {
        private CCollection m_ccMultiPageObjects;

        public CDrawTableMultiPage()
        {
            m_ccMultiPageObjects = new CCollection();
        }

        /// <summary>
        /// Returns the number of pages the table spans and stores it as PageCount, with EndY set to
        /// the height used on the last page. Example: yBegin 700, page height 800, rows 50, 80 and
        /// 60. Row 0 reaches 750 and fits; row 1 reaches 830 and overflows. Page one gets row 0
        /// from Y 700 with height 50. Page two starts at Y 0 with rows 1 and 2, height 140, and
        /// EndY is 140.
        /// </summary>
        public int UpdatePageAdvance(CObject obj, int startPageIndex, double effectivePageHeight, double yBegin, ArrayList rowlist)
        {
            int pageIndex = startPageIndex;
            int pageCount = 1;
            int startRowIndex = 0;
            double startRowY = yBegin;
            double currHeight = startRowY;
            double rowsHeightOnPage = 0;
            CDrawTextLines.pageAdv pa = default(CDrawTextLines.pageAdv);
            int count = rowlist.Count;
            double rowHeight = 0;
            for (int i = 0; i < count; i++)
            {
                CObject subobj = (CObject)rowlist[i];

                rowHeight = subobj.H;
                currHeight = currHeight + rowHeight;
   
                // A row that pushes the running height past the page closes the current piece
                // before that row, and the row begins the next page at Y 0.
                if (currHeight > effectivePageHeight)
                {
                    // When the very first row already overflows, no empty piece is filed for the
                    // starting page.
                    pa.startIndex = startRowIndex;
                    pa.startY = startRowY;
                    pa.height = rowsHeightOnPage;
                    pa.endIndex = i - 1;
                    pa.obj = obj;
                    // Save this multipage descriptor to the current page.
                    if (i > startRowIndex)
                        AddToPage(pageIndex, pa);

                    // Prepare to continue the same object from the new page.
                    startRowY = 0.0;
                    startRowIndex = i;
                    rowsHeightOnPage = rowHeight;

                    pageCount++;
                    pageIndex++;
                    currHeight = rowHeight;
                }
                else
                {
                    rowsHeightOnPage = rowsHeightOnPage + rowHeight;
                }
            }

            pa.startIndex = startRowIndex;
            pa.startY = startRowY;
            pa.height = rowsHeightOnPage;
            pa.endIndex = count - 1;
            pa.obj = obj;
            // The final piece is filed even with no rows; its endIndex is then -1.
            AddToPage(pageIndex, pa);
            
            obj.SetProperty("PageCount", pageCount);
            obj.SetProperty("EndY", currHeight);

            return pageCount;

        }

        private void AddToPage(int pageIndex, CDrawTextLines.pageAdv pa)
        {
            // Several tables can share one page's collection, each adding its own piece.
            string sPageIndex = pageIndex.ToString();

            Collection col;
            if (m_ccMultiPageObjects.Exists(sPageIndex))
            {
                col = (Collection)m_ccMultiPageObjects.Item(sPageIndex);
                col.Add(pa);
            }
            else
            {
                col = new Generic.Util.Collection();
                col.Add(pa);
                m_ccMultiPageObjects.Add(sPageIndex, col);
            }
        }

        public void DrawMultiPageObject(System.Drawing.Graphics g, int pageIndex, int device, CDrawTableRow clsDrawTableRow, Document document)
        {
            // Pages with no filed pieces draw nothing.
            if (!MultiPageObjectExists(pageIndex))
                return;

            // The graphics state is saved and restored around the pieces, so drawing this page
            // leaves g as it was.
            System.Drawing.Drawing2D.GraphicsState gs = g.Save();
            DrawPageAdvSubObjects(g, pageIndex, device, clsDrawTableRow, document);
            g.Restore(gs);
       }

        private void DrawPageAdvSubObjects(System.Drawing.Graphics g, int pageIndex, int device, CDrawTableRow clsDrawTableRow, Document document)
        {
            Collection col = (Collection)m_ccMultiPageObjects.Item(pageIndex.ToString());
            CDrawTextLines.pageAdv pa;
            CObject obj;
            for (int i = 0; i < col.Count; i++)
            {
                pa = (CDrawTextLines.pageAdv)col.Item(i);
                obj = pa.obj;
                CDrawTableRows.DrawTableRows(g, obj, device, clsDrawTableRow, document, pa.startY, pa.height, pa.startIndex, pa.endIndex);
            }
        }

        public void Clear()
        {
            m_ccMultiPageObjects.Clear();
        }
        private bool MultiPageObjectExists(int pageIndex)
        {
            return m_ccMultiPageObjects.Exists(pageIndex.ToString());
        }

   }
}
