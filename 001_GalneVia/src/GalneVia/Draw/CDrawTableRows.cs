/*
 * Draws a range of a table's cached rows from top to bottom, starting at yStart. When BorderOn is
 * set, it then draws a grid over that range. Vertical lines run at the table's left edge and after
 * each TableFormat column width, spanning hRows. Horizontal lines run along the top and under each
 * drawn row. An endRowIndex below zero means through the last row, which is how a single-page
 * table draws everything.
 */
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using SelvaNex.AceView;
using GalneVia.OM;
using GalneVia.Doc;
using GalneVia.Util;
using Generic.Util;

namespace GalneVia.Draw
{
    internal class CDrawTableRows
    {

 
        static public void DrawTableRows(System.Drawing.Graphics g, CObject obj, int device, CDrawTableRow clsDrawTableRow, Document document, double yStart, double hRows, int startRowIndex, int endRowIndex)
        {
            float x = (float)obj.X;
            float y = (float)yStart;
            float w = (float)obj.W;
            float h = (float)hRows;

            ArrayList rowlist = (ArrayList)obj.GetMemProperty("RowList");
            if (rowlist == null) return;

            if (endRowIndex < 0)
                endRowIndex = rowlist.Count - 1;

            CObject subobj;
            double currX = x;
            double currY = y;
            // Rows are stacked from yStart by their own heights; hRows is used only for the
            // vertical border lines.
            for(int i = startRowIndex; i <= endRowIndex; i++)
            {
                subobj = (CObject)rowlist[i];
                if (subobj != null)
                {
                    clsDrawTableRow.DrawTableRow(g, subobj, device, currX, currY);
                    currY = currY + subobj.H;
                }
            }

            if (CDrawProperty.GetObjPropertyBoolean(obj, "BorderOn", document.OP.BorderOn))
            {
                Pen pen = CDrawProperty.GetObjPropertyPen(obj, document.PenColor, document.PenWidth, document.PenStyle);
                string sTableFormat = CString.GetAttribValue(obj.Format, "TableFormat", "=", "&");
                string tableSep = CDrawProperty.GetObjPropertyString(obj, "TableSepCol", document.OP.TableSepCol);
                // An empty separator falls back to '|' for splitting the column widths.
                if (tableSep.Length == 0)
                    tableSep = "|";
                float[] w_cols = CStringUtil.StringToFloatArray(sTableFormat, tableSep);
                // Example: x=10 with widths 40 and 60 gives vertical lines at 10, 50 and 110.
                float xd = x;
                g.DrawLine(pen, xd, y, xd, y + h);
                int i;
                for (i = 0; i < w_cols.Length; i++)
                {
                    xd = xd + w_cols[i];
                    g.DrawLine(pen, xd, y, xd, y + h);
                }
                float yy = y;
                g.DrawLine(pen, x, yy, x + w, yy);
                // Horizontal lines follow the same row heights as drawing, so they match the drawn
                // rows; null rows add no line.
                for (int irow = startRowIndex; irow <= endRowIndex; irow++)
                {
                    subobj = (CObject)rowlist[irow];
                    if (subobj != null)
                    {
                        yy = yy + (float)subobj.H;
                        g.DrawLine(pen, x, yy, x + w, yy);
                    }
                }
            }
          
        }
 
   }
}
