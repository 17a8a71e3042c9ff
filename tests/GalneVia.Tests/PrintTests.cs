using System.Drawing;
using SelvaNex.AceView;
using Xunit;

namespace GalneVia.Tests
{
	public class PrintTests
	{
		static readonly int Red = Color.FromArgb(255, 0, 0).ToArgb();
		static readonly int Blue = Color.FromArgb(0, 0, 255).ToArgb();
		static readonly int White = Color.FromArgb(255, 255, 255).ToArgb();

		// Prints one page onto a white bitmap whose Graphics, like a printer's, takes one unit for
		// a hundredth of an inch (a pixel here); gives the bitmap.
		static Bitmap Print(Document doc, int pageIndex, int width, int height, bool custom)
		{
			Bitmap bmp = new Bitmap(width, height);
			using (Graphics g = Graphics.FromImage(bmp))
			{
				g.Clear(Color.White);
				if (custom) g.ScaleTransform(2, 2);
				doc.PrintPage(g, pageIndex, custom, 0, 0);
			}
			return bmp;
		}

		[Fact]
		public void PrintPageDrawsTheChosenPageInsideTheMargins()
		{
			Document doc = new Document();
			doc.DrawRectangle(300, 300, 100, 100, "FillOn=1;FillColor=RGB(255,0,0)");
			doc.StorePage();
			doc.PageIndex = 1;
			doc.DrawRectangle(0, 0, 100, 100, "FillOn=1;FillColor=RGB(0,0,255)");
			doc.StorePage();
			doc.PageIndex = 2;
			doc.DrawRectangle(500, 500, 100, 100, "FillOn=1;FillColor=RGB(255,0,0)");
			doc.StorePage();

			// Unit 100 and margins 50: page (0,0) lands at half an inch, 50 printer units.
			Bitmap bmp = Print(doc, 1, 850, 1100, false);
			Assert.Equal(Blue, bmp.GetPixel(55, 55).ToArgb());
			Assert.Equal(Blue, bmp.GetPixel(145, 145).ToArgb());
			Assert.Equal(White, bmp.GetPixel(45, 45).ToArgb());
			Assert.Equal(White, bmp.GetPixel(155, 155).ToArgb());
			Assert.Equal(White, bmp.GetPixel(400, 400).ToArgb());
			Assert.Equal(White, bmp.GetPixel(600, 600).ToArgb());
		}

		[Fact]
		public void LandscapePageInOtherUnitsIsScaledToHundredthsOfAnInch()
		{
			Document doc = new Document();
			doc.Unit = 200;
			doc.MarginLeft = doc.MarginTop = 100;
			doc.Orientation = (int)PageOrientationEnum.Landscape;
			// Near the far corner of the 11 x 8.5 inch page, past a portrait page's width.
			doc.DrawRectangle(1900, 1300, 100, 100, "FillOn=1;FillColor=RGB(255,0,0)");
			doc.StorePage();

			Bitmap bmp = Print(doc, 0, 1100, 850, false);
			Assert.Equal(Red, bmp.GetPixel(1005, 705).ToArgb());
			Assert.Equal(Red, bmp.GetPixel(1045, 745).ToArgb());
			Assert.Equal(White, bmp.GetPixel(995, 695).ToArgb());
			Assert.Equal(White, bmp.GetPixel(1055, 755).ToArgb());
		}

		[Fact]
		public void CustomTransformLeavesTheCallersTransformAlone()
		{
			Document doc = new Document();
			doc.DrawRectangle(10, 10, 20, 20, "FillOn=1;FillColor=RGB(255,0,0)");
			doc.StorePage();

			// The caller's scale of 2 alone applies: no margins, no unit scale.
			Bitmap bmp = Print(doc, 0, 200, 200, true);
			Assert.Equal(Red, bmp.GetPixel(22, 22).ToArgb());
			Assert.Equal(Red, bmp.GetPixel(58, 58).ToArgb());
			Assert.Equal(White, bmp.GetPixel(18, 18).ToArgb());
			Assert.Equal(White, bmp.GetPixel(62, 62).ToArgb());
		}
	}
}
