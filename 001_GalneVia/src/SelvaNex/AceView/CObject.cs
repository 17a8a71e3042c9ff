/*
 * Represents one drawable item on a page: its name, type code, position, size, and data, format
 * and attribute strings. The attribute string is split on ";" and "=" into key=value pairs and
 * parsed into a property map under section "secProp". Section "secRender" holds properties that
 * are set in memory only. The full constructor builds the map, and UpdateAttrib rebuilds "secProp"
 * from Attrib. CPage.AddObject and CDoc.UpdateObject both rely on these properties.
 */
using System;
using GalneVia.Doc;

namespace SelvaNex.AceView
{
	public class CObject
	{
		// Object types.
		internal const int LINE = 1;
		internal const int RECTANGLE = 2;
		internal const int ELLIPSE = 4;
		internal const int ARC = 5;
		internal const int PIE = 6;
		internal const int POLYGON = 7;
		internal const int POLYLINE = 8;
		internal const int LINES = 9;
		internal const int ARROW = 10;
		internal const int POLYOBJECT = 11;
		internal const int GRID = 13;
		internal const int IMAGE = 15;
		internal const int HORZLINE = 16;
		internal const int VERTLINE = 17;
		internal const int STRING = 20;
    internal const int TEXT = 21;
    internal const int TABLEROW = 25;
    internal const int TABLE = 26;
		internal const int FILE = 51;
		internal const int META = 52;
		internal const int SCRIPT = 53;
		internal const int CUSTOM = 100;
		// Designer-only types, not in Types: the canvas gives them their own handle masks.
		internal const int BarCode = 30;
		internal const int Barcode2D = 31;
		internal const int AbsolutePageNo = 40;
		
		/// <summary>
		/// Mirrors the public type codes; the designer-only codes above have no member here, so
		/// casting them to Types gives unnamed values.
		/// </summary>
		public enum Types
		{
			Line=LINE,
			Rectangle=RECTANGLE,
			Ellipse=ELLIPSE,
			Arc=ARC,
			Pie=PIE,
			Polygon=POLYGON,
			Polyline=POLYLINE,
			Lines=LINES,
			Arrow=ARROW,
			PolyObject=POLYOBJECT,
			Grid=GRID,
			Image=IMAGE,
			HorzLine=HORZLINE,
			VertLine=VERTLINE,
			String=STRING,
			Text=TEXT,
			TableRow=TABLEROW,
			Table=TABLE,
			File=FILE,
			Meta=META,
			Script=SCRIPT,
			Custom=CUSTOM,
		}
		
		/// <summary>
		/// Stays null after the parameterless constructor; Clone and ShallowClone set it, and every
		/// property method needs it set.
		/// </summary>
		private GalneVia.OM.CObjectMaster m_om;

    public string Name;
    public int Type;
    public double X, Y;
    public double W, H;
    public string Data;
    public string Format;
    public string Attrib;

    public CObject()
		{
		}

    public CObject( string n, int t,
		                double x, double y, double w, double h, 
		                string d, string f, string a )
    {
      Name = n;
      Type = t;
      X = x;
      Y = y;
      W = w;
      H = h;
      Data = d;
      Format = f;
      Attrib = a;
      
      NewAttribOM();
      UpdateAttrib();
    }

		/// <summary>
		/// Every property lives under the single entry "namObject", so the map must hold that entry
		/// before UpdateAttrib or any Set call.
		/// </summary>
		void NewAttribOM()
		{
			m_om = new GalneVia.OM.CObjectMaster();
			m_om.AddObject( "namObject", "" );
		}
		
    internal CObject Clone()
    {
      CObject copy = new CObject();
      copy.Name = Name;
      copy.Type = Type;
      copy.X = X;
      copy.Y = Y;
      copy.W = W;
      copy.H = H;
      copy.Data = Data;
      copy.Format = Format;
      copy.Attrib = Attrib;
      copy.m_om = this.m_om.Clone();
      return copy;
    }
		/// <summary>
		/// Copies the fields but starts an empty property map, so the copy has no parsed properties
		/// until UpdateAttrib is called on it.
		/// </summary>
		public CObject ShallowClone()
		// Create a new shallow-copy of the current object.
		// This object is for temporary draw use only.
    {
      CObject copy = new CObject();
      copy.Name = Name;
      copy.Type = Type;
      copy.X = X;
      copy.Y = Y;
      copy.W = W;
      copy.H = H;
      copy.Data = Data;
      copy.Format = Format;
      copy.Attrib = Attrib;
      copy.NewAttribOM();
      return copy;
    }
    /// <summary>
    /// Gives the bottom edge: Y 10 with H 5 gives 15.
    /// </summary>
    public double Y2
    {
      get
      {
        return Y + H;
      }
    }
		
    /// <summary>
    /// Removes the whole "secProp" section before reparsing, so a property set with SetProperty
    /// survives only if Attrib also holds it; "secRender" is left alone.
    /// </summary>
    internal void UpdateAttrib()
    {
			m_om.RemoveSection( "namObject", "secProp" );
      GalneVia.Doc.DocUtil.OMAddKeywords( m_om, "namObject", "secProp",
			                                                    Attrib, ";", "=" );
    }
		
    public bool PropertyExists( string key )
    {
      return m_om.IsKeywordPresent( "namObject", "secProp", key );
    }

    public object GetProperty( string key )
    {
      return m_om.GetKeywordValue( "namObject", "secProp", key );
    }

    /// <summary>
    /// Checks presence first, so an absent key returns defaultValue instead of whatever
    /// GetKeywordValue gives for a missing keyword.
    /// </summary>
    public object GetProperty( string key, object defaultValue )
    {
      if ( ! PropertyExists( key ) ) {
        return defaultValue;
      }
      return m_om.GetKeywordValue( "namObject", "secProp", key );
    }

		public void SetProperty( string key, object val )
		{
			m_om.SetKeywordValue( "namObject", "secProp", key, val );
		}
		
		public bool MemPropertyExists( string key )
		{
			return m_om.IsKeywordPresent( "namObject", "secRender", key );
		}
		
    public object GetMemProperty( string key )
    {
			return m_om.GetKeywordValue( "namObject", "secRender", key );
    }

		public void SetMemProperty( string key, object val )
		{
			m_om.SetKeywordValue( "namObject", "secRender", key, val );
		}

    internal GalneVia.OM.CObjectMaster omAttrib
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
	}
}
