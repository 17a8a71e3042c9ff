/*
 * Renders a single-line text object into its box and sizes the box to fit its text.
 * UpdateObjectProperties caches the object's font and colours. UpdateObject then resizes the box
 * from the measured text plus the margins. DrawString fills the box, outlines it, and places the
 * text according to the alignment. Drawing and sizing read the same per-object margins, and each
 * falls back to the document-wide defaults in Document.OP. Both return early when no "Font" memory
 * property has been cached for the object.
 */
using System.Drawing;
using SelvaNex.AceView;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace GalneVia.Draw
{
	/// <summary>
	/// Summary description for CDrawString.
	/// </summary>
	internal class CDrawString
	{
		/// <summary>
		/// Source of the fallback values (fill, pen, margins, alignment) used when an object lacks
		/// its own property.
		/// </summary>
		private Document m_document;

		public  CDrawString(Document document)
		{
			m_document = document;
		}

		/// <summary>
		/// The font must already be cached under "Font", normally by UpdateObjectProperties, or
		/// nothing is drawn. The device argument is not read here.
		/// </summary>
		public void DrawString(Graphics g, CObject obj, int device)
		{
			Font	font;
			font = (Font)obj.GetMemProperty("Font");
			if (font == null) return;

			float	x, y, w, h;
			x = (float)obj.X;
			y = (float)obj.Y;
			w = (float)obj.W;
			h = (float)obj.H;

			string ls;
			ls = obj.Data;

			double rotation;
			// Any non-zero angle switches to rotated drawing, with the object's top-left corner as
			// the pivot.
			rotation = CDrawProperty.GetObjPropertyDouble(obj, "Rotation", 0);
			bool rotationOn;
			rotationOn = (rotation != 0d);

			GraphicsState saveState;
			// Saving the state lets the final Restore undo the rotation transforms applied below.
			saveState = g.Save();

			// An empty string is replaced by one space, so DrawString still gets text to draw.
			if (ls.Length == 0)
			{
				ls = " ";
			}
			
			double linespace;
			// Held at zero, so the text top is simply y plus the top margin.
			linespace = 0f;
			
			double ml, mr, mt, mb;
			// Each margin falls back to the document default when the object has no value of its
			// own.
			ml = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginLeft", m_document.OP.ObjectMarginLeft);
			mr = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginRight", m_document.OP.ObjectMarginRight);
			mt = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginTop", m_document.OP.ObjectMarginTop);
			mb = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginBottom", m_document.OP.ObjectMarginBottom);
			
			// Fill background if filled
			if (CDrawProperty.GetObjPropertyBoolean(obj, "FillOn", m_document.FillOn))
			{
				Color drawLineColor;
				Brush drawBrush;

				drawLineColor = CDrawProperty.GetObjPropertyColor(obj, "FillColor", m_document.FillColor);
				drawBrush = new SolidBrush(drawLineColor);
				g.FillRectangle(drawBrush, x, y, w, h);
				drawBrush.Dispose();
			}

			// draw a border
			if (CDrawProperty.GetObjPropertyBoolean(obj, "BorderOn", m_document.OP.BorderOn))
			{
				Pen drawLinePen;
				
				// The pen comes from the object's pen properties, with the document pen colour,
				// width and style as defaults.
				drawLinePen = CDrawProperty.GetObjPropertyPen(obj,
					m_document.PenColor, 
					m_document.PenWidth, 
					m_document.PenStyle);
				g.DrawRectangle(drawLinePen, x, y, w, h);
			}

			Color drawLineColor2;
			Brush drawBrush2;
			StringFormat format;
			int align;
			drawLineColor2 = CDrawProperty.GetObjPropertyColor(obj, "TextColor", Color.Black);
			drawBrush2 = new SolidBrush(drawLineColor2);
			format = new StringFormat();
			
			float	tx, ty;
			
			ty = (float)(y + mt + linespace);

			double ox = x, oy = y;
			if (rotationOn)
			{
				// After this translate and rotate, the origin sits at the object's corner, so the
				// text coordinates below are relative to it.
				ApplyRotate(g, ox, oy, rotation);

				// In rotated mode the text starts at the rotated origin, and the top margin is not
				// added to ty.
				x = 0;
				ty = 0;
			}

			// An alignment value other than left, center or right draws nothing.
			align = CDrawProperty.GetObjPropertyInt(obj, "Align", m_document.OP.Align);
			switch (align)
			{
				case Document.ALIGN_LEFT:
					format.Alignment = StringAlignment.Near;
					g.DrawString(ls, font, drawBrush2, (float)(x + ml), ty, format);
					break;

				case Document.ALIGN_CENTER:
					// With ml=10, mr=20 and w=100 the anchor is x+45, the midpoint of the span
					// from 10 to 80.
					format.Alignment = StringAlignment.Center;
					// draw in the middle of the box between the side margins
					g.DrawString(ls, font, drawBrush2, (float)(x + (ml + w - mr) / 2), ty, format);
					break;

				case Document.ALIGN_RIGHT:
					format.Alignment = StringAlignment.Far;
					// draw right aligned
					tx = (float)(x + w - mr);
					// Far alignment makes the string end at tx, the right edge minus the right
					// margin.
					g.DrawString(ls, font, drawBrush2, tx, ty, format);
					break;
			}

			if (rotationOn)
			{
				RestoreRotate(g, ox, oy, rotation);
			}


			// Restores the saved state, which removes the rotation whatever RestoreRotate left
			// behind.
			g.Restore(saveState);
			drawBrush2.Dispose();
			format.Dispose();
		}

		private void ApplyRotate(Graphics g, double x, double y, double rotation)
		{
			g.TranslateTransform((float)x, (float)y);
			g.RotateTransform((float)rotation);
		}

		private void RestoreRotate(Graphics g, double x, double y, double rotation)
		{
			g.TranslateTransform(-(float)x, -(float)y);
			g.RotateTransform(-(float)rotation);
		}
	
		/// <summary>
		/// Caches the font in the "Font" memory property that DrawString and UpdateObject need, and
		/// fills in the text and pen colours.
		/// </summary>
		public void UpdateObjectProperties(CObject obj)
		{
			CFontManager.UpdateObjectFont(obj, m_document);
			CDrawProperty.UpdateObjPropertyColor(obj, "TextColor", m_document.TextColor);
			CDrawProperty.UpdateObjPropertyColor(obj, "PenColor", m_document.PenColor);

		}

		/// <summary>
		/// Sizes the box to the measured text. For example, text 80 wide with both side margins at
		/// 5 gives W=90. The bottom margin and top margin are added to the text height.
		/// </summary>
		public void UpdateObject(CObject obj)
		{
			Font font;
			font = (Font)obj.GetMemProperty("Font");
			if (font == null) return;

			// Adjust width
			double mL, mR, mT, mB;
			mL = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginLeft", m_document.OP.ObjectMarginLeft);
			mR = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginRight", m_document.OP.ObjectMarginRight);
			mT = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginTop", m_document.OP.ObjectMarginTop);
			mB = CDrawProperty.GetObjPropertyDouble(obj, "ObjectMarginBottom", m_document.OP.ObjectMarginBottom);

			double w, textH;
			w = CStringCalc.CalcStringSize(obj.Data, font, out textH);
			obj.W = w + mL + mR;
			// Set the height
			double h;
			h = 0;

			// h stays zero, so the height is exactly the measured text height plus the top and
			// bottom margins.
			obj.H = textH + mT + mB + h;
		}
	}
}
