using System;
using System.Drawing;
using SelvaNex.AceView;

namespace GalneVia.Draw
{
    /// <summary>
    /// Draws an arrow object: a shaft from (X, Y) to the base of a triangular head whose tip is at
    /// (X + W, Y + H). The points are cached on the object as mem properties.
    /// </summary>
    internal class CArrow
    {
        private Document m_document;

        public CArrow(Document document)
        {
            m_document = document;
        }

        /// <summary>
        /// The head is a tenth of an inch (Unit / 10) long, or the whole arrow when that is
        /// shorter, and as wide as half its length on each side. For example, with Unit 100 an
        /// arrow from (0,0) to (100,0) gets the shaft (0,0)-(90,0) and the head (100,0), (90,5),
        /// (90,-5).
        /// </summary>
        public void UpdateObjPropertyArrowPointArrays(CObject obj)
        {
            double x1 = obj.X;
            double y1 = obj.Y;
            double x2 = obj.X + obj.W;
            double y2 = obj.Y + obj.H;
            double len = Math.Sqrt(obj.W * obj.W + obj.H * obj.H);
            double headLen = Math.Min(len, m_document.Unit / 10.0);
            // Unit vector from the tail to the tip; a zero-length arrow has none.
            double ux = (len > 0.0) ? obj.W / len : 0.0;
            double uy = (len > 0.0) ? obj.H / len : 0.0;
            double bx = x2 - ux * headLen;
            double by = y2 - uy * headLen;
            double hw = headLen / 2.0;

            PointF[] line = { new PointF((float)x1, (float)y1), new PointF((float)bx, (float)by) };
            PointF[] head = {
                new PointF((float)x2, (float)y2),
                new PointF((float)(bx - uy * hw), (float)(by + ux * hw)),
                new PointF((float)(bx + uy * hw), (float)(by - ux * hw))
            };
            obj.SetMemProperty("ArrowLinePointArray", line);
            obj.SetMemProperty("ArrowHeadPointArray", head);
        }

        /// <summary>
        /// The shaft is drawn with the object's pen; the head is filled when FillOn and outlined
        /// when PenOn, as polygons are.
        /// </summary>
        public void DrawArrow(Graphics g, CObject obj, int device)
        {
            if (!obj.MemPropertyExists("ArrowHeadPointArray"))
                UpdateObjPropertyArrowPointArrays(obj);
            PointF[] line = (PointF[])obj.GetMemProperty("ArrowLinePointArray");
            PointF[] head = (PointF[])obj.GetMemProperty("ArrowHeadPointArray");

            Pen pen = CDrawProperty.GetObjPropertyPen(obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle);
            g.DrawLine(pen, line[0], line[1]);
            CCadUtil.DrawPolygonPointArray(g, m_document, obj, head);
        }
    }
}
