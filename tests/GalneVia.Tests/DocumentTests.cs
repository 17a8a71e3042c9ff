/*
 * Exercises Document end to end. Tests draw strings, text, table rows, images, rectangles and
 * grids, store pages, render previews with GetPreviewBitmap and read pixels back at points mapped
 * by PageToClient. Drawing goes to the current buffer page and StorePage puts it into the page
 * list, so most tests draw, store, then set PageIndex before reading objects or rendering. Each
 * test builds its own Document, so tests share no state. Temporary files are given GUID names in
 * the system temp folder, and only one of them, a picture, is deleted.
 */
using System;
using System.Drawing;
using System.IO;
using SelvaNex.AceView;
using Xunit;

namespace GalneVia.Tests
{
	public class DocumentTests
	{
		/// <summary>
		/// Compared as ARGB integers because a Color read from a bitmap carries no name and would
		/// not equal a named colour under Color equality.
		/// </summary>
		static readonly int Red = Color.FromArgb(255, 0, 0).ToArgb();

		/// <summary>
		/// Uses zoom 100, the same zoom the tests pass to GetPreviewBitmap, and truncates to
		/// integer pixel coordinates; a point that maps outside the bitmap makes GetPixel throw.
		/// </summary>
		static int PixelAt(Document doc, Bitmap bmp, double xp, double yp)
		{
			double xc, yc;
			doc.PageToClient(100, xp, yp, out xc, out yc);
			return bmp.GetPixel((int)xc, (int)yc).ToArgb();
		}

		/// <summary>
		/// The hyphen-free GUID makes each path unique. No file is created here, and the
		/// missing-picture case relies on that.
		/// </summary>
		static string TempFile(string ext)
		{
			return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ext);
		}

		/// <summary>
		/// Saves a 20 by 20 PNG cleared to red and returns its path; the tests draw it with
		/// KeepAspectRatio=0 and sample the middle of the target box.
		/// </summary>
		static string RedPicture()
		{
			string file = TempFile(".png");
			using (Bitmap b = new Bitmap(20, 20))
			{
				// The Graphics is disposed before Save, so the clear is finished on the bitmap
				// that gets written.
				using (Graphics g = Graphics.FromImage(b)) g.Clear(Color.Red);
				b.Save(file);
			}
			return file;
		}

		[Fact]
		public void PageOfObjectsIsLaidOutAndDrawnWherePageToClientPutsThem()
		{
			Document doc = new Document();
			doc.ScreenUnit = 96;
			// Text and fill are both red, so the sampled centre of the string's box is red whether
			// it falls on a glyph or on the background.
			CObject s = doc.DrawString(100, 100, "Hello", "FontSize=18;TextColor=RGB(255,0,0);FillOn=1;FillColor=RGB(255,0,0)");
			CObject t = doc.DrawText(100, 200, 300, "one two three four five six seven eight nine ten eleven twelve", "FontSize=12");
			CObject row = doc.DrawTableRow(100, 400, "a|b|c", "TableFormat=100|100|100", "BorderOn=1");
			CObject img = doc.DrawImage(500, 500, 100, 100, "FileName=" + RedPicture(), "KeepAspectRatio=0");
			// A picture that is not found draws nothing, even when it asks for transparency.
			doc.DrawImage(700, 700, 50, 50, "FileName=" + TempFile(".png"), "Transparent=1");
			doc.StorePage();

			Assert.True(s.W > 0 && s.H > 0);
			Assert.True(t.H > 0 && row.H > 0);
			// Five objects, because the picture that is not found still adds an object.
			Assert.Equal(5, doc.GetObjectCount());
			Bitmap bmp = doc.GetPreviewBitmap(100);
			Assert.Equal(816, bmp.Width);
			Assert.Equal(Red, PixelAt(doc, bmp, s.X + s.W / 2, s.Y + s.H / 2));
			Assert.Equal(Red, PixelAt(doc, bmp, 550, 550));
			// At 450 the point is right of the text (100 plus width 300), right of the row (three
			// 100-wide columns from 100), and above and left of the picture at 500, so nothing red
			// should cover it.
			Assert.NotEqual(Red, PixelAt(doc, bmp, 450, 450));

			double xp, yp, xc, yc;
			// A different zoom, 150, checks that ClientToPage inverts PageToClient to six decimal
			// places.
			doc.PageToClient(150, 120, 340, out xc, out yc);
			doc.ClientToPage(150, xc, yc, out xp, out yp);
			Assert.Equal(120, xp, 6);
			Assert.Equal(340, yp, 6);
		}

