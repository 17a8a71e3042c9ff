/*
 * Keeps a document's pages in order inside one CObjectMaster, with one named entry per page and
 * the CPage stored under keyword "keyObject" of section "secData". Page indexes are positions in
 * that list, and each is turned into an entry name with GetObjectName before the keyword lookup.
 */
using System;
using GalneVia;

namespace GalneVia.Doc
{
  internal class CPages
  {
    private GalneVia.OM.CObjectMaster m_omPageList;

    public CPages()
    {
      m_omPageList = new GalneVia.OM.CObjectMaster();
    }
    
    public CPages Clone()
    {
      CPages pages2 = new CPages();
      pages2.m_omPageList = m_omPageList.Clone();
      return pages2;
    }

    public GalneVia.OM.CObjectMaster omPageList
    {
      get
      {
        return m_omPageList;
      }
    }

    public int GetPageCount()
    {
      return m_omPageList.Count();
    }
    /// <summary>
    /// Does no range check, unlike GetPage and RemovePage; CDoc.StorePage checks the index before
    /// calling it.
    /// </summary>
    public void SetPage( int pageIndex, SelvaNex.AceView.CPage page )
    {
      string name = m_omPageList.GetObjectName( pageIndex );
      m_omPageList.SetKeywordValue( name, "secData", "keyObject", page );
    }

    public void AddPage( string name, SelvaNex.AceView.CPage page )
    {
      m_omPageList.AddObject( name, "" );
      m_omPageList.AddKeyword( name, "secData", "keyObject", page );
    }

    public void RemovePage( int index )
    {
      if ( index >= 0 && index < GetPageCount() ) {
        m_omPageList.RemoveObject( index );
      }
    }

    public void Clear()
    {
      m_omPageList.RemoveAllObjects();
    }
    public SelvaNex.AceView.CPage GetPage( int pageIndex )
    {
			if ( pageIndex < 0 || pageIndex >= GetPageCount() ) {
				return null;
			}
      string name = m_omPageList.GetObjectName( pageIndex );
      return (SelvaNex.AceView.CPage)m_omPageList.GetKeywordValue( name, "secData", "keyObject" );
    }

		/// <summary>
		/// Searches each page's PageName property in order and returns the first match, or -1 when
		/// there are no pages or none match.
		/// </summary>
		public int GetPageIndexFromName( string name )
		{
		  int pageCount = GetPageCount();
			if ( pageCount == 0 ) {
				return -1;
			}
			for ( int i = 0; i < pageCount; i++ ) {
				string name2 = (string)GetPageProperty( i, "PageName" );
				if ( name2.CompareTo( name ) == 0 ) {
				  return i;
				}
			}
			return -1;
		}
		
    /// <summary>
    /// Needs an index in range; otherwise GetPage returns null and the property call is made on
    /// null.
    /// </summary>
    public object GetPageProperty( int index, string key )
    {
      SelvaNex.AceView.CPage page = GetPage( index );
      return page.GetProperty( key );
    }

    public void SetPageProperty( int index, string key, object val )
    {
      SelvaNex.AceView.CPage page = GetPage( index );
      page.SetProperty( key, val );
    }
  }
}
