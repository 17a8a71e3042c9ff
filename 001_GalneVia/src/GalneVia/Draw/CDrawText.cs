/*
 * Draws multi-line wrapped text objects. UpdateObject wraps the object's text to the box width
 * between the side margins. It stores the resulting lines under "SubTextLineList" and sets the
 * height from the line count. DrawText fills the box, hands the lines to CDrawTextLines.DrawLines,
 * and draws a border. When an object has PageAdvance on, UpdateObject instead registers its lines
 * with a shared CDrawTextMultiPage, split across pages. Those objects are drawn per page through
 * DrawMultiPageObject rather than by DrawText. UpdateObject must therefore run before either draw
 * path, and Clear empties the page registrations.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Collections.Specialized;

using SelvaNex.AceView;
using System.Windows.Forms;

namespace GalneVia.Draw
{
	/// <summary>
	/// Summary description for CDrawText.
	/// </summary>
	internal class CDrawText
	{
		private Document m_document;
		/// <summary>
		/// Holds the page-split line ranges of every PageAdvance object that this instance has
		/// updated.
		/// </summary>
		private CDrawTextMultiPage m_clsDrawTextMultiPage;

		public  CDrawText(Document document)
		{
			m_document = document;
			m_clsDrawTextMultiPage = new CDrawTextMultiPage();
		}

		public void DrawText(Graphics g, CObject obj, int device)
		{
			// if this object has page advance, then don't draw here because it is already done in DrawMultiPageObject
			if (CDrawProperty.GetObjPropertyBoolean(obj, "PageAdvance", m_document.OP.PageAdvance)) return;

			GraphicsState saveState;

			saveState = g.Save();

			// Offsets of 0 draw the text at the object's own position.
			DrawTextWithoutBorder(g, obj, device, 0, 0);

			// draw a border
			if (CDrawProperty.GetObjPropertyBoolean(obj, "BorderOn", m_document.OP.BorderOn))
			{
				Pen drawBorderPen;

				drawBorderPen = CDrawProperty.GetObjPropertyPen(obj,
					m_document.PenColor,
					m_document.PenWidth,
					m_document.PenStyle);
				g.DrawRectangle(drawBorderPen, (float)obj.X, (float)obj.Y, (float)obj.W, (float)obj.H);
			}

			g.Restore(saveState);
		}

		/// <summary>
		/// Fills the background and draws all lines, 0 through -1 meaning the last, starting below
		/// the top margin. The xshift and yshift offsets move only the text, not the fill.
		/// </summary>
		public void DrawTextWithoutBorder(Graphics g, CObject obj, int device, double xshift, double yshift)
		{
			float x, y, w, h;

			x = (float)obj.X;
			y = (float)obj.Y;
			w = (float)obj.W;
			h = (float)obj.H;

			double mt;
			mt = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginTop", m_document.OP.ObjectMarginTop);

			// Fill background if filled
			if (CDrawProperty.GetObjPropertyBoolean(obj, "FillOn", m_document.FillOn))
			{
				Color drawFillBrushColor;
				Brush drawFillBrush;

				drawFillBrushColor = CDrawProperty.GetObjPropertyColor(obj, "FillColor", m_document.FillColor);
				drawFillBrush = new SolidBrush(drawFillBrushColor);
				g.FillRectangle(drawFillBrush,
					x, y, w, h);
				drawFillBrush.Dispose();
			}

			CDrawTextLines.DrawLines(g, m_document, obj, 0, -1, x, y + mt, w, xshift, yshift);
		}

		/// <summary>
		/// Caches the font and colours that later sizing and drawing read.
		/// </summary>
		public void UpdateObjectProperties(CObject obj)
		{
			CFontManager.UpdateObjectFont(obj, m_document);
			CDrawProperty.UpdateObjPropertyColor(obj, "TextColor", m_document.TextColor);
			CDrawProperty.UpdateObjPropertyColor(obj, "PenColor", m_document.PenColor);
			CDrawProperty.GetObjPropertyDouble(obj, "LineSpace", m_document.LineSpace);

		}

		/// <summary>
		/// Wraps the text and sets the height. For example, with 3 wrapped lines, textH=15 and
		/// LineSpace=1.2, each line takes 18, so H = mt + mb + 54.
		/// </summary>
		public void UpdateObject(CObject obj)
		{
			Font font;
			font = (Font)obj.GetMemProperty("Font");
			if (font == null) return;

			// Adjust height
			double ml, mr, mt, mb;
			ml = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginLeft", m_document.OP.ObjectMarginLeft);
			mr = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginRight", m_document.OP.ObjectMarginRight);
			mt = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginTop", m_document.OP.ObjectMarginTop);
			mb = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginBottom", m_document.OP.ObjectMarginBottom);
			double linespace;
			linespace = CDrawProperty.GetObjPropertyDouble(obj, "LineSpace", m_document.LineSpace);

			StringCollection lineList, linetypeList;
			lineList = new StringCollection();
			linetypeList = new StringCollection();
			// The wrap width excludes the side margins. For example, W=200 with margins of 10 and
			// 10 wraps at 180.
			CTextWrap.WrapText(obj.Data, font, linespace, obj.W - (ml + mr), lineList, linetypeList);

			// Set the height
			double h;
			double textH;
			// The line height comes from measuring a fixed sample string, so it does not vary with
			// each line's content.
			CStringCalc.CalcStringSize("World Wide Web", font, out textH);
			h = 0 + linespace * textH;

			obj.H = mt + mb + lineList.Count * h;
			// DrawLines reads this stored list, so drawing before UpdateObject has no lines to
			// draw.
			obj.SetMemProperty("SubTextLineList", lineList);

			if (CDrawProperty.GetObjPropertyBoolean(obj, "PageAdvance", m_document.OP.PageAdvance))
			{
				// Distributes the lines over pages from the current page index. Repeated calls add
				// further entries until Clear runs.
				m_clsDrawTextMultiPage.UpdatePageAdvance(obj, m_document.PageIndex, m_document.EffectivePageHeight, obj.Y, mt, mb, h, lineList.Count);
			}
		}

		public void DrawMultiPageObject(Graphics g, int pageIndex)
		{
			m_clsDrawTextMultiPage.DrawMultiPageObject(g, pageIndex, m_document);
		}

		public void Clear()
		{
			m_clsDrawTextMultiPage.Clear();
		}
	}
}
