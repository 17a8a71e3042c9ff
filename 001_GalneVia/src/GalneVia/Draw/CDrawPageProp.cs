using System;
using SelvaNex.AceView;
using GalneVia.Doc;

namespace GalneVia.Draw
{
    /// <summary>
    /// Page size and margins, each taken from the page's attributes over the document's defaults.
    /// </summary>
    internal class CDrawPageProp
    {
        private Document m_document;

        public CDrawPageProp(Document document)
        {
            m_document = document;
        }

        /// <summary>
        /// The page's size; Orientation 1 (landscape) swaps its width and height.
        /// </summary>
        public void GetPageSize(string pageAttrib, out double width, out double height)
        {
            width = DocUtil.GetAttribDouble2(pageAttrib, "PageWidth", m_document.PageWidth);
            height = DocUtil.GetAttribDouble2(pageAttrib, "PageHeight", m_document.PageHeight);
            if (DocUtil.GetAttribInt2(pageAttrib, "Orientation", m_document.Orientation) == (int)PageOrientationEnum.Landscape)
            {
                double tmp = width;
                width = height;
                height = tmp;
            }
        }

        /// <summary>
        /// The area inside the margins, taken off the page's size; in PixelMode the page has no
        /// margins. For example, an 850 x 1100 page with margins of 50 gives 750 x 1000, or
        /// 1000 x 750 in landscape.
        /// </summary>
        public void GetEffectivePageSize(string pageAttrib, out double width, out double height)
        {
            GetPageSize(pageAttrib, out width, out height);
            if (m_document.PixelMode) return;

            width -= DocUtil.GetAttribDouble2(pageAttrib, "MarginLeft", m_document.MarginLeft)
                + DocUtil.GetAttribDouble2(pageAttrib, "MarginRight", m_document.MarginRight);
            height -= DocUtil.GetAttribDouble2(pageAttrib, "MarginTop", m_document.MarginTop)
                + DocUtil.GetAttribDouble2(pageAttrib, "MarginBottom", m_document.MarginBottom);
        }
    }
}
