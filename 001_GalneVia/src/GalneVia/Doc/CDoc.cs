/*
 * Holds one drawing document as a list of stored pages plus a single buffer page that is edited in
 * place. SetPageIndex moves the host Document to a page, empties the buffer and has LoadPage copy
 * that page's object list and attribute string into it. StorePage writes the buffer back into the
 * same slot, or appends it as a new page when the index is outside the list. Saving and loading go
 * to CDocIO, and UpdateObject refreshes an object's properties from the Document's pen and fill
 * settings.
 */
using System;
using GalneVia;
using Generic.Util;
using GalneVia.Doc;
using SelvaNex.AceView;

namespace GalneVia.Doc
{
  internal class CDoc
  {
    private SelvaNex.AceView.Document m_document;
    private GalneVia.Draw.CDraw m_clsDraw;
    private GalneVia.Message.CMessage m_clsMessage;
    private CDocIO m_clsIO;
    private CPages m_pages;
    private SelvaNex.AceView.CPage m_bufferPage;

    /// <summary>
    /// Leaves every field null; Clone uses it and then fills in only the page list.
    /// </summary>
    public CDoc()
		{
		}

    public CDoc( Document document )
    {
      m_document = document;
      m_pages = new CPages();
			m_bufferPage = new SelvaNex.AceView.CPage();
			
			// CDraw and CDocIO receive this document after the page list and buffer page already
			// exist.
			m_clsDraw = new GalneVia.Draw.CDraw( m_document, this );
			m_clsMessage = new GalneVia.Message.CMessage();
			m_clsIO = new CDocIO( m_document, this );
    }

    /// <summary>
    /// The copy has no Document, draw, message or IO helper; it carries only a clone of the page
    /// list.
    /// </summary>
    public CDoc Clone()
    {
      CDoc doc2 = new CDoc();
      doc2.m_pages = m_pages.Clone();
      return doc2;
    }
		
		public void CloneDocumentProperties( SelvaNex.AceView.Document document2 )
		{
		  document2.MarginBottom = m_document.MarginBottom;
		}

		public GalneVia.Draw.CDraw clsDraw
		{
			get
			{
				return m_clsDraw;
			}
		}
		
		public GalneVia.Message.CMessage clsMessage
		{
			get
			{
				return m_clsMessage;
			}
		}
		
		public SelvaNex.AceView.CPage BufferPage
		{
			get
			{
				return m_bufferPage;
			}
		}
    public CPages Pages
    {
      get
      {
        return m_pages;
      }
    }
		
		public bool SaveScript( string file )
		{
			return m_clsIO.SaveScript( file );
		}
		
		public bool LoadScript( string file )
		{
			return m_clsIO.LoadScript( file );
		}
		
    public bool SaveDocument( string file )
    {
      return m_clsIO.SaveDocument( file );
    }

    public bool LoadDocument( string file )
    {
      return m_clsIO.LoadDocument( file );
    }

		/// <summary>
		/// Clamps the index to the range 0 through the page count, inclusive. With 3 pages, 7
		/// becomes 3, one past the last page: GetPage then returns null, LoadPage leaves the
		/// cleared buffer empty, and the next StorePage appends it as a fourth page.
		/// </summary>
		public void SetPageIndex( int newV )
		{
			if ( newV > m_pages.GetPageCount() ) {
				newV = m_pages.GetPageCount();
			}
			if ( newV < 0 ) {
				newV = 0;
			}
			m_document.SetPageIndex( newV );
			// The buffer is emptied before LoadPage, so an index with no stored page starts from
			// an empty buffer instead of the previous page's objects.
			ClearBufferPage();
			LoadPage();
		}
		
    /// <summary>
    /// Returns without touching the buffer when the current index has no stored page.
    /// </summary>
    public void LoadPage()
    {
      int pageIndex = m_document.PageIndex;
      SelvaNex.AceView.CPage page = GetPage( pageIndex );
      if ( page == null ) {
        return;
      }
				
			m_bufferPage.Clear();
			// The buffer gets a clone of the stored page's object list, not the list itself;
			// StorePage clones it again on the way back.
			m_bufferPage.omObjectList = page.omObjectList.Clone();
			m_bufferPage.PageAttrib = page.PageAttrib;	
    }

    /// <summary>
    /// Builds a new page from the buffer's attribute string and a clone of its object list, and the
    /// CPage constructor parses that string into page properties. An index inside the list replaces
    /// that page; any other index, including -1 or one past the end, appends a page under a name
    /// from DocUtil.OMGetUniqueName.
    /// </summary>
    public void StorePage()
    {
      int pageIndex = m_document.PageIndex;
      if (  pageIndex >= 0 
				 && pageIndex < m_pages.GetPageCount() ) {
        SelvaNex.AceView.CPage newPage = new SelvaNex.AceView.CPage( m_bufferPage.PageAttrib,
			                                                             m_bufferPage.omObjectList.Clone() );
        m_pages.SetPage( pageIndex, newPage );
      }
      else {
        SelvaNex.AceView.CPage newPage = new SelvaNex.AceView.CPage( m_bufferPage.PageAttrib,
			                                                             m_bufferPage.omObjectList.Clone() );
        string name = DocUtil.OMGetUniqueName( m_pages.omPageList );
        m_pages.AddPage( name, newPage );
      }
    }

    /// <summary>
    /// Empties the stored pages, the buffer, and the text and table drawing helpers; m_document and
    /// its page index are left as they are.
    /// </summary>
    public void Clear()
    {
      m_pages.Clear();
			ClearBufferPage();
			m_clsDraw.clsDrawText.Clear();
			m_clsDraw.clsDrawTable.Clear();
    }
		
		public SelvaNex.AceView.CPage GetPage( int pageIndex )
		{
		  return m_pages.GetPage( pageIndex );
		}

