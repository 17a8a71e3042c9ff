/*
 * Reads drawing settings stored as strings on a CObject and turns them into typed values and GDI+
 * objects. The scalar getters write the default back as a string when a key is missing, so the
 * first read records the default on the object. Colors, pens and brushes also use a second,
 * in-memory property store as a cache: the Get methods return the cached object if it is there,
 * and the Update methods rebuild it from the string properties and replace the cache. A pen or
 * brush built earlier stays cached after its string properties change until the matching Update
 * method runs. Colors are stored as strings in the RGB(r,g,b) form that ColorToString writes.
 */
using System;
using System.Drawing;
using Generic.Util;
using SelvaNex.AceView;

namespace GalneVia.Draw
{
    /// <summary>
    /// Drawing methods share between CDraw and CFormFlat
    /// </summary>
    class CDrawProperty
    {
        public static int GetObjPropertyInt(CObject obj, string key, int defaultVal)
        {
            // A missing key is stored as defaultVal.ToString() so later reads see it; an existing
            // value is parsed by CConv with defaultVal as the fallback.
            if (!obj.PropertyExists(key))
            {
                obj.SetProperty(key, defaultVal.ToString());
                return defaultVal;
            }
            return CConv.StringToInteger((string)(obj.GetProperty(key)), defaultVal);
        }

        public static float GetObjPropertyFloat(CObject obj, string key, float defaultVal)
        {
            if (!obj.PropertyExists(key))
            {
                obj.SetProperty(key, defaultVal.ToString());
                return defaultVal;
            }
            return CConv.StringToFloat((string)(obj.GetProperty(key)), defaultVal);
        }

        public static double GetObjPropertyDouble(CObject obj, string key, double defaultVal)
        {
            if (!obj.PropertyExists(key))
            {
                obj.SetProperty(key, defaultVal.ToString());
                return defaultVal;
            }
            return CConv.StringToDouble((string)(obj.GetProperty(key)), defaultVal);
        }

        public static bool GetObjPropertyBoolean(CObject obj, string key, bool defaultVal)
        {
            if (!obj.PropertyExists(key))
            {
                // The default is stored as "True" or "False", the text that bool.ToString gives.
                obj.SetProperty(key, defaultVal.ToString());
                return defaultVal;
            }
            return CConv.StringToBoolean((string)(obj.GetProperty(key)), defaultVal);
        }

        public static string GetObjPropertyString(CObject obj, string key, string defaultVal)
        {
            if (!obj.PropertyExists(key))
            {
                obj.SetProperty(key, defaultVal);
                return defaultVal;
            }
            // An existing value is cast to string, so a value of another type under this key
            // throws InvalidCastException.
            return (string)(obj.GetProperty(key));
        }

        public static Color GetObjPropertyColor(CObject obj, string key, Color defaultVal)
        {
            if (obj.MemPropertyExists(key))
            {
                return (Color)obj.GetMemProperty(key);
            }
            return UpdateObjPropertyColor(obj, key, defaultVal);
        }

        // Update CObject.PenColor property into memory

        public static Color UpdateObjPropertyColor(CObject obj, string key, Color defaultVal)
        {
            if (!obj.PropertyExists(key))
            {
                // The string form drops alpha, while the cached copy keeps defaultVal as given.
                obj.SetProperty(key, CDrawProperty.ColorToString(defaultVal));
                obj.SetMemProperty(key, defaultVal);
                return defaultVal;
            }
            int[] color = CDrawProperty.StringToColor((string)(obj.GetProperty(key)));
            // Color.FromArgb with three arguments makes the color opaque, so a color read back
            // from its string always has alpha 255; a component outside 0 to 255 makes it throw
            // ArgumentException.
            Color gcolor = Color.FromArgb(color[0], color[1], color[2]);
            obj.SetMemProperty(key, gcolor);
            return gcolor;
        }

        public static Pen GetObjPropertyPen(CObject obj, Color docPenColor, double docPenWidth, int docPenStyle)
        {
            string key = "Pen";
            if (obj.MemPropertyExists(key))
            {
                return (Pen)obj.GetMemProperty(key);
            }
            return UpdateObjPropertyPen(obj, docPenColor, docPenWidth, docPenStyle);
        }

        // Color must be set in property

        public static Pen UpdateObjPropertyPen(CObject obj, Color docPenColor, double docPenWidth, int docPenStyle)
        {
            string key = "Pen";

            // Get color updated in memory ; set key and memory property to default if not exists

            Color color = UpdateObjPropertyColor(obj, "PenColor", docPenColor);

            double penWidth = CDrawProperty.GetObjPropertyDouble(obj, "PenWidth", docPenWidth);
            int penStyle = CDrawProperty.GetObjPropertyInt(obj, "PenStyle", docPenStyle);			// System.Drawing.Drawing2D.DashStyle enumerator

            Pen pen = new Pen(color, (float)penWidth);
            // The integer is cast directly to DashStyle, where 0 is Solid, 1 Dash and 2 Dot.
            pen.DashStyle = (System.Drawing.Drawing2D.DashStyle) penStyle;

            // Each call creates a new Pen and replaces whatever "Pen" held.
            obj.SetMemProperty(key, pen);
            return pen;
        }

        public static Brush GetObjPropertyBrush(CObject obj, Color docFillColor)
        {
            string key = "Brush";
            if (obj.MemPropertyExists(key))
            {
                return (Brush)obj.GetMemProperty(key);
            }
            return UpdateObjPropertyBrush(obj, docFillColor);
        }


        // Color must be set in property

        public static Brush UpdateObjPropertyBrush(CObject obj, Color docFillColor)
        {
            string key = "Brush";
            // Only FillColor feeds the brush; the result is a SolidBrush cached under "Brush".
            Color color = UpdateObjPropertyColor(obj, "FillColor", docFillColor);

            SolidBrush brush = new SolidBrush(color);

            obj.SetMemProperty(key, brush);
            return brush;
        }




        // Formats color as an RGB() object for literal property
        // The format is RGB(x,y,z)
        public static string ColorToString(Color color)
        {
            // Alpha is not written, so a half-transparent red becomes "RGB(255,0,0)".
            return "RGB(" + color.R + "," + color.G + "," + color.B + ")";
        }
        // Converts a rgb(r,g,b) string to color object
        public static Color RGBStringToColor(string rgb)
        {
            int[] rgbAry = StringToColor(rgb);
            return Color.FromArgb(rgbAry[0], rgbAry[1], rgbAry[2]);
        }

        public static int[] StringToColor(string rgb)
        {
            string[] strAry = null;
            int r = 0;
            int g = 0;
            int b = 0;
            string pszSrc = rgb;
            try
            {
                // Each pass takes element 0 as one component and puts "(" back in front of element
                // 1, so the next pass can use the same opening delimiter; the last pass ends at
                // ")".
                strAry = CString.ParseString(pszSrc, "(", ",");
                r = CConv.StringToInteger(strAry[0], 0);
                pszSrc = "(" + strAry[1];
                strAry = CString.ParseString(pszSrc, "(", ",");
                g = CConv.StringToInteger(strAry[0], 0);
                pszSrc = "(" + strAry[1];
                strAry = CString.ParseString(pszSrc, "(", ")");
                b = CConv.StringToInteger(strAry[0], 0);
            }
            catch (Exception e) { String msg = e.Message; }

            int[] rgbValues = new int[3];
            rgbValues[0] = r;
            rgbValues[1] = g;
            rgbValues[2] = b;
            return rgbValues;
        }


    }
}
