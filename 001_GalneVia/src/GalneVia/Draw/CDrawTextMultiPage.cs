/*
 * Keeps, per page index, a list of pageAdv slices of text objects whose lines spill over page
 * ends, and draws the slices for the page being rendered. UpdatePageAdvance walks an object's
 * lines against the page height. It stores one slice per page and records the page count and the
 * final y on the object. DrawMultiPageObject then replays the slices through
 * CDrawTextLines.DrawLines. Entries accumulate across calls until Clear.
 */
using SelvaNex.AceView;

namespace GalneVia.Draw
{
	/// <summary>
	/// Summary description for CDrawTextMultiPage.
	/// </summary>
	internal class CDrawTextMultiPage
	{
		/// <summary>
		/// Keyed by the page index as a string. Each value is a collection of pageAdv entries for
		/// that page.
		/// </summary>
		private Generic.Util.CCollection m_ccMultiPageObjects = null;

		public CDrawTextMultiPage()
		{
			m_ccMultiPageObjects = new Generic.Util.CCollection();
		}

		public int UpdatePageAdvance(CObject obj, int startPageIndex, double effectivePageHeight, double yBegin, double mt, double mb, double lineheight, int linecount)
		{
			int currentPage = startPageIndex;
			int pageCount = 1;
			int startIndex = 0;

			double startY = yBegin + mt;
			double currentY = startY;

			for (int i = 0; i < linecount; i++)
			{
				currentY += lineheight;

				// The line that crosses the page height opens the next page rather than being
				// drawn on this one.
				if (currentY > effectivePageHeight)
				{
					//Add a new page
					CDrawTextLines.pageAdv pa;
					pa = new CDrawTextLines.pageAdv();
					pa.startIndex = startIndex;
					pa.startY = startY;
					pa.endIndex = i - 1;
					pa.obj = obj;
					AddToPage(currentPage, pa);

					startIndex = i;
					// Continuation pages start drawing at y 0, and currentY counts the overflowing
					// line already placed there.
					startY = 0;
					pageCount++;
					currentPage++;
					currentY = lineheight;
				}
			}

			// Add the last one the start page
			CDrawTextLines.pageAdv lastPa;
			lastPa = new CDrawTextLines.pageAdv();
			lastPa.startIndex = startIndex;
			lastPa.startY = startY;
			lastPa.endIndex = linecount - 1;
			lastPa.obj = obj;
			// The final slice always runs to the last line and goes on the page reached at the end
			// of the loop.
			AddToPage(currentPage, lastPa);

			// Update the pageCount
			obj.SetProperty("PageCount", pageCount);
			// EndY is measured on the last page and includes the bottom margin.
			obj.SetProperty("EndY", currentY + mb);

			return pageCount;
		}

		/// <summary>
		/// Appends to the page's existing list, or creates the list on the first slice for that
		/// page.
		/// </summary>
		private void AddToPage(int pageIndex, CDrawTextLines.pageAdv pa)
		{
			string pageIndexStr;
			pageIndexStr = pageIndex.ToString();
			if (m_ccMultiPageObjects.Exists(pageIndexStr))
			{

				Generic.Util.Collection cSubObjects;
				cSubObjects = (Generic.Util.Collection)m_ccMultiPageObjects.Item(pageIndexStr);
				cSubObjects.Add(pa);
				return;
			}
			else
			{
				Generic.Util.Collection cSubObjects;
				cSubObjects = new Generic.Util.Collection();
				cSubObjects.Add(pa);
				m_ccMultiPageObjects.Add(pageIndexStr, cSubObjects);
			}
		}


		/// <summary>
		/// Returns at once when no slice was registered for this page.
		/// </summary>
		public void DrawMultiPageObject(System.Drawing.Graphics g, int pageIndex, Document document)
		{
			if (!MultiPageObjectExists(pageIndex))
			{
				return;
			}

			System.Drawing.Drawing2D.GraphicsState					saveState;
			saveState = g.Save();

			DrawPageAdvSubObjects(g, pageIndex, document);
		
			g.Restore(saveState);
		}

		private void DrawPageAdvSubObjects(System.Drawing.Graphics g, int pageIndex, Document document)
		{
			Generic.Util.Collection cSubObjects;
			cSubObjects = (Generic.Util.Collection)m_ccMultiPageObjects.Item(pageIndex.ToString());
			CDrawTextLines.pageAdv pa;
			CObject obj;
			for (int i=0; i<cSubObjects.Count; i++)
			{
				pa = (CDrawTextLines.pageAdv)cSubObjects.Item(i);
				obj = pa.obj;
				// draw

				CDrawTextLines.DrawLines(g, document, obj, pa.startIndex, pa.endIndex,
					obj.X, pa.startY, obj.W, 0, 0);
			}
		}

		public void Clear()
		{
			m_ccMultiPageObjects.Clear();
		}

		private bool MultiPageObjectExists(int pageIndex)
		{
			return (m_ccMultiPageObjects.Exists(pageIndex.ToString()));
		}
	}
}