		[Fact]
		public void DrawStringPlacesItsBoxByAlign()
		{
			Document doc = new Document();
			// Align 0, 1 and 2 anchor x=300 at the box's left edge, its centre and its right edge
			// respectively.
			CObject left = doc.DrawString(300, 0, "Label", "Align=0");
			CObject centre = doc.DrawString(300, 50, "Label", "Align=1");
			CObject right = doc.DrawString(300, 100, "Label", "Align=2");
			Assert.Equal(300, left.X, 6);
			Assert.Equal(300, centre.X + centre.W / 2, 6);
			Assert.Equal(300, right.X + right.W, 6);
			Assert.Equal(3, doc.GetObjectCount());

			// The centred text is drawn inside its box, not centred on its left edge.
			doc.StorePage();
			Bitmap bmp = doc.GetPreviewBitmap(100);
			double x1, y1, x2, y2;
			doc.PageToClient(100, centre.X, centre.Y, out x1, out y1);
			doc.PageToClient(100, centre.X + centre.W, centre.Y + centre.H, out x2, out y2);
			// Starting at the bitmap width means that if no dark pixel is found, inkLeft stays
			// beyond x2 and the range check fails.
			int inkLeft = bmp.Width;
			for (int y = (int)y1; y < (int)y2; y++)
				for (int x = 0; x < bmp.Width; x++)
					if (bmp.GetPixel(x, y).GetBrightness() < 0.5 && x < inkLeft) inkLeft = x;
			// The lower bound allows one pixel of slack for the truncation of x1.
			Assert.InRange(inkLeft, (int)x1 - 1, (int)x2);
		}

		[Fact]
		public void TextAndTableRunOverThreePages()
		{
			Document doc = new Document();
			string text = "";
			// 120 newline-terminated lines at FontSize 12, which the asserts expect to need three
			// pages.
			for (int i = 0; i < 120; i++) text += "Line " + i + "\n";
			CObject t = doc.DrawText(0, 0, 600, text, "FontSize=12;PageAdvance=1");
			Assert.Equal(3, Convert.ToInt32(t.GetProperty("PageCount")));

			Document doc2 = new Document();
			string rows = "";
			// Rows are joined by ';' and cells by '|', with no separator before the first row.
			for (int i = 1; i <= 100; i++) rows += (i == 1 ? "" : ";") + "Row " + i + "|x|y";
			CObject table = doc2.DrawTable(0, 0, rows, "TableFormat=100|200|100", "PageAdvance=1;LineSpace=1.5;FontSize=12");
			Assert.Equal(3, Convert.ToInt32(table.GetProperty("PageCount")));

			// Pages after the first get the text's run-on lines though they hold no object.
			doc.StorePage();
			// Pages 1 and 2 come into being only by storing at those indexes; their buffers hold
			// no objects, yet the text's overflow lines are drawn on them.
			doc.PageIndex = 1;
			doc.StorePage();
			doc.PageIndex = 2;
			doc.StorePage();
			Assert.Equal(3, doc.PageCount);
			Assert.Equal(0, doc.GetObjectCount());
			Bitmap bmp = doc.GetPreviewBitmap(100);
			bool inked = false;
			// Looks for any dark pixel near the top left of the current page, where the run-on
			// text should appear.
			for (int y = 60; y < 200 && !inked; y++)
				for (int x = 60; x < 400 && !inked; x++)
					inked = bmp.GetPixel(x, y).GetBrightness() < 0.5;
			Assert.True(inked);
		}

		[Fact]
		public void PagesMoveBetweenBufferAndListAsStored()
		{
			Document doc = new Document();
			doc.DrawString(0, 0, "first");
			doc.StorePage();
			// PageIndex equal to PageCount opens an empty buffer page. The strings drawn on it are
			// dropped when PageIndex moves to 0 without StorePage, as the PageCount of 1 shows.
			doc.PageIndex = doc.PageCount;
			Assert.Equal(0, doc.GetObjectCount());
			doc.DrawString(0, 0, "second");
			doc.DrawString(0, 20, "unstored");
			doc.PageIndex = 0;
			Assert.Equal(1, doc.PageCount);
			doc.PageIndex = 1;
			// Drawn again because the earlier buffer was discarded unstored.
			doc.DrawString(0, 0, "second");
			doc.StorePage();
			Assert.Equal(2, doc.PageCount);

			doc.PageIndex = 0;
			Assert.Equal("first", doc.GetObject(0).Data);
			// After removing page 0 the second page moves to index 0; PageIndex is set again
			// before reading, so GetObject sees that page.
			doc.RemovePage(0);
			doc.PageIndex = 0;
			Assert.Equal("second", doc.GetObject(0).Data);
			Assert.Equal(1, doc.PageCount);

			// Excluded=true still returns a named object, but ObjectExists does not report it.
			CObject grid = doc.DrawGrid(0, 0, 750, 1000, "Name=DesignGrid;HorzCells=15;VertCells=20;Excluded=true");
			Assert.Equal("DesignGrid", grid.Name);
			Assert.False(doc.ObjectExists("DesignGrid"));

			doc.Clear();
			Assert.Equal(0, doc.PageCount);
			Assert.Equal(0, doc.GetObjectCount());
		}

