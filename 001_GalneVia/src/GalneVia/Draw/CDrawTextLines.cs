/*
 * Draws a range of an object's pre-wrapped lines, one below another, with the object's font, text
 * colour and alignment. The lines come from the "SubTextLineList" memory property set by
 * CDrawText.UpdateObject, and the font from the "Font" memory property. Both CDrawText and
 * CDrawTextMultiPage call DrawLines: the first draws every line, the second draws the slice of
 * lines that falls on one page. The pageAdv struct records one such slice.
 */
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Collections.Specialized;

using SelvaNex.AceView;
using System.Windows.Forms;

namespace GalneVia.Draw
{
	/// <summary>
	/// Summary description for CDrawTextLines.
	/// </summary>
	internal class CDrawTextLines
	{
		public CDrawTextLines()
		{
		}

		/// <summary>
		/// Draws lines startLineIndex to endLineIndex inclusive. A negative end means the last
		/// line, so an empty list draws nothing. The x and y arguments are the top-left of the text
		/// area, and xshift and yshift are added to them.
		/// </summary>
		public static void DrawLines(Graphics g, Document document, CObject obj, int startLineIndex, int endLineIndex, double x, double y, double w, double xshift, double yshift)
		{
			Font font;
			font = (Font)obj.GetMemProperty("Font");
			if (font == null) return;

			// Adjust height
			double ml, mr;
			ml = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginLeft", document.OP.ObjectMarginLeft);
			mr = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginRight", document.OP.ObjectMarginRight);

			Color drawLineColor;
			Brush drawBrush;
			StringFormat format;
			StringCollection lineList;
			int align;
			double textH;

			drawLineColor = CDrawProperty.GetObjPropertyColor(obj, "TextColor", Color.Black);
			drawBrush = new SolidBrush(drawLineColor);
			format = new StringFormat();
			lineList = (StringCollection)obj.GetMemProperty("SubTextLineList");
			align = CDrawProperty.GetObjPropertyInt(obj, "Align", document.OP.Align);
			CStringCalc.CalcStringSize("World Wide Web", font, out textH);
			double linespace;
			linespace = CDrawProperty.GetObjPropertyDouble(obj, "LineSpace", document.LineSpace);

			// Shift down/up if less/more than one line space
			// Shift only when not page scrolling
			double yShift;
			yShift = 0;
			if (!CDrawProperty.GetObjPropertyBoolean(obj, "PageAdvance", document.OP.PageAdvance))
			{
				// Centres the extra leading in the first line's slot. For example, LineSpace 1.5
				// and textH 20 push the text down by 5.
				if (lineList.Count > 0 && linespace > 1)
				{
					yShift = (linespace - 1) * textH / 2;
				}
			}

			if (endLineIndex < 0) endLineIndex = lineList.Count - 1;

			x = (float)(x + xshift);
			// y should to be incremented only after the first line is drawn
			float currentY = (float)(y + yShift + yshift);

			string lineString;
			for (int lineIndex = startLineIndex; lineIndex <= endLineIndex; lineIndex++)
			{
				lineString = lineList[lineIndex];

				// The first line stays at the start y, and each later line moves down by LineSpace
				// times the sample text height.
				if (lineIndex > startLineIndex)
				{
					currentY += (float)(linespace * textH);
				}

				switch (align)
				{
					case Document.ALIGN_LEFT:
					// Alignment value 3 is drawn the same as left.
					case 3:
						format.Alignment = StringAlignment.Near;
						g.DrawString(lineString, font, drawBrush, (float)(x + ml), currentY, format);
						break;
					case Document.ALIGN_CENTER:
						format.Alignment = StringAlignment.Center;
						//  draw in the middle, so shift left in half
						g.DrawString(lineString, font, drawBrush, (float)(x + w / 2), currentY, format);
						break;
					case Document.ALIGN_RIGHT:
						format.Alignment = StringAlignment.Far;
						//  draw right aligned
						g.DrawString(lineString, font, drawBrush, (float)(x + w - mr), currentY, format);
						break;
				}
			}
			drawBrush.Dispose();
			format.Dispose();
		}

		/// <summary>
		/// One page's share of an object's lines: a start y on that page and an inclusive range of
		/// line indexes. height is not set by the code shown.
		/// </summary>
		public struct pageAdv
		{
			public double startY;
			public double height;
			public int startIndex;
			public int endIndex;
			public CObject obj;
		}
	}
}