    public void ClearBufferPage()
    {
			m_bufferPage.Clear();
		}
		
		/// <summary>
		/// Reads the size from the buffer page's attributes, so it reflects the page being edited
		/// rather than the stored copy.
		/// </summary>
		public void GetEffectivePageSize( out double width, out double height )
		{
			m_clsDraw.clsDrawPageProp.GetEffectivePageSize( m_bufferPage.PageAttrib,
			                                                   out width, out height );
		}

    /// <summary>
    /// With bUpdateAttrib set, Attrib is first reparsed into the property section, so a property
    /// set earlier but missing from Attrib is gone before the per-type update runs. Types not
    /// listed in the switch, such as FILE, META, SCRIPT or CUSTOM, get nothing beyond that reparse.
    /// </summary>
    internal void UpdateObject( SelvaNex.AceView.CObject obj, bool bUpdateAttrib )
    {
			// Synchronize the object's properties with the document's look.
			if ( bUpdateAttrib ) {
				obj.UpdateAttrib();
			}
	
      int type = obj.Type;
      switch ( type ) {
        case SelvaNex.AceView.CObject.LINE:
        case SelvaNex.AceView.CObject.HORZLINE:
        case SelvaNex.AceView.CObject.VERTLINE:
          Draw.CDrawProperty.UpdateObjPropertyPen( obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle );
          break;

        case SelvaNex.AceView.CObject.ARC:
          Draw.CDrawProperty.GetObjPropertyDouble( obj, "StartAngle", 0.0 );
          Draw.CDrawProperty.GetObjPropertyDouble( obj, "SweepAngle", 0.0 );
          Draw.CDrawProperty.UpdateObjPropertyPen( obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle );
          break;

        case SelvaNex.AceView.CObject.RECTANGLE:
        case SelvaNex.AceView.CObject.ELLIPSE:
        case SelvaNex.AceView.CObject.PIE:
          Draw.CDrawProperty.GetObjPropertyDouble( obj, "StartAngle", 0.0 );
          Draw.CDrawProperty.GetObjPropertyDouble( obj, "SweepAngle", 0.0 );
          Draw.CDrawProperty.GetObjPropertyBoolean( obj, "FillOn", m_document.FillOn );
          Draw.CDrawProperty.GetObjPropertyBoolean( obj, "PenOn", m_document.PenOn );
          Draw.CDrawProperty.UpdateObjPropertyBrush( obj, m_document.FillColor );
          Draw.CDrawProperty.UpdateObjPropertyPen( obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle );
          break;

        case SelvaNex.AceView.CObject.LINES:
          m_clsDraw.clsCad.UpdateObjectPointArray( obj );
          Draw.CDrawProperty.UpdateObjPropertyPen( obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle );
          break;

        case SelvaNex.AceView.CObject.POLYGON:
          m_clsDraw.clsCad.UpdateObjPropertyPolygonPointArray( obj );
          Draw.CDrawProperty.UpdateObjPropertyPen( obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle );
          Draw.CDrawProperty.UpdateObjPropertyBrush( obj, m_document.FillColor );
          break;

        case SelvaNex.AceView.CObject.POLYLINE:
          m_clsDraw.clsCad.UpdateObjPropertyPolygonPointArray( obj );
          Draw.CDrawProperty.UpdateObjPropertyPen( obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle );
          break;

        case SelvaNex.AceView.CObject.ARROW:
          m_clsDraw.clsCad.clsArrow.UpdateObjPropertyArrowPointArrays( obj );
          Draw.CDrawProperty.UpdateObjPropertyPen( obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle );
          Draw.CDrawProperty.UpdateObjPropertyBrush( obj, m_document.FillColor );
          break;

        case SelvaNex.AceView.CObject.POLYOBJECT:
          // Poly objects only have their sub-objects updated here; they take no pen or brush from
          // the Document.
          m_clsDraw.clsCad.UpdateSubObjectsForPolyObject( obj );
          break;

        case SelvaNex.AceView.CObject.GRID:
          Draw.CDrawProperty.UpdateObjPropertyPen( obj, m_document.PenColor, m_document.PenWidth, m_document.PenStyle );
          Draw.CDrawProperty.GetObjPropertyInt( obj, "HorzCells", 1 );
          Draw.CDrawProperty.GetObjPropertyInt( obj, "VertCells", 1 );
          // Grids always get Layer -1, whatever the Attrib string holds.
          obj.SetProperty( "Layer", -1 );
          break;

        case SelvaNex.AceView.CObject.STRING:
          // String, text, table row, table and image objects each have their properties updated
          // before the object itself, through their own helper in CDraw.
          m_clsDraw.clsDrawString.UpdateObjectProperties( obj );
          m_clsDraw.clsDrawString.UpdateObject( obj );
          break;
        case SelvaNex.AceView.CObject.TEXT:
          m_clsDraw.clsDrawText.UpdateObjectProperties( obj );
          m_clsDraw.clsDrawText.UpdateObject( obj );
          break;
        case SelvaNex.AceView.CObject.TABLEROW:
          m_clsDraw.clsDrawTableRow.UpdateObjectProperties( obj );
          m_clsDraw.clsDrawTableRow.UpdateObject( obj );
          break;
        case SelvaNex.AceView.CObject.TABLE:
          m_clsDraw.clsDrawTable.UpdateObjectProperties( obj );
          m_clsDraw.clsDrawTable.UpdateObject( obj );
          break;
        case SelvaNex.AceView.CObject.IMAGE:
          m_clsDraw.clsImage.UpdateObjectProperties( obj );
          m_clsDraw.clsImage.UpdateObject( obj );
          break;
      }
    }
  }
}