		[Fact]
		public void LandscapeSwapsThePageAndItsEffectiveArea()
		{
			Document doc = new Document();
			// Landscape swaps the page's width and height. The effective area, 1000 by 750, is 100
			// smaller than the page in each direction.
			doc.Orientation = (int)PageOrientationEnum.Landscape;
			double w, h;
			doc.GetPageSize(out w, out h);
			Assert.Equal(1100, w);
			Assert.Equal(850, h);
			Assert.Equal(1000, doc.EffectivePageWidth);
			Assert.Equal(750, doc.EffectivePageHeight);

			// In PixelMode and portrait, the width and height set here are used unchanged, both
			// for the effective width and for the screen size.
			doc.PixelMode = true;
			doc.Orientation = 0;
			doc.PageWidth = 400;
			doc.PageHeight = 300;
			Assert.Equal(400, doc.EffectivePageWidth);
			Assert.Equal(new Size(400, 300), doc.GetPageScreenSize());
		}

		[Fact]
		public void DrawObjectBeginCancelSkipsTheObject()
		{
			Document doc = new Document();
			doc.ScreenUnit = 96;
			// There is no StorePage here, so the previews draw the unstored buffer page.
			CObject r = doc.DrawRectangle(100, 100, 200, 200, "FillOn=1;FillColor=RGB(255,0,0)");
			int begun = 0, ended = 0;
			doc.DrawPageBegin += delegate { begun++; };
			doc.DrawPageEnd += delegate { ended++; };
			// The handler sets the ref flag only for the object whose name matches the
			// rectangle's, which cancels the drawing of that object alone.
			GalneVia.Message.CMessage.DrawObjectBeginEvent cancel =
				delegate(Graphics g, int index, object obj, bool print, ref bool c) { c = ((CObject)obj).Name == r.Name; };
			doc.DrawObjectBegin += cancel;
			Bitmap bmp = doc.GetPreviewBitmap(100);
			Assert.NotEqual(Red, PixelAt(doc, bmp, 200, 200));
			doc.DrawObjectBegin -= cancel;
			bmp = doc.GetPreviewBitmap(100);
			Assert.Equal(Red, PixelAt(doc, bmp, 200, 200));
			// Each preview raises DrawPageBegin and DrawPageEnd once, whether or not an object was
			// cancelled.
			Assert.Equal(2, begun);
			Assert.Equal(2, ended);
		}

		[Fact]
		public void ScriptRoundTripGivesBackPagesObjectsAndProperties()
		{
			Document doc = new Document();
			doc.PageWidth = 700;
			// A quote, a tab and, in the next object, a newline must all survive being written to
			// the text script and read back.
			doc.DrawString(10, 20, "Quote \" and\ttab", "FontSize=14;FontBold=1");
			doc.DrawText(10, 100, 300, "line one\nline two", "Align=1");
			doc.StorePage();
			doc.PageIndex = 1;
			// Orientation=1 is set on page 1 alone; after loading, that page reports the landscape
			// width of 1100.
			doc.SetPageAttrib("Orientation=1");
			doc.DrawRectangle(5, 5, 50, 60, "PenWidth=3");
			doc.StorePage();
			string file = TempFile(".txt");
			Assert.True(doc.SaveScript(file));

			Document doc2 = new Document();
			Assert.True(doc2.LoadScript(file));
			Assert.Equal(2, doc2.PageCount);
			Assert.Equal(700, doc2.PageWidth);
			doc2.PageIndex = 0;
			CObject s = doc2.GetObject(0);
			Assert.Equal("Quote \" and\ttab", s.Data);
			Assert.Equal("14", s.GetProperty("FontSize"));
			Assert.Equal("line one\nline two", doc2.GetObject(1).Data);
			doc2.PageIndex = 1;
			double w, h;
			doc2.GetPageSize(out w, out h);
			Assert.Equal(1100, w);
			CObject r = doc2.GetObject(0);
			Assert.Equal(new double[] { 5, 5, 50, 60 }, new[] { r.X, r.Y, r.W, r.H });
		}

		[Fact]
		public void DocumentRoundTripKeepsTheImageBuffer()
		{
			string picture = RedPicture();
			Document doc = new Document();
			doc.ScreenUnit = 96;
			doc.DrawImage(100, 100, 100, 100, "FileName=" + picture, "KeepAspectRatio=0");
			doc.StorePage();
			string file = TempFile(".avd");
			Assert.True(doc.SaveDocument(file));
			// The source picture is deleted before loading, so the red pixel can only come from
			// image data saved inside the document file.
			File.Delete(picture);

			Document doc2 = new Document();
			doc2.ScreenUnit = 96;
			Assert.True(doc2.LoadDocument(file));
			doc2.PageIndex = 0;
			Assert.Equal(1, doc2.GetObjectCount());
			Assert.Equal(Red, PixelAt(doc2, doc2.GetPreviewBitmap(100), 150, 150));
		}
	}
}
