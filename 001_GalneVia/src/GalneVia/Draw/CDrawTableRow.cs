/*
 * Lays out and draws one table row. UpdateObject reads column widths from the TableFormat value in
 * Format and per-column attributes from TableAttribute, both split by the column separator. It
 * wraps each column's text to its width minus margins and takes the tallest wrapped cell plus
 * margins as the row height. With bCreateCellList it also builds one CCell per column, placed left
 * to right from the row's X, and caches them as "CellList". Drawing walks that list and advances X
 * by each cell's width.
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
    internal class CDrawTableRow
    {
        private Document m_document;
        private CDrawText m_clsDrawText;

        public CDrawTableRow(Document document, CDrawText clsDrawText)
        {
            m_document = document;
            m_clsDrawText = clsDrawText;
        }
        /// <summary>
        /// Draws a relative-positioned (refX refY) row object
        /// </summary>
        /// <param name="g"></param>
        /// <param name="obj"></param>
        /// <param name="device"></param>
        /// <param name="refX"></param>
        /// <param name="refY"></param>
        public void DrawTableRow(System.Drawing.Graphics g, CObject obj, int device, double refX, double refY)
        {
            DoDrawTableRow(g, obj, device, refX, refY);
        }
        
        /// <summary>
        /// Draws an externally positioned (refX=obj.X refY=obj.Y) row obj
        /// </summary>
        /// <param name="g"></param>
        /// <param name="obj"></param>
        /// <param name="device"></param>
        public void DrawTableRow(System.Drawing.Graphics g, CObject obj, int device)
        {
            DoDrawTableRow(g, obj, device, obj.X, obj.Y);
        }

        private void DoDrawTableRow(System.Drawing.Graphics g, CObject obj, int device, double refX, double refY)
        {
            
            // When no CellList is cached, the row draws nothing.
            ArrayList ccCells = (ArrayList)obj.GetMemProperty("CellList");
            if(ccCells == null) return;
            double currX = refX;
            CCell cell;
            for (int i = 0; i < ccCells.Count; i++)
            {
                cell = (CCell)ccCells[i];
                // All cells share refY as their top, and X advances by each cell's width.
                cell.Draw(g, obj, device, currX, refY); 
                currX = currX + cell.W;
            }
            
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
            UpdateObject(obj, true);
        }

       public void UpdateObject(CObject obj, bool bCreateCellList)
        {
            string str = obj.Data;
            string attrib = obj.Attrib;
            double x = obj.X;
            double y = obj.Y;

            string format = obj.Format;
            string objSepCol = CDrawProperty.GetObjPropertyString(obj, "TableSepCol", m_document.OP.TableSepCol);
            string tableformat =  CString.GetAttribValue(format, "TableFormat", "=", "&");
            // Without a TableFormat value, or with no parsed widths, the row is left as it was: no
            // cells are built and W and H are unchanged.
            if (tableformat.Length == 0) return;
            double[] w_cols = CStringUtil.StringToDoubleArray(tableformat, objSepCol);
            int ncols = w_cols.Length;
            if (ncols == 0) return;

            string sCellAttribs = CString.GetAttribValue(format, "TableAttribute", "=", "&");
            string[] cellAttribs = CStringUtil.StringToStringArray(sCellAttribs, objSepCol);

            string[] rowParts = CStringUtil.StringToStringArray(str, objSepCol);
 
            ArrayList subobjlist = new ArrayList();
            ArrayList ccCell = new ArrayList();
            double row_h = 0.0;
            string rPart;
            string subattrib;
            double ml;
            double mr;
            double mt;
            double mb;
            double subh;
            double subw;
            CCell cell;
            CObject subobj;
            Font f;
            double linespace;
            System.Collections.Specialized.StringCollection ccLines;
            int i;
            for (i = 0; i < ncols; i++)
            {
                rPart = " ";
                // Cell texts are used only when the row has at least as many parts as columns; a
                // shorter row gets a single space in every column, and extra parts are ignored.
                if (rowParts.Length >= ncols)
                {
                    rPart = rowParts[i];
                }
                if (rPart.Length == 0)  // a blank cell - replace this with a space
                {
                    rPart = " ";
                }             
                // Per-column attributes follow the same rule; a column's own attributes are merged
                // over the row attributes.
                if (cellAttribs.Length >= ncols)
                {
                    subattrib = cellAttribs[i];
                }
                else
                {
                    subattrib = "";
                }
                if (subattrib == "")
                {
                    subattrib = attrib;
                }
                else
                {
                    subattrib = CStringUtil.MergeAttrib(attrib, subattrib);
                }
                // Temporary text object sized to the column width; its height is set later through
                // CCell.
                subobj = new CObject("___dummy_text", CObject.TEXT, 0.0, 0.0, w_cols[i], 0.0, rPart, "", subattrib); 
                
                ml = CDrawProperty.GetObjPropertyDouble(subobj, "ObjectMarginLeft", m_document.OP.ObjectMarginLeft);
                mr = CDrawProperty.GetObjPropertyDouble(subobj, "ObjectMarginRight", m_document.OP.ObjectMarginRight);
                mt = CDrawProperty.GetObjPropertyDouble(subobj, "ObjectMarginTop", m_document.OP.ObjectMarginTop);
                mb = CDrawProperty.GetObjPropertyDouble(subobj, "ObjectMarginBottom", m_document.OP.ObjectMarginBottom);
                f = CFontManager.GetObjectFont(subobj, m_document);
                // Line spacing comes from the row object, not from the cell.
                linespace = CDrawProperty.GetObjPropertyDouble(obj, "LineSpace", m_document.LineSpace);
                ccLines = new System.Collections.Specialized.StringCollection();
                // The wrapped lines are cached as SubTextLineList for text drawing.
                subh = CTextWrap.WrapText(subobj.Data, f, linespace, subobj.W - (ml + mr), ccLines);
                subobj.SetMemProperty("SubTextLineList", ccLines);

                // Example: wrapped height 30 with top and bottom margins 2 and 3 gives 35; the row
                // height is the largest such value across columns.
                subh = subh + mt + mb;
                if (subh > row_h)
                {
                    row_h = subh;
                }
                subobjlist.Add(subobj);
            }
            double totalw = 0.0;
            double x_shift = x;

            if (bCreateCellList)
            {
                string subAttrib = "";
                
                
                for (i = 0; i < ncols; i++)
                {
                    // Cells receive only their own column attributes here, not the merged row
                    // attributes.
                    subAttrib = "";

                    if (cellAttribs.Length >= ncols)
                    {
                        subAttrib = cellAttribs[i];
                    }
                    subw = w_cols[i];
                    totalw = totalw + subw;
                    // x_shift is the row X plus the widths of all earlier columns; widths 40 and
                    // 60 at x=10 put cells at 10 and 50.
                    if (i > 0)
                    {
                        x_shift = x_shift + w_cols[i - 1];
                    }

                    // Every cell gets the full row height, so cell borders line up across the row.
                    cell = new CCell(x_shift, y, subw, row_h, (CObject)subobjlist[i], subAttrib, m_clsDrawText);
                    ccCell.Add(cell);

                }
                obj.SetMemProperty("CellList", ccCell);
            }
            else
            {
                // Without a cell list only the total width is computed, and any CellList already
                // cached stays in place.
                for (i = 0; i < ncols; i++) totalw = totalw + w_cols[i];
            }
    
            obj.W = totalw;
            obj.H = row_h;
 
        }
  
    }

  }
