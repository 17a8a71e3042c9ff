/*
 * Holds one table cell: its size, per-side border flags, alignment, fill, text colour and text
 * shift. These are parsed from a ';'-separated key=value attribute string, together with the text
 * sub-object the cell draws. The constructor copies position and size into that sub-object and
 * sets Align, FillOn/FillColor and TextColor on it, so text drawing picks them up. Draw moves the
 * cell to a given origin, draws the text, and then draws the enabled border sides with the parent
 * row's pen.
 */
using System.Drawing;
using SelvaNex.AceView;



namespace GalneVia.Draw
{
    internal class CCell
    {

        private float x;
        private float y;
        private float w;
        private float h;
        /// <summary>
        /// Border flags for the left, right, top and bottom sides; a side is drawn only when its
        /// flag is exactly 1.
        /// </summary>
        private int bl=0;
        private int br=0;
        private int bt=0;
        private int bb=0;
        private int align=0;
        private Color fillColor = Color.White;
        /// <summary>
        /// Offset passed to text drawing; it stays 0 unless ShiftX or ShiftY is set.
        /// </summary>
        private double shiftx = 0.0;
        private double shifty = 0.0;
        private Color textColor = Color.Black;
        private CDrawText m_clsDrawText;

        private CObject m_cellobj;
    

        public CCell(double x, double y, double w, double h, CObject cellobj, string cellAttrib, CDrawText clsDrawText)
        {
            m_cellobj = cellobj;
            m_clsDrawText = clsDrawText;
            this.x = (float)x;
     		this.y = (float)y;
            this.w = (float)w;
            this.h = (float)h;
            m_cellobj.X = x;
            m_cellobj.Y = y;
            m_cellobj.W = w;
            m_cellobj.H = h;
           SetAttrib(cellAttrib);
        }

        public double W
        {
            get { return w;}
        } 

       private void SetAttrib(string cellAttrib)
        {
            // An empty attribute string keeps all defaults and leaves the sub-object untouched.
            if (cellAttrib.Length == 0) return;

            Generic.Util.CCollection ccAttrib = Generic.Util.CString.StringToCCollection(cellAttrib, ";", "=");
            // BorderOn turns on all four sides, and the individual BL, BR, BT and BB keys are then
            // ignored.
            if (Generic.Util.CString.ToBool((string)(ccAttrib.Item("BorderOn"))))
            {
                bl = 1;
                br = 1;
                bt = 1;
                bb = 1;
            }
            else
            {
                if (ccAttrib.Exists("BL"))
                    bl = Generic.Util.CString.ToInteger(ccAttrib.Item("BL"));
                if (ccAttrib.Exists("BR"))
                    br = Generic.Util.CString.ToInteger(ccAttrib.Item("BR"));
                if (ccAttrib.Exists("BT"))
                    bt = Generic.Util.CString.ToInteger(ccAttrib.Item("BT"));
                if (ccAttrib.Exists("BB"))
                    bb = Generic.Util.CString.ToInteger(ccAttrib.Item("BB"));
            }
            if (ccAttrib.Exists("Align"))
            {
                align = Generic.Util.CString.ToInteger(ccAttrib.Item("Align"));
                m_cellobj.SetProperty("Align", align.ToString());
            }
            if (ccAttrib.Exists("FillOn"))
            {
                // FillColor is read only when FillOn is true; otherwise the white default stays
                // and nothing is set on the sub-object.
                if (Generic.Util.CString.ToBool((string)(ccAttrib.Item("FillOn"))))
                {
                    string colorstr = (string)ccAttrib.Item("FillColor");
                    fillColor = CDrawProperty.RGBStringToColor(colorstr);
                    m_cellobj.SetMemProperty("FillColor", fillColor);
                    m_cellobj.SetProperty("FillOn", true);
                }
            }
            if (ccAttrib.Exists("TextColor"))
            {
                string colorstr = (string)ccAttrib.Item("TextColor");
                textColor = CDrawProperty.RGBStringToColor(colorstr);
                m_cellobj.SetMemProperty("TextColor", textColor);
            }
            if (ccAttrib.Exists("ShiftX"))
                shiftx = Generic.Util.CString.ToDouble((string)ccAttrib.Item("ShiftX"));
            if (ccAttrib.Exists("ShiftY"))
                shifty = Generic.Util.CString.ToDouble((string)ccAttrib.Item("ShiftY"));
        }



        public void Draw(Graphics g, CObject objParent, int device, double refX, double refY)
        {
            // Position is supplied on each draw, so the same cell can be drawn at different rows
            // or pages; the sub-object and the local copies are both updated first.
            m_cellobj.X = refX;
            m_cellobj.Y = refY;
            x = (float)refX;
            y = (float)refY;

            m_clsDrawText.DrawTextWithoutBorder(g, m_cellobj, device, shiftx, shifty);

            // The border pen comes from the parent row and defaults to black.
            Pen pen = CDrawProperty.GetObjPropertyPen(objParent, Color.Black, 0.0, 0);

            // A BorderOn parent switches on every side of this cell, and the flags stay set for
            // later draws.
            if (CDrawProperty.GetObjPropertyBoolean(objParent, "BorderOn", false))
            {
                bl = 1;
                br = 1;
                bt = 1;
                bb = 1;
            }

            // Each side is a line along one cell edge; for example the right side runs at x + w
            // from y to y + h.
            if (bl == 1)
                g.DrawLine(pen, x, y, x, y + h);
            if (br == 1)
                g.DrawLine(pen, x + w, y, x + w, y + h);
            if (bt == 1)
                g.DrawLine(pen, x, y, x + w, y);
            if (bb == 1)
                g.DrawLine(pen, x, y + h, x + w, y + h);

        }
    }
}
