/*
 * Draws pages and objects for the screen or for printing. RenderPage raises the page-begin event
 * and walks the page's objects in list order. Each object can be cancelled by a DrawObjectBegin
 * handler; the rest go to RenderObject, which picks a drawing by the object's type. The type's
 * shape is drawn here with GDI+, or the work is handed to one of the helpers built in the
 * constructor. Text and tables that run across pages are drawn last, then the page-end event
 * fires. m_device is 1 only while RenderPage draws for printing, and is passed down to the
 * helpers.
 */
using System;
using System.Drawing;
using SelvaNex.AceView;
using GalneVia.Doc;

namespace GalneVia.Draw
{
    /// <summary>
    /// Draws objects and pages in page units, through the draw helpers it holds. The caller sets
    /// the Graphics transform.
    /// </summary>
    internal class CDraw
    {
        private Document m_document;
        private CDoc m_clsDoc;
        private CCad m_clsCad;
        private CDrawText m_clsDrawText;
        private CDrawTable m_clsDrawTable;
        private CDrawTableRow m_clsDrawTableRow;
        private CDrawString m_clsDrawString;
        private CImage m_clsImage;
        private CDrawPageProp m_clsDrawPageProp;
        // 0 on screen, 1 while a page is drawn for printing.
        private int m_device = 0;

        public CDraw(Document document, CDoc clsDoc)
        {
            m_document = document;
            m_clsDoc = clsDoc;
            m_clsCad = new CCad(document);
            m_clsDrawText = new CDrawText(document);
            // Table rows draw their cells through the same text helper.
            m_clsDrawTableRow = new CDrawTableRow(document, m_clsDrawText);
            // Built after the row helper because it receives it, so these constructions must stay
            // in this order.
            m_clsDrawTable = new CDrawTable(document, m_clsDrawTableRow);
            m_clsDrawString = new CDrawString(document);
            m_clsImage = new CImage(document);
            m_clsDrawPageProp = new CDrawPageProp(document);
        }

        /// <summary>
        /// These expose the same helper instances the renderer uses, so other code shares their
        /// state instead of building its own.
        /// </summary>
        public CCad clsCad { get { return m_clsCad; } }
        public CDrawText clsDrawText { get { return m_clsDrawText; } }
        public CDrawTable clsDrawTable { get { return m_clsDrawTable; } }
        public CDrawTableRow clsDrawTableRow { get { return m_clsDrawTableRow; } }
        public CDrawString clsDrawString { get { return m_clsDrawString; } }
        public CImage clsImage { get { return m_clsImage; } }
        public CDrawPageProp clsDrawPageProp { get { return m_clsDrawPageProp; } }

        /// <summary>
        /// Draws a stored page for printing; the current page is drawn from the buffer page, which
        /// holds its latest edits.
        /// </summary>
        public void RenderPrintPage(Graphics g, int pageIndex)
        {
            CPage page = (pageIndex == m_document.PageIndex) ? m_clsDoc.BufferPage : m_clsDoc.GetPage(pageIndex);
            // A page that cannot be found draws nothing, and no page events fire.
            if (page == null) return;
            RenderPage(g, page, pageIndex, true);
        }

        /// <summary>
        /// Objects are drawn in list order, each unless a DrawObjectBegin handler cancels it; then
        /// the parts of page-advance text and tables that fall on pageIndex.
        /// </summary>
        public void RenderPage(Graphics g, CPage page, int pageIndex, bool print)
        {
            // Reset to 0 at the end, so later RenderObject calls made outside a page draw as
            // screen output.
            m_device = print ? 1 : 0;
            m_clsDoc.clsMessage.FireDrawPageBegin(g, pageIndex, print);
            int n = page.GetObjectCount();
            for (int i = 0; i < n; i++)
            {
                // Objects are looked up by the name at position i; a name with no object behind it
                // is skipped.
                CObject obj = page.GetObject(page.GetObjectName(i));
                if (obj == null) continue;
                // A true result from the handler skips this object. The index passed is the
                // object's position in the list.
                if (m_clsDoc.clsMessage.FireDrawObjectBegin(g, i, obj, print)) continue;
                RenderObject(g, obj);
            }
            // These run after every single object, so the parts that fall on this page lie on top
            // of them. Only the table helper is given the device.
            m_clsDrawText.DrawMultiPageObject(g, pageIndex);
            m_clsDrawTable.DrawMultiPageObject(g, pageIndex, m_device);
            m_clsDoc.clsMessage.FireDrawPageEnd(g, pageIndex, print);
            m_device = 0;
        }

