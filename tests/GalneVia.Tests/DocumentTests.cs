using System.Drawing;
using SelvaNex.AceView;
using Xunit;

namespace GalneVia.Tests
{
	public class DocumentTests
	{
		[Fact]
		public void PageOfObjectsIsDrawnWherePageToClientPutsThem()
		{
			Document doc = new Document();
			doc.PageIndex = 0;
			CObject s = doc.DrawString(100, 100, "Hello World", "FontSize=18;FontBold=1");
			doc.DrawRectangle(300, 300, 100, 50, "FillOn=1;FillColor=RGB(255,0,0)");
			doc.StorePage();
			Bitmap bmp = doc.GetPreviewBitmap(100);
			bmp.Save("/tmp/preview.png");
			double xc, yc;
			doc.PageToClient(100, 350, 325, out xc, out yc);
			Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), bmp.GetPixel((int)xc, (int)yc).ToArgb());
			Assert.Equal(816, bmp.Width);
		}
	}
}
