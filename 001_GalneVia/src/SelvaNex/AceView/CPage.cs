/*
 * Holds one page: its attribute string, a property map parsed from that string, and an ordered
 * list of named CObjects. Each object is an entry in m_omObjectList whose value is its type code
 * as text, and whose "secData"/"keyObject" keyword holds the CObject itself. Objects built from
 * raw strings go through AddObject, which decodes CCD tokens, names the object if needed, and
 * skips duplicate and excluded objects.
 */
using System;

namespace SelvaNex.AceView
{
  public class CPage
  {
    private string m_attrib;
		// Store this property.
    private GalneVia.OM.CObjectMaster m_om;
    private GalneVia.OM.CObjectMaster m_omObjectList;

    internal CPage()
    {
			m_attrib = "";
      m_om = new GalneVia.OM.CObjectMaster();
			m_om.AddObject( "namObject", "" );
			m_omObjectList = new GalneVia.OM.CObjectMaster();
    }

    /// <summary>
    /// m_om is created before SetAttrib because SetAttrib writes the parsed properties into it; the
    /// object list is stored as given.
    /// </summary>
    internal CPage( string attrib, GalneVia.OM.CObjectMaster objectList )
    {
			m_om = new GalneVia.OM.CObjectMaster();
			m_om.AddObject( "namObject", "" );
			
			m_attrib = attrib;
      m_omObjectList = objectList;
			SetAttrib( attrib, false );
    }

    internal GalneVia.OM.CObjectMaster omPageAttrib
    {
			get
			{
				return m_om;
			}
			set
			{
				m_om = value;
			}
    }

    internal CPage Clone()
    {
      CPage copy = new CPage();
			copy.m_attrib = m_attrib;
      copy.m_om = m_om.Clone();
      copy.m_omObjectList = m_omObjectList.Clone();
      return copy;
    }

    internal GalneVia.OM.CObjectMaster omObjectList
    {
			get
			{
				return m_omObjectList;
			}
			set
			{
				m_omObjectList = value;
			}
    }

    /// <summary>
    /// Setting this only replaces the string; the parsed properties in m_om are rebuilt only by
    /// SetAttrib.
    /// </summary>
    public string PageAttrib
    {
      get
      {
        return m_attrib;
      }
      set
      {
        m_attrib = value;
      }
    }
    /// <summary>
    /// With bMerge, the pairs are set into the existing "secProp" section, keeping keys the new
    /// string lacks. Without it, the section is removed and rebuilt from the string alone.
    /// </summary>
    public void SetAttrib( string attrib, bool bMerge )
    {
      m_attrib = attrib;
      if ( bMerge ) {
        GalneVia.Doc.DocUtil.OMSetKeywords( m_om, "namObject", "secProp",
			                                                  attrib, ";", "=" );
			}
			else {
			  m_om.RemoveSection( "namObject", "secProp" );
        GalneVia.Doc.DocUtil.OMAddKeywords( m_om, "namObject", "secProp",
			                                                  attrib, ";", "=" );
			}
    }

    public object GetProperty( string key )
    {
      return m_om.GetKeywordValue( "namObject", "secProp", key );
    }
    
    public void SetProperty( string key, object val )
    {
      m_om.SetKeywordValue( "namObject", "secProp", key, val );
    }

    /// <summary>
    /// Decodes the ACK, NAK and SYN tokens back to line feeds, quotes and tabs in the data, format
    /// and attribute text before the object parses its attributes.
    /// </summary>
    internal CObject NewObject( string n, int t, double x, double y, double w, double h,
                                    string d, string f, string a )
    {
      d = GalneVia.Doc.CCD.ReplaceTokens( d );
      f = GalneVia.Doc.CCD.ReplaceTokens( f );
      a = GalneVia.Doc.CCD.ReplaceTokens( a );
		
			return new CObject( n, t, x, y, w, h, d, f, a );
    }
    
    public CObject AddObject( CObject obj )
    {
			int type = obj.Type;
      string name = obj.Name;
      string keyValue = "" + type;
      m_omObjectList.AddObject( name, keyValue );
      m_omObjectList.AddKeyword( name, "secData", "keyObject", obj );
      return obj;
    }

    /// <summary>
    /// An empty name is replaced by the Name value in the attribute string, or by a unique name for
    /// this list when that value is absent. A name already in the list returns the existing object
    /// unchanged. An object whose Excluded property is true is built and returned but never added,
    /// so GetObject cannot find it later.
    /// </summary>
    internal CObject AddObject( string n, int t, double x, double y,
																				double w, double h,
                                        string d, string f, string a )
    {
      if ( n == "" ) {
        n = GalneVia.Doc.DocUtil.GetAttribString2( a, "Name",
												                            GalneVia.Doc.DocUtil.OMGetUniqueName( m_omObjectList ) );
      }
      if ( m_omObjectList.IsObjectPresent( n ) ) {
        return GetObject( n );
      }
      CObject obj = NewObject( n, t, x, y, w, h, d, f, a );
      
      if ( Generic.Util.CString.ToBoolean( obj.GetProperty( "Excluded", false ) ) ) {
        return obj;
      }
      return AddObject( obj );
    }

    /// <summary>
    /// Empties the object list and the attribute string; m_om keeps its parsed properties.
    /// </summary>
    public void Clear()
    {
      if ( m_omObjectList != null ) {
        m_omObjectList.RemoveAllObjects();
      }
      m_attrib = "";
    }

    public CObject GetObject( string name )
    {
      if ( ! m_omObjectList.IsKeywordPresent( name, "secData", "keyObject" ) ) {
        return null;
      }
      return (CObject)m_omObjectList.GetKeywordValue( name, "secData", "keyObject" );
    }
    public int GetObjectCount()
    {
      return m_omObjectList.Count();
    }
    public int GetObjectIndex( string name )
    {
      return m_omObjectList.GetObjectIndex( name );
    }
    public bool ObjectExists( string name )
    {
      return m_omObjectList.IsObjectPresent( name );
    }

    public string GetObjectName( int index )
    {
      return m_omObjectList.GetObjectName( index );
    }

    public void SetObjectName( string name, string name2 )
    {
      m_omObjectList.SetObjectName( name, name2 );
    }
    
    public void RemoveObject( string name )
    {
      m_omObjectList.RemoveObject( name );
    }
    /// <summary>
    /// Moves the entry to position 0 of the list by removing and reinserting its data; BringToFront
    /// moves it to the end instead. Unknown names are ignored.
    /// </summary>
    public void SendToBack( string name )
    {
      if ( ! m_omObjectList.IsObjectPresent( name ) ) {
        return;
      }
      GalneVia.OM.COMObject objectData = m_omObjectList.GetObject( name );
      m_omObjectList.RemoveObject( name );
      m_omObjectList.InsertObject( name, objectData, 0 );
    }
    public void BringToFront( string name )
    {
      if ( ! m_omObjectList.IsObjectPresent( name ) ) {
        return;
      }
      GalneVia.OM.COMObject objectData = m_omObjectList.GetObject( name );
      m_omObjectList.RemoveObject( name );
      m_omObjectList.AddObject2( objectData, name );
    }
  }
}
