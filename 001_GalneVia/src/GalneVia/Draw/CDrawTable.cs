/*
 * Builds and draws a table object whose Data is split into rows by the document's row separator.
 * UpdateObject creates one TABLEROW object per row, stacks the rows downward from the table's Y,
 * stores them as "RowList" and sets the table's size. When page advance is on, it also splits the
 * rows into per-page pieces held by its CDrawTableMultiPage. DrawTable then draws all rows in one
 * pass, or draws nothing when page advance is on, leaving such tables to DrawMultiPageObject for
 * each page. Clear drops the stored per-page pieces.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using SelvaNex.AceView;
using GalneVia.OM;
using GalneVia.Doc;
using GalneVia.Util;
using Generic.Util;


namespace GalneVia.Draw
{
    internal class CDrawTable
    {
        private Document m_document;
        private CDrawTableRow m_clsDrawTableRow;
        private CDrawTableMultiPage m_clsDrawTableMultiPage;

        public CDrawTable(Document document, CDrawTableRow clsDrawTableRow)
        {
            m_document = document;
            m_clsDrawTableRow = clsDrawTableRow;
            m_clsDrawTableMultiPage = new CDrawTableMultiPage();
        }
        public void DrawTable(System.Drawing.Graphics g, CObject obj, int device)
        {
            if (CDrawProperty.GetObjPropertyBoolean(obj, "PageAdvance", m_document.OP.PageAdvance))
                return;

            CDrawTableRows.DrawTableRows(g, obj, device, m_clsDrawTableRow, m_document, obj.Y, obj.H, 0, -1);

        }

        public void UpdateObjectProperties(CObject obj)
        {
            CFontManager.UpdateObjectFont(obj, m_document);
            CDrawProperty.UpdateObjPropertyColor(obj, "TextColor", m_document.TextColor);
            CDrawProperty.UpdateObjPropertyColor(obj, "PenColor", m_document.PenColor);
            CDrawProperty.GetObjPropertyDouble(obj, "LineSpace", m_document.LineSpace);
        }

        public void UpdateObject(CObject obj)
        {
            double x = obj.X;
            double y = obj.Y;
            string str = obj.Data;
            string attrib = obj.Attrib;
            string format = obj.Format;

            // Only the TableFormat value of the table's Format is passed on; each row's Format is
            // rebuilt as TableFormat=<value>.
            string tableformat = CString.GetAttribValue(format, "TableFormat", "=", "&");
            string rowformat = "TableFormat=" + tableformat;

            // Rows get the table attributes merged with BorderOn=false; CCell.Draw reads BorderOn
            // from the row, while the table's own grid is drawn by CDrawTableRows.
            string rowattrib = CStringUtil.MergeAttrib(attrib, "BorderOn=false");

            string tableSepRow = m_document.OP.TableSepRow;
            string[] rows = CStringUtil.StringToStringArray(str, tableSepRow);
            int nrows = rows.Length; 
            double yShift = y;
            double row_w = 0.0;
            double row_h = 0.0;
            double total_h = 0.0;
            CObject row = null;
            ArrayList rowlist = new ArrayList();
            for (int i = 0; i < nrows; i++)
            {
                // Each row is placed at the running yShift; for example, heights 20 and 30 from
                // y=100 place rows at 100 and 120 and give total_h=50.
                row = new CObject("", CObject.TABLEROW, x, yShift, 0, 0, rows[i], rowformat, rowattrib);
                m_clsDrawTableRow.UpdateObject(row, true);
                row_w = row.W;
                row_h = row.H;
                rowlist.Add(row);
                yShift = yShift + row_h;
                total_h = total_h + row_h;
            }
             
            obj.H = total_h;
            // Width is taken from the last row and stays 0 when there are no rows.
            obj.W = row_w;
            obj.SetMemProperty("RowList", rowlist);
      
            if (CDrawProperty.GetObjPropertyBoolean(obj, "PageAdvance", m_document.OP.PageAdvance))
            {
                // Page splitting starts from the document's current page index and the table's Y.
                m_clsDrawTableMultiPage.UpdatePageAdvance(obj, m_document.PageIndex, m_document.EffectivePageHeight, obj.Y, rowlist);
            }

        }
        public void DrawMultiPageObject(System.Drawing.Graphics g, int pageIndex, int device)
        {
            m_clsDrawTableMultiPage.DrawMultiPageObject(g, pageIndex, device, m_clsDrawTableRow, m_document);

        }
        public void Clear()
        {
            m_clsDrawTableMultiPage.Clear();
         }

    }
}