        public void RenderObject(Graphics g, CObject obj)
        {
            // Width and height may be negative. Document.DrawLine(10, 20, 40, 5) stores w = 30 and
            // h = -15, which draws (10,20)-(40,5).
            float x = (float)obj.X;
            float y = (float)obj.Y;
            float w = (float)obj.W;
            float h = (float)obj.H;
            switch (obj.Type)
            {
                case CObject.LINE:
                    g.DrawLine(GetPen(obj), x, y, x + w, y + h);
                    break;
                // A horizontal line ignores h, and a vertical line ignores w.
                case CObject.HORZLINE:
                    g.DrawLine(GetPen(obj), x, y, x + w, y);
                    break;
                case CObject.VERTLINE:
                    g.DrawLine(GetPen(obj), x, y, x, y + h);
                    break;
                case CObject.RECTANGLE:
                    // The fill comes first so the outline is stroked over it. FillOn and PenOn
                    // each fall back to the document's setting.
                    if (FillOn(obj)) g.FillRectangle(GetBrush(obj), x, y, w, h);
                    if (PenOn(obj)) g.DrawRectangle(GetPen(obj), x, y, w, h);
                    break;
                case CObject.ELLIPSE:
                    if (FillOn(obj)) g.FillEllipse(GetBrush(obj), x, y, w, h);
                    if (PenOn(obj)) g.DrawEllipse(GetPen(obj), x, y, w, h);
                    break;
                case CObject.PIE:
                    // The angles are the object's StartAngle and SweepAngle properties, 0 when
                    // absent. GDI+ reads them in degrees, clockwise from the x axis.
                    if (FillOn(obj)) g.FillPie(GetBrush(obj), x, y, w, h, StartAngle(obj), SweepAngle(obj));
                    if (PenOn(obj)) g.DrawPie(GetPen(obj), x, y, w, h, StartAngle(obj), SweepAngle(obj));
                    break;
                case CObject.ARC:
                    g.DrawArc(GetPen(obj), x, y, w, h, StartAngle(obj), SweepAngle(obj));
                    break;
                case CObject.POLYGON:
                // Polygons and polylines share one routine in the CAD helper.
                case CObject.POLYLINE:
                    m_clsCad.DrawPolygon(g, obj, m_device);
                    break;
                case CObject.LINES:
                    m_clsCad.DrawLines(g, obj, m_device);
                    break;
                case CObject.ARROW:
                    // The arrow helper computes and caches its shaft and head points on the object
                    // the first time it is drawn.
                    m_clsCad.clsArrow.DrawArrow(g, obj, m_device);
                    break;
                case CObject.POLYOBJECT:
                    m_clsCad.DrawPolyObject(g, obj, m_device);
                    break;
                case CObject.GRID:
                    DrawGrid(g, obj);
                    break;
                case CObject.IMAGE:
                    m_clsImage.DrawImage(g, obj, m_device);
                    break;
                case CObject.STRING:
                    m_clsDrawString.DrawString(g, obj, m_device);
                    break;
                case CObject.TEXT:
                    m_clsDrawText.DrawText(g, obj, m_device);
                    break;
                case CObject.TABLEROW:
                    m_clsDrawTableRow.DrawTableRow(g, obj, m_device);
                    break;
                case CObject.TABLE:
                    m_clsDrawTable.DrawTable(g, obj, m_device);
                    // A type not listed here draws nothing.
                    break;
            }
        }

        /// <summary>
        /// The box split into HorzCells columns and VertCells rows, outline included.
        /// </summary>
        private void DrawGrid(Graphics g, CObject obj)
        {
            Pen pen = GetPen(obj);
            // Each cell count defaults to 1, which draws only the outline.
            int nx = CDrawProperty.GetObjPropertyInt(obj, "HorzCells", 1);
            int ny = CDrawProperty.GetObjPropertyInt(obj, "VertCells", 1);
            // Runs to nx inclusive, giving nx + 1 lines with both edges included. For example, X =
            // 0, W = 300 and nx = 3 put lines at 0, 100, 200 and 300.
            for (int i = 0; i <= nx; i++)
            {
                float gx = (float)(obj.X + i * obj.W / nx);
                g.DrawLine(pen, gx, (float)obj.Y, gx, (float)(obj.Y + obj.H));
            }
            for (int j = 0; j <= ny; j++)
            {
                float gy = (float)(obj.Y + j * obj.H / ny);
                g.DrawLine(pen, (float)obj.X, gy, (float)(obj.X + obj.W), gy);
            }
        }

        private Pen GetPen(CObject obj)
        {
            // The object's own pen properties are used, with the document's pen colour, width and
            // style as fallbacks.
            return CDrawProperty.GetObjPropertyPen(obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle);
        }

        private Brush GetBrush(CObject obj)
        {
            // The object's fill properties are used, with the document's FillColor as the
            // fallback.
            return CDrawProperty.GetObjPropertyBrush(obj, m_document.FillColor);
        }

        private bool FillOn(CObject obj)
        {
            return CDrawProperty.GetObjPropertyBoolean(obj, "FillOn", m_document.FillOn);
        }

        private bool PenOn(CObject obj)
        {
            return CDrawProperty.GetObjPropertyBoolean(obj, "PenOn", m_document.PenOn);
        }

        private float StartAngle(CObject obj)
        {
            return (float)CDrawProperty.GetObjPropertyDouble(obj, "StartAngle", 0.0);
        }

        private float SweepAngle(CObject obj)
        {
            return (float)CDrawProperty.GetObjPropertyDouble(obj, "SweepAngle", 0.0);
        }
    }
}
