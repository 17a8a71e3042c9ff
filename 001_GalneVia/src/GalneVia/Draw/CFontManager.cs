/*
 * Builds fonts from an object's font properties and caches them, so equal settings reuse one Font
 * instance. Each property falls back to the document default. UpdateObjectFont always rebuilds the
 * object's font and stores it under the object's "Font" memory property, which the drawing classes
 * read. GetObjectFont does this only when nothing is stored yet. GetFont owns the static cache, a
 * CObjectMaster created on first use, with fonts stored as keywords of one entry.
 */
using System.Windows.Forms;
using System.Drawing;

using GalneVia.Util;
using GalneVia.OM;
using SelvaNex.AceView;

namespace GalneVia.Draw
{
	/// <summary>
	/// Summary description for CFontManager.
	/// </summary>
	/// 
	// Use CObjectMaster to cache the fonts created already
	internal class CFontManager
	{
		/// <summary>
		/// Static and null until the first GetFont call. It is then shared by every caller in the
		/// process.
		/// </summary>
		private static CObjectMaster m_omFontTable = null;

		public CFontManager()
		{
		}

		private static void Init()
		{
			m_omFontTable = new CObjectMaster();
			m_omFontTable.AddObject("namObject", "");
		}

		public static Font UpdateObjectFont(CObject obj, Document document)
		{
			Font font;

			font = DoGetObjectFont(obj, document);

			obj.SetMemProperty("Font", font);

			return font;
		}

		/// <summary>
		/// Returns the cached font when present. Unlike UpdateObjectFont, it does not pick up later
		/// property changes.
		/// </summary>
		public static Font GetObjectFont(CObject obj, Document document)
		{
			if (!obj.MemPropertyExists("Font"))
			{
				return UpdateObjectFont(obj, document);
			}
			return (Font)obj.GetMemProperty("Font");
		}

		/// <summary>
		/// Each font attribute falls back to the document's value when the object does not set it.
		/// </summary>
		private static Font DoGetObjectFont(CObject obj, Document document)
		{
			string fontName;
			double fontSize;
			bool fontBold, fontItalic, fontUnderline, fontStrikeout;

			fontName = CDrawProperty.GetObjPropertyString(obj, "FontName", document.FontName);
			fontSize = CDrawProperty.GetObjPropertyDouble(obj, "FontSize", document.FontSize);
			fontBold = CDrawProperty.GetObjPropertyBoolean(obj, "FontBold", document.FontBold);
			fontItalic = CDrawProperty.GetObjPropertyBoolean(obj, "FontItalic", document.FontItalic);
			fontUnderline = CDrawProperty.GetObjPropertyBoolean(obj, "FontUnderline", document.FontUnderline);
			fontStrikeout = CDrawProperty.GetObjPropertyBoolean(obj, "FontStrikeout", document.FontStrikeout);

			return GetFont(fontName, fontSize, fontBold, fontItalic, fontUnderline, fontStrikeout);
		}


		public static Font GetFont(string fontName, double fontSize, bool fontBold, bool fontItalic, bool fontUnderline, bool fontStrikeout)
		{
			if (m_omFontTable == null)
			{
				Init();
			}

			int b = 0, i = 0, u = 0, s = 0;
			if (fontBold)
				b = 1;
			if (fontItalic)
				i = 1;
			if (fontUnderline)
				u = 1;
			if (fontStrikeout)
				s = 1;

			string tag1;
			string tag2;
			tag1 = fontName + "." + fontSize;
			tag2 = "" + b + "." + i + "." + u + "." + s;

			// On a hit the same Font object is returned to every caller with this name, size and
			// style.
			if (m_omFontTable.IsKeywordPresent("namObject", tag1, tag2))
			{
				return (Font)m_omFontTable.GetObjectKeywordValue("namObject", tag1, tag2);
			}

			FontStyle style;

			style = FontStyle.Regular;
			if (fontBold)
			{
				style = style | FontStyle.Bold;
			}
			if (fontItalic)
			{
				style = style | FontStyle.Italic;
			}
			if (fontUnderline)
			{
				style = style | FontStyle.Underline;
			}
			if (fontStrikeout)
			{
				style = style | FontStyle.Strikeout;
			}

			Font font;
			font = new Font(fontName, (float)fontSize, style);
			// The new font is stored before returning, so later requests with the same key reuse
			// it.
			m_omFontTable.AddKeyword("namObject", tag1, tag2, font);

			return font;
		}
	}
}
