/*
 * Renders ruler bitmaps for the page: each starts white, gets a light gray strip along one edge,
 * and carries ticks spaced so the page length spans the requested pixel length. Page size divided
 * by document.Unit is treated as inches, converted to centimetres by 2.54 when the inch flag is
 * off. The pen, font, brush and string format are static and created on first use, and
 * m_bInchUnitRuler is set by each DrawRuler call before the tick drawing reads it. The caller owns
 * and disposes each returned bitmap.
 */
namespace GalneVia.View
{
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Drawing.Imaging;

	using SelvaNex.AceView;
	using Generic.Util;

	internal class CRulerDraw
	{
		private const int INCH = 0;
		private const int CM = 1;

		private const int HEIGHT = 16;
		private const int WIDTH = 16;
		private const int SMALL_TICK_HEIGHT = 1;
		private const int MEDIUM_TICK_HEIGHT = 3;
		private const int PEN_WIDTH = 1;
		private const int BORDER_WIDTH = 4;
		private const int LETTER_OFFSET = 1;
		private const double INCH_TO_CM = 2.54;

		/// <summary>
		/// Ticks per unit, indexed by INCH and CM: eighths of an inch, fifths of a centimetre.
		/// </summary>
		static private int[] TICK_MARKS = new int[] {8, 5}; // Inch, CM

		static private Pen m_pen = null;
		static private Font m_font = null;
		static private System.Drawing.Brush m_brush;
		static private StringFormat m_stringFormat;

		static bool m_bInchUnitRuler;

		//
		// Create bitmap for ruler
		//
		static internal Bitmap GetHorzRulerBitmap(Document document, int w, bool inchUnitRuler)
		{
			Bitmap bmp = CBitmap.CreateBlankBitmap(w, HEIGHT, Color.White);
			// With no document the bitmap stays blank white, without ticks or border strip.
			if(document == null)
				return bmp;

			double x, y;
			document.GetPageSize(out x, out y);
			double length = x / document.Unit;

			Graphics g = Graphics.FromImage(bmp);
			DrawRuler(g, document, w, length, inchUnitRuler, true);
			// Gray strip along the bottom 4 pixels.
			FillBorder(g, 0, HEIGHT -BORDER_WIDTH, w, BORDER_WIDTH);
			g.Dispose();
			return bmp;
		}

		static internal Bitmap GetVertRulerBitmap(Document document, int h, bool inchUnitRuler)
		{
			Bitmap bmp = CBitmap.CreateBlankBitmap(WIDTH, h, Color.White);
			if(document == null)
				return bmp;

			double x, y;
			document.GetPageSize(out x, out y);
			double length = y / document.Unit;
			Graphics g = Graphics.FromImage(bmp);
			DrawRuler(g, document, h, length, inchUnitRuler, false);
			// Gray strip along the right 4 pixels.
			FillBorder(g, WIDTH -BORDER_WIDTH,  0, BORDER_WIDTH, h);
			g.Dispose();
			return bmp;
		}

		internal  static void DrawRuler(Graphics g, Document document, int lenInPixel, double length, bool inchUnitRuler, bool bHorz)
		{
			// GetFont must run before drawing, since it also creates m_stringFormat and m_brush.
			GetPen();
			GetFont();
			m_bInchUnitRuler = inchUnitRuler;

			int ticks;
			if(inchUnitRuler)
				ticks = TICK_MARKS[INCH];
			else
			{
				length = length * INCH_TO_CM;
				ticks = TICK_MARKS[CM];
			}

			// Example: an 8.5 inch page drawn 850 pixels long gives 100 pixels per inch and an
			// eighth-inch tick every 12.5 pixels; in centimetres the same page is 21.59 cm, about
			// 39.4 pixels per cm, with a tick every 7.87 pixels.
			double pixelsPerUnit = lenInPixel / length;
			double tickmarkInterval = 1.0 / ticks;
		
			if(bHorz == true)
				DrawHorzRuler(g, ticks, tickmarkInterval, length, pixelsPerUnit);
			else
				DrawVertRuler(g, ticks, tickmarkInterval, length, pixelsPerUnit);
		}

		private static int ToPixels(double len, double pixelsPerUnit)
		{
			return CString.RoundToInteger(len*pixelsPerUnit);
		}

