/*
 * Draws line, polygon and poly objects from a CObject's point data. Parsed point arrays are cached
 * on the object as memory properties ("PointArray", "PolygonPointArray"), so later draws skip
 * parsing. A poly object is first expanded by UpdateSubObjectsForPolyObject into POLYGON or
 * POLYLINE sub-objects, stored under "namObject"/"secSubObject" of its omAttrib. DrawPolyObject
 * then draws each of those through DrawPolygon. GetPolygonDoubleArray uses TransformType to decide
 * how raw coordinates map into the object's frame: 0 fits them to x, y, w, h; 1 places them at x,
 * y with zero size; 2 applies stored scale, reference, offset and rotation values.
 */
using System;
using System.Drawing;
using SelvaNex.AceView;
using GalneVia.OM;


namespace GalneVia.Draw
{
    internal class CCad
    {
        private Document m_document;
        /// <summary>
        /// Arrow helper built from the same document in the constructor and exposed read-only
        /// through clsArrow.
        /// </summary>
        private CArrow m_clsArrow;

        public CCad(Document document)
        {
            m_document = document;
            m_clsArrow = new CArrow(m_document);
        }

        public CArrow clsArrow
        {
            get { return m_clsArrow; }
        }


        public void DrawLines(Graphics g, CObject obj, int device)
        {
            PointF[] p = GetObjectPointArray(obj);
            // A null array means Data could not be parsed, and nothing is drawn.
            if (p == null) return;

            Pen pen = CDrawProperty.GetObjPropertyPen(obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle);

            g.DrawLines(pen, p);
        }

        public void DrawPolygon(Graphics g, CObject obj, int device)
        {
            // The array may be null; DrawPolygonPointArray returns without drawing in that case.
            PointF[] p = GetObjPropertyPolygonPointArray(obj);
            CCadUtil.DrawPolygonPointArray(g, m_document, obj, p);
        }

        public void DrawPolyObject(Graphics g, CObject obj, int device)
        {
            CObjectMaster om = obj.omAttrib;
            // Sub-objects are the ones UpdateSubObjectsForPolyObject adds under this keyword pair;
            // with none registered the loop draws nothing.
            int n = om.GetKeywordCount("namObject", "secSubObject");
            for (int i = 0; i < n; i++)
            {
                CObject subobj = (CObject)om.GetKeywordValue("namObject", "secSubObject", i);
                DrawPolygon(g, subobj, device);
            }
        }
        
        /// <summary>
        /// Splits Data on '|' into one sub-object per part, and Format on '|' into per-part
        /// attribute overrides. It returns without adding anything if either split yields no parts.
        /// </summary>
        public void UpdateSubObjectsForPolyObject(CObject obj)
        {

            string attrib = obj.Attrib;
            string data = obj.Data;
            string format = obj.Format;
            double x = obj.X;
            double y = obj.Y;
            double w = obj.W;
            double h = obj.H;
            string[] subObjectDataArray = GalneVia.Util.CStringUtil.StringToStringArray(data, "|");

            if (subObjectDataArray.Length == 0) return;

            string[] subObjectAttribArray = GalneVia.Util.CStringUtil.StringToStringArray(format, "|");

            if (subObjectAttribArray.Length == 0) return;

            string subObjectAttrib = attrib;
            // Scale and anchor keys are added only on this branch; objects with a non-zero
            // TransformType pass their attributes to the sub-objects unchanged.
            if (Doc.DocUtil.GetAttribInt2(attrib, "TransformType", 0) == 0)  //If object is transformed or not
            //if the object is not transformed - existing loaded objects might
            //be transformed and may have "TranformType=2"
            {
                subObjectAttrib = GalneVia.Util.CStringUtil.MergeAttrib(subObjectAttrib, "TransformType=" + 2);

                double[] rect = GalneVia.Util.CStringUtil.GetPolyObjectBoundingRect(data, "|", ",");
                if (rect == null) return;
                double polyObjectW = rect[2] - rect[0];
                double polyObjectH = rect[3] - rect[1];
                // A zero extent would make the scale divide by zero, so it is replaced by 1.
                if (polyObjectW == 0.0) polyObjectW = 1.0;
                if (polyObjectH == 0.0) polyObjectH = 1.0;
                // Example: bounding rect (10,20)-(60,120) with w=100 and h=50 gives extents 50 and
                // 100, so scalex=2 and scaley=0.5; with KeepAspectRatio scaley becomes 2.
                double scalex = w / polyObjectW;
                double scaley = h / polyObjectH;
                bool keepAspectRatio = Doc.DocUtil.GetAttribBoolean2(attrib, "KeepAspectRatio", m_document.OP.KeepAspectRatio);
                if (keepAspectRatio) scaley = scalex;
                string newAttrib = "";
                // These keys are read back by the TransformType 2 branch of GetPolygonDoubleArray.
                newAttrib = newAttrib +
                    "ObjectScaleX=" + scalex + ";" +
                    "ObjectScaleY=" + scaley + ";" +
                    "RefX1=" + rect[0] + ";" +
                    "RefY1=" + rect[1] + ";" +
                    "ObjX1=" + x + ";" +
                    "ObjY1=" + y;
                subObjectAttrib = GalneVia.Util.CStringUtil.MergeAttrib(subObjectAttrib, newAttrib);
            }

            int type = CObject.POLYGON;
            int subtype = 0;
            // Parts beyond the Format list reuse the previous part's merged attributes, because
            // subObjectAttrib2 is only overwritten when a matching Format entry exists.
            string subObjectAttrib2 = subObjectAttrib;
            for (int i = 0; i < subObjectDataArray.Length; i++)
            {
                if (i < subObjectAttribArray.Length)
                {
                    subObjectAttrib2 = GalneVia.Util.CStringUtil.MergeAttrib(subObjectAttrib, subObjectAttribArray[i]);
                }
                subtype = Doc.DocUtil.GetAttribInt2(subObjectAttrib2, "SubType", 0);
                // SubType 0 gives a polygon and 1 a polyline; any other value keeps the previous
                // part's type, which is POLYGON for the first part.
                if (subtype == 0)
                {
                    type = CObject.POLYGON;
                }
                else if (subtype == 1)
                {
                    type = CObject.POLYLINE;
                }
                // Names follow the part index: obj_0, obj_1, and so on.
                string name = "obj_" + i;
                CObject sub_obj = new CObject(name, type, x, y, w, h, subObjectDataArray[i], "", subObjectAttrib2);
                OM.CObjectMaster om = obj.omAttrib;
                om.AddKeyword("namObject", "secSubObject", name, sub_obj);
                // Points, pen and brush are computed and cached on each sub-object, so drawing
                // reads them directly.
                UpdateObjPropertyPolygonPointArray(sub_obj);
                CDrawProperty.UpdateObjPropertyPen(sub_obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle);
                CDrawProperty.UpdateObjPropertyBrush(sub_obj, m_document.FillColor);
                
            }
        }

       

