/*
 * Sends a range of document pages to the default printer through System.Drawing.Printing.
 * PrintPages records the zero-based range and starts a PrintDocument, whose PrintPage event calls
 * pd_PrintPage once per sheet; that handler renders the current index through CDraw and advances
 * it. PrintPage can also be called directly, and the caller either lets it set the page transform
 * or supplies its own.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;
using SelvaNex.AceView;
using GalneVia.Doc;
using System.Windows.Forms;

namespace GalneVia.Draw
{
    // Prints document pages
    class CPrint
    {
        private Document m_document;
        private CDoc m_clsDoc;
        private CDraw m_clsDraw;

        private int m_fromPageIndex;
        private int m_toPageIndex;
        private int m_currentPageIndex; // current printing page index

        public CPrint(Document document, CDoc clsDoc, CDraw clsDraw)
        {
            m_document = document;
            m_clsDoc = clsDoc;
            m_clsDraw = clsDraw;
        }

        // Print doc behaviour is different from printing page
        // Here all pages are printed, without considering InvertY

        public void PrintPages(int fromPageIndex, int toPageIndex)
        {
            m_fromPageIndex = fromPageIndex;
            m_toPageIndex = toPageIndex;
            // m_currentPageIndex is shared with pd_PrintPage, which advances it once for each
            // sheet.
            m_currentPageIndex = m_fromPageIndex;
            try
            {
                PrintDocument pd = new PrintDocument();
                pd.PrintPage += new PrintPageEventHandler(this.pd_PrintPage);
                pd.PrinterSettings.Copies = 1;
                // PrinterSettings page numbers are one-based, so index 0 becomes page 1.
                pd.PrinterSettings.FromPage = m_fromPageIndex + 1;
                pd.PrinterSettings.ToPage = m_toPageIndex + 1;
                pd.Print();
            }
            catch (Exception exception)
            {
                String msg = exception.Message;

            }
        }

        // This method is not used when page is printed occording to paginated
        // printing scheme

        private void pd_PrintPage(object sender, PrintPageEventArgs e)
        {
            e.PageSettings.Landscape = m_document.Orientation == (int)PageOrientationEnum.Landscape;
            PrintPage(e.Graphics, m_currentPageIndex, false, 0.0, 0.0);
            m_currentPageIndex++;
            // The page is printed before this test, so at least one page comes out even when
            // fromPageIndex is greater than toPageIndex; for the range 0 to 2 the handler runs
            // three times.
            e.HasMorePages = m_currentPageIndex <= m_toPageIndex;
        }

        public void PrintPage(object g, int pageIndex, bool bCustomTransform, double offsetx, double offsety)
        {
            Graphics graphics = (Graphics)g;
            // When bCustomTransform is true, the caller has already set the transform and offsetx
            // and offsety are not used.
            if (!bCustomTransform)
            {
                TransformGraphics(graphics, pageIndex, offsetx, offsety);

            }
            m_clsDraw.RenderPrintPage(graphics, pageIndex);

        }
        // printer device = page mode - logic 100
        // customer device = document 100 per unit
        private double GetLogicToPrinterScaleFactor()
        {
            // A document Unit of 10 gives a factor of 10, so one document unit spans ten printer
            // units.
            return (100.0 / m_document.Unit);
        }



        private void TransformGraphics(Graphics g, int pageIndex, double offsetx, double offsety)
        {
            CPage page = m_clsDoc.GetPage(pageIndex);
            string pageAttrib = page.PageAttrib;
            // Each page setting is looked up in the page's PageAttrib string, with the document
            // value passed as the fallback.
            int orientation = DocUtil.GetAttribInt2(pageAttrib, "Orientation", m_document.Orientation);
            double f = GetLogicToPrinterScaleFactor();
            double scalex = DocUtil.GetAttribDouble2(pageAttrib, "ScaleX", m_document.ScaleX);
            double scaley = DocUtil.GetAttribDouble2(pageAttrib, "ScaleY", m_document.ScaleY);
            // ScaleTransform and TranslateTransform matrix are applied in reverse order

            // fx, fy - floating point
            // f - scale up to fit printer's unit
            g.ScaleTransform((float)(scalex * f), (float)(scaley * f));


            double objx = DocUtil.GetAttribDouble2(pageAttrib, "TranslationX", m_document.TranslationX);
            double objy = DocUtil.GetAttribDouble2(pageAttrib, "TranslationY", m_document.TranslationY);
            double marginLeft = DocUtil.GetAttribDouble2(pageAttrib, "MarginLeft", m_document.MarginLeft);
            double marginTop = DocUtil.GetAttribDouble2(pageAttrib, "MarginTop", m_document.MarginTop);
            // offsetx, offsety - offset columns
            g.TranslateTransform((float)(objx + marginLeft - offsetx), (float)(objy + marginTop - offsety));

        }

    }


}