		private static void DrawHorzRuler(
			Graphics g,
			int    tickmarks, 
			double tickmarkInterval, 
			double length, 
			double pixelsPerUnit)
		{
			Pen pen = m_pen;
			m_stringFormat.LineAlignment = StringAlignment.Near;

			double counterM = 0.0;
			int numMedium = tickmarks/2;
			// With HEIGHT 16 and BORDER_WIDTH 4, plain ticks run from y 6 to 7, long ticks from 4
			// to 9, and numbers start at y 1, centred on a point 1 pixel right of their tick
			// position.
			int h = (HEIGHT - BORDER_WIDTH) / 2;
			int y1 = h;
			int y2 = h + SMALL_TICK_HEIGHT;
			int y3 = y1 - LETTER_OFFSET;
			int i = 0;
			int imedium = 0;
			int ismall = 0;
			// The bound is inclusive, so a tick or number also falls at the page end when the
			// accumulated counter lands on it.
			while(counterM <= length)
			{
				int ptX = ToPixels(counterM,  pixelsPerUnit);

				// Trace for inches (8 ticks, numMedium 4): i = 4 draws a long half-unit tick and
				// moves imedium to 4; i = 8 draws the number 1 instead of a tick, moving ismall
				// and imedium to 8; i = 12 gives the next long tick and i = 16 the number 2. Index
				// 0 gets a plain tick, no number.
				if(i-ismall  == tickmarks) 
				{
					// Write full number
					ismall += tickmarks;
					imedium += numMedium;
					int unitNumber = ismall/ tickmarks;
					g.DrawString(unitNumber.ToString(),
						m_font, m_brush,ptX + LETTER_OFFSET, SMALL_TICK_HEIGHT, m_stringFormat);
				}
				else if(i - imedium == numMedium)
				{
					// In centimetre mode this branch draws the same short tick as the plain one,
					// so only the whole-unit numbers stand out.
					if(m_bInchUnitRuler)
					{
						imedium +=  numMedium;
						g.DrawLine(pen, ptX, y3 -LETTER_OFFSET, ptX,  y2+2*LETTER_OFFSET);
					}
					else
						g.DrawLine(pen, ptX, y1, ptX, y2);
				}
				else
					g.DrawLine(pen, ptX, y1, ptX, y2);

				counterM = counterM + tickmarkInterval;
				i = i + 1;
			}
		}

		private static void DrawVertRuler(
			Graphics g,
			int    tickmarks, 
			double tickmarkInterval, 
			double length, 
			double pixelsPerUnit)
		{
			Pen pen = m_pen;

			double counterM = 0.0;
			int numMedium = tickmarks/2;
			int w = (WIDTH - BORDER_WIDTH) / 2;
			int x1 = w;
			int x2 = w + SMALL_TICK_HEIGHT;
			int x3 = x1 - LETTER_OFFSET;
			int i = 0;
			int imedium = 0;
			int ismall = 0;

			while(counterM <= length)
			{
				int ptY = ToPixels(counterM,  pixelsPerUnit);
				if(i-ismall  == tickmarks) 
				{
					// Write full number
					ismall += tickmarks;
					imedium += numMedium;
					int unitNumber = ismall/ tickmarks;
					DrawRotateText(g, unitNumber.ToString(), 
						SMALL_TICK_HEIGHT, ptY + LETTER_OFFSET);
				}
				else if(i - imedium == numMedium )
				{
					if(m_bInchUnitRuler)
					{
						imedium +=  numMedium;
						g.DrawLine(pen, x3-LETTER_OFFSET, ptY, x2+2*LETTER_OFFSET, ptY);
					}
					else
						g.DrawLine(pen, x1, ptY, x2, ptY);
				}
				else
					g.DrawLine(pen, x1, ptY, x2, ptY);

				counterM = counterM + tickmarkInterval;
				i = i + 1;
			}
		}

		private static void DrawRotateText(Graphics g,
			string strText,
			int x,
			int y)
		{
			m_stringFormat.LineAlignment = StringAlignment.Near;
			// Moving the origin to the text point and rotating -90 degrees makes the label read
			// bottom to top; rotation and translation are undone in reverse order so later
			// DrawLine calls use untransformed coordinates.
			g.TranslateTransform(x, y);
			g.RotateTransform(-90);
			g.DrawString(strText, m_font, m_brush ,0 ,0 , m_stringFormat);
			g.RotateTransform(90);
			g.TranslateTransform(-x, -y);
		}

		private static void FillBorder(Graphics g, int x, int y, int w, int h)
		{
			SolidBrush  brush = new SolidBrush(System.Drawing.Color.LightGray);
			g.FillRectangle(brush, x, y, w, h);
			brush.Dispose();
		}

		private static void GetPen()
		{
			if(m_pen != null)
				return;

			Color c = Color.Black;
			Pen pen = new Pen(c, PEN_WIDTH);
			pen.DashStyle = DashStyle.Solid;
			m_pen = pen;
		}

		private static void GetFont()
		{
			// Only m_font is tested, but font, brush and string format are created together, so a
			// non-null font means all three exist.
			if(m_font != null)
				return;

			Font font = new Font("Arial", 7);
			System.Drawing.Brush  brush;
			StringFormat sf;
			brush  = new SolidBrush(Color.Black);
			sf = new StringFormat();
			sf.Alignment = StringAlignment.Center;

			m_stringFormat = sf;
			m_brush = brush;
			m_font = font;
		}
	}
}
