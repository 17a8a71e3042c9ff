/*
 * Static helpers over System.Drawing.Bitmap for creating, cutting, copying, loading, saving and
 * drawing images. Every method that returns a new Bitmap hands it to the caller, who must dispose
 * it. Several methods return null instead of throwing: CreateBlankBitmap on any failure, CutBitmap
 * for a zero size, and LoadBitmapFromStream for a null stream or unreadable data. The transparency
 * methods change the bitmap they are given.
 */
using System;
using System.Drawing;		// Bitmap
using System.Drawing.Imaging;		// Bitmap

namespace Generic.Util
{
    class CBitmap
    {
        internal static Bitmap CreateBlankBitmap(int w, int h, Color clr)
        {
            try
            {
                // Any failure, such as a zero size, gives null.
                Bitmap bitmap = new Bitmap(w, h);
                Graphics graph = Graphics.FromImage(bitmap);
                SolidBrush sb = new SolidBrush(clr);
                // The whole image is filled, so no pixel keeps the transparent black that a new
                // Bitmap starts with.
                graph.FillRectangle(sb, 0, 0, bitmap.Width, bitmap.Height);
                sb.Dispose();
                graph.Dispose();
                return bitmap;
            }
            catch
            {
                return null;
            }

        }

        internal static Graphics GetGraphics(Bitmap bitmap)
        {
            if (bitmap == null)
            {
                return null;
            }

            // The caller owns the returned Graphics and must dispose it.
            return Graphics.FromImage(bitmap);
        }

        internal static void DrawBitmap(Graphics g, Bitmap bitmap, int x, int y)
        {
            g.DrawImage(bitmap, x, y);
        }

        // No dialog, just return the copied bitmap

        internal static Bitmap CopyBitmap(Bitmap bitmap)
        {
            // Here caller must clean them all up when finished.
            return new Bitmap(bitmap);
        }

        internal static Bitmap CutBitmap(Bitmap bitmap, int x, int y, int w, int h)
        {
            if (w == 0 || h == 0)
            {
                // A zero width or height returns null before any bitmap is made.
                return null;
            }
            Bitmap bitmapDest = new Bitmap(w, h);
            if (bitmap == null)
            {
                // With no source, the result is a blank bitmap w by h.
                return bitmapDest;
            }
            Graphics g = Graphics.FromImage(bitmapDest);
            Rectangle dest = new Rectangle(0, 0, w, h);
            // Copies the source area that starts at (x, y) and is w by h pixels to the top-left
            // corner of the new bitmap, at the same size.
            g.DrawImage(bitmap, dest, x, y, w, h, GraphicsUnit.Pixel);
            g.Dispose();
            return bitmapDest;
        }


        internal static Bitmap ResizeBitmap(Bitmap bitmap, int w, int h)
        {
            // Here caller must clean them all up when finished.
            return new Bitmap(bitmap, w, h);
        }

        internal static Bitmap LoadBitmap(string filename)
        {
            // Unlike LoadBitmapFromStream, this throws for a missing or unreadable file.
            return new Bitmap(filename);
        }

        internal static Bitmap LoadBitmapFromStream(System.IO.Stream stream)
        {
            if (stream == null)
            {
                return null;
            }
            try
            {
                return new Bitmap(stream);
            }
            catch (Exception exception)
            {
                String msg = exception.Message;
                return null;
            }
        }


        internal static void SaveBitmap(Bitmap bitmap, string filename, ImageFormat format)
        {
            bitmap.Save(filename, format);
        }

        internal static void SaveBmp(Bitmap bitmap, string filename)
        {
            bitmap.Save(filename, ImageFormat.Bmp);
        }

        internal static void SaveJpg(Bitmap bitmap, string filename)
        {
            bitmap.Save(filename, ImageFormat.Jpeg);
        }

        internal static Color GetPixel(Bitmap bitmap, int x, int y)
        {
            if (bitmap == null)
            {
                return Color.White;
            }
            // Coordinates outside the bitmap throw ArgumentOutOfRangeException.
            return bitmap.GetPixel(x, y);
        }

        /// <summary>
        /// MakeTransparent changes the caller's bitmap itself, so it stays transparent after
        /// drawing.
        /// </summary>
        internal static void DrawTransparentBitmap(Graphics g, Bitmap bitmap, int x, int y, System.Drawing.Color transparentColor)
        {
            // transparent color is defined
            bitmap.MakeTransparent(transparentColor);
            DrawBitmap(g, bitmap, x, y);
        }

        // transparency = color of upper left corner

        internal static void DrawTransparentBitmap(Graphics g, Bitmap bitmap, int x, int y)
        {
            // Every pixel that matches the top-left pixel's color becomes transparent, including
            // matching pixels inside the image.
            Color clr = bitmap.GetPixel(0, 0);
            bitmap.MakeTransparent(clr);
            DrawBitmap(g, bitmap, x, y);
        }

        internal static Bitmap MakeTransparentBitmap(Bitmap bitmap, Color transparentColor)
        {
            bitmap.MakeTransparent(transparentColor);
            // The same instance is returned, not a copy.
            return bitmap;
        }
    }
}