        public PointF[] GetObjectPointArray(CObject obj)
        {
            string key = "PointArray";

            if (!obj.MemPropertyExists(key))
                return UpdateObjectPointArray(obj);

            return (PointF[])obj.GetMemProperty(key);
        }

        public PointF[] UpdateObjectPointArray(CObject obj)
        {
            string key = "PointArray";

            string data = obj.Data;
            string delimiter = ",";
            // Points are split on commas when any comma is present, otherwise on spaces.
            if (data.IndexOf(delimiter) < 0)
                delimiter = " ";
            PointF[] p = GalneVia.Util.CStringUtil.StringToPoints(data, delimiter);
            if (p == null) return null;
            // A failed parse returns before caching, so it is retried on the next call.
            obj.SetMemProperty(key, p);
            return p;
        }

        public PointF[] GetObjPropertyPolygonPointArray(CObject obj)
        {
            string key = "PolygonPointArray";
            if (!obj.MemPropertyExists(key))
                return UpdateObjPropertyPolygonPointArray(obj);

            return (PointF[])obj.GetMemProperty(key);
        }

        public PointF[] UpdateObjPropertyPolygonPointArray(CObject obj)
        {
            string key = "PolygonPointArray";

            double[] d = GetPolygonDoubleArray(obj);
            // Null propagates when TransformType is not 0, 1 or 2 or the data cannot be parsed;
            // nothing is cached then.
            if (d == null) return null; 

            PointF[] p = GalneVia.Util.CStringUtil.DoubleArrayToPointArray(d);
            if (p == null) return null;

            obj.SetMemProperty(key, p);
            return p;
        }

        public double[] GetPolygonDoubleArray(CObject obj)
        {
            double[] d = null;
            int transformtype = CDrawProperty.GetObjPropertyInt(obj, "TransformType", 0);
            bool keepAspectRatio = CDrawProperty.GetObjPropertyBoolean(obj, "KeepAspectRatio", m_document.OP.KeepAspectRatio);
            double x = obj.X;
            double y = obj.Y;
            double w = obj.W;
            double h = obj.H;
            string data = obj.Data;
            
            // Type 0 fits the data to the object's x, y, w and h; type 1 passes zero width and
            // height instead.
            if (transformtype == 0)
            {
                d = GalneVia.Util.CStringUtil.Transform(data, x, y, w, h, keepAspectRatio);
            }
            else if (transformtype == 1)
            {
                d = GalneVia.Util.CStringUtil.Transform(data, x, y, 0.0, 0.0, keepAspectRatio);
            }
            else if (transformtype == 2)
            {
                // Type 2 parses the raw coordinates and applies the scale, reference and offset
                // values written by UpdateSubObjectsForPolyObject.
                string delimiter = ",";
                if (data.IndexOf(delimiter) < 0)
                    delimiter = " ";
                d = GalneVia.Util.CStringUtil.StringToDoubleArray(data, delimiter);
                if (d == null) return null;

                double r = CDrawProperty.GetObjPropertyDouble(obj, "Rotation", m_document.OP.Rotation);
                double sx = CDrawProperty.GetObjPropertyDouble(obj, "ObjectScaleX", 1.0);
                double sy = CDrawProperty.GetObjPropertyDouble(obj, "ObjectScaleY", 1.0);
                if (keepAspectRatio) sy = sx;
                double refx1 = CDrawProperty.GetObjPropertyDouble(obj, "RefX1", 0.0);
                double refy1 = CDrawProperty.GetObjPropertyDouble(obj, "RefY1", 0.0);
                double objx1 = CDrawProperty.GetObjPropertyDouble(obj, "ObjX1", 0.0);
                double objy1 = CDrawProperty.GetObjPropertyDouble(obj, "ObjY1", 0.0);
                // The offset is ObjX1 minus the scaled RefX1; for example sx=2, RefX1=10 and
                // ObjX1=100 give refx=20 and dx=80.
                double refx = sx * refx1;
                double refy = sy * refy1;
                double dx = objx1 - refx;
                double dy = objy1 - refy;
                d = GalneVia.Util.CStringUtil.TransformPolygonArrayToArray(d, refx, refy, sx, sy, r, dx, dy, delimiter);
            }

            return d;
        }
    }
}
