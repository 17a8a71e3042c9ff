/*
 * Measures text for layout with one shared Graphics object created on a small off-screen bitmap.
 * Sizing and wrapping code throughout the drawing classes calls CalcStringSize. All their
 * measurements therefore depend on the resolution chosen in SetNewGraphics.
 */
using System;
using System.Drawing;


namespace GalneVia.Draw
{
	/// <summary>
	/// Summary description for CStringCalc.
	/// </summary>
	internal class CStringCalc
	{
		public CStringCalc()
		{
		}

		private static Graphics m_graphicsCalcString = null;

		/// <summary>
		/// Replaces the measuring surface with a unit×unit bitmap at unit dots per inch. For
		/// example, 100 gives a 100×100 bitmap at 100 dpi.
		/// </summary>
		internal static void SetNewGraphics(double unit)
		{
			Bitmap bitmap;
			bitmap = new Bitmap((int)unit, (int)unit);
			bitmap.SetResolution((float)unit, (float)unit);
			m_graphicsCalcString = Graphics.FromImage(bitmap);
		}

		// --------------------------------------
		// Calcualte the String size
		//
		// --------------------------------------
		public static double  CalcStringSize(string text, Font font, out double textH)
		{
	        // Lazily creates the surface at 100 dpi when SetNewGraphics has not been called.
	        if (m_graphicsCalcString == null)
            {
                SetNewGraphics(100);
            }

	        SizeF sz;
	        sz = m_graphicsCalcString.MeasureString(text, font);
	
	        // Returns the measured width, and passes the height back through textH.
	        textH = sz.Height;
	        return (sz.Width);
        }		
	}
}
