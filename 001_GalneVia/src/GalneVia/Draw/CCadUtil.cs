/*
 * Draws a cached point array for one object. POLYLINE objects get an open line in the object's
 * pen. Every other type gets a polygon that is filled, outlined or both, following FillOn and
 * PenOn, each falling back to the document's setting.
 */
using System;
using System.Drawing;
using SelvaNex.AceView;

namespace GalneVia.Draw
{
	internal class CCadUtil
	{

		public static void DrawPolygonPointArray(Graphics g, Document document, CObject obj, PointF[] p)
		{
            // A null array, as returned for unparsable data, draws nothing.
            if (p == null) return;

            if (obj.Type == CObject.POLYLINE)
            {
                Pen penLine = CDrawProperty.GetObjPropertyPen(obj, document.PenColor, document.PenWidth, document.PenStyle);
                g.DrawLines(penLine, p);
            }
            else
            {
                bool fillOn = CDrawProperty.GetObjPropertyBoolean(obj, "FillOn", document.FillOn);
                bool penOn = CDrawProperty.GetObjPropertyBoolean(obj, "PenOn", document.PenOn);
                // The fill is painted first, so the outline lies on top of it.
                if (fillOn)
                {
                    Brush brush = CDrawProperty.GetObjPropertyBrush(obj, document.FillColor);
                    g.FillPolygon(brush, p);

                }
                if(penOn)
                {
                    Pen pen = CDrawProperty.GetObjPropertyPen(obj, document.PenColor, document.PenWidth, document.PenStyle);
                    g.DrawPolygon(pen, p);

                }
            }
        }
    }
}
