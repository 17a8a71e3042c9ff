using System;
using System.Collections;
using System.Drawing;
using GalneVia.Doc;
using GalneVia.Draw;

namespace SelvaNex.AceView
{
	public enum PageOrientationEnum
	{
		Portrait = 0,
		Landscape = 1
	}

	/// <summary>
	/// A document of pages. Drawing calls build objects on the buffer page, the page being drawn
	/// or edited; StorePage keeps it in the page list. Page units have their origin at the
	/// corner of the effective area, inside the margins.
	/// </summary>
	public class Document
	{
		public const int ALIGN_LEFT = 0;
		public const int ALIGN_CENTER = 1;
		public const int ALIGN_RIGHT = 2;

		private CDoc m_clsDoc;
		private CObjectProp m_op = new CObjectProp();
		private Hashtable m_properties = new Hashtable();
		private int m_pageIndex = 0;
		private double m_unit = 100;

		public double PageWidth = 850;
		public double PageHeight = 1100;
		public double MarginLeft = 50;
		public double MarginTop = 50;
		public double MarginRight = 50;
		public double MarginBottom = 50;
		public int Orientation = 0;
		public bool PixelMode = false;
		public int ScreenUnit = GalneVia.View.VC.SCREEN_RESOLUTION;
		public string Tag = "";
		public double ScaleX = 1;
		public double ScaleY = 1;
		public double TranslationX = 0;
		public double TranslationY = 0;
		public Color PenColor = Color.Black;
		public double PenWidth = 1;
		public int PenStyle = 0;
		public bool PenOn = true;
		public Color FillColor = Color.White;
		public int FillStyle = 0;
		public bool FillOn = false;
		public Color TextColor = Color.Black;
		public double LineSpace = 1;
		public string FontName = "Arial";
		public double FontSize = 10;
		public bool FontBold = false;
		public bool FontItalic = false;
		public bool FontUnderline = false;
		public bool FontStrikeout = false;

		public Document()
		{
			m_clsDoc = new CDoc( this );
		}

		internal CObjectProp OP
		{
			get { return m_op; }
		}

		/// <summary>
		/// Units per inch; text is measured at this resolution.
		/// </summary>
		public double Unit
		{
			get { return m_unit; }
			set
			{
				m_unit = value;
				CStringCalc.SetNewGraphics( value );
			}
		}

		public object GetProperty( string key )
		{
			return m_properties[key];
		}

		public void SetProperty( string key, object val )
		{
			m_properties[key] = val;
		}

		#region Events
		public event GalneVia.Message.CMessage.DrawPageBeginEvent DrawPageBegin
		{
			add { m_clsDoc.clsMessage.DrawPageBegin += value; }
			remove { m_clsDoc.clsMessage.DrawPageBegin -= value; }
		}

		public event GalneVia.Message.CMessage.DrawPageEndEvent DrawPageEnd
		{
			add { m_clsDoc.clsMessage.DrawPageEnd += value; }
			remove { m_clsDoc.clsMessage.DrawPageEnd -= value; }
		}

		public event GalneVia.Message.CMessage.DrawObjectBeginEvent DrawObjectBegin
		{
			add { m_clsDoc.clsMessage.DrawObjectBegin += value; }
			remove { m_clsDoc.clsMessage.DrawObjectBegin -= value; }
		}
		#endregion

		#region Pages
		/// <summary>
		/// Setting it loads that page into the buffer; the page being left is not stored.
		/// </summary>
		public int PageIndex
		{
			get { return m_pageIndex; }
			set { m_clsDoc.SetPageIndex( value ); }
		}

		internal void SetPageIndex( int pageIndex )
		{
			m_pageIndex = pageIndex;
		}

		public int PageCount
		{
			get { return m_clsDoc.Pages.GetPageCount(); }
		}

		public void StorePage()
		{
			m_clsDoc.StorePage();
		}

		public void Clear()
		{
			m_clsDoc.Clear();
			m_pageIndex = 0;
		}

		public void SetPageAttrib( string attrib )
		{
			m_clsDoc.BufferPage.SetAttrib( attrib, false );
		}

		public void RemovePage( int index )
		{
			m_clsDoc.Pages.RemovePage( index );
		}

		public double EffectivePageWidth
		{
			get
			{
				double w, h;
				m_clsDoc.GetEffectivePageSize( out w, out h );
				return w;
			}
		}

		public double EffectivePageHeight
		{
			get
			{
				double w, h;
				m_clsDoc.GetEffectivePageSize( out w, out h );
				return h;
			}
		}

		/// <summary>
		/// The buffer page's size in units, its attributes over the document's; landscape swaps
		/// width and height.
		/// </summary>
		public void GetPageSize( out double width, out double height )
		{
			m_clsDoc.clsDraw.clsDrawPageProp.GetPageSize( m_clsDoc.BufferPage.PageAttrib, out width, out height );
		}
		#endregion

		#region Objects
		public CObject AddObject( string name, int type, double x, double y, double w, double h,
		                          string data, string format, string attrib )
		{
			CObject obj = m_clsDoc.BufferPage.AddObject( name, type, x, y, w, h, data, format, attrib );
			m_clsDoc.UpdateObject( obj, false );
			return obj;
		}

		public CObject AddObject( CObject obj )
		{
			return m_clsDoc.BufferPage.AddObject( obj );
		}

		/// <summary>
		/// Built and laid out but not added; an empty name takes the Name attribute or a new
		/// unique name.
		/// </summary>
		public CObject NewObject( string name, int type, double x, double y, double w, double h,
		                          string data, string format, string attrib )
		{
			if ( name == "" ) {
				name = DocUtil.GetAttribString2( attrib, "Name",
				                                 DocUtil.OMGetUniqueName( m_clsDoc.BufferPage.omObjectList ) );
			}
			CObject obj = m_clsDoc.BufferPage.NewObject( name, type, x, y, w, h, data, format, attrib );
			m_clsDoc.UpdateObject( obj, false );
			return obj;
		}

		/// <summary>
		/// Attrib is parsed again, so edits to it take effect.
		/// </summary>
		public void UpdateObject( CObject obj )
		{
			m_clsDoc.UpdateObject( obj, true );
		}

		public CObject GetObject( int index )
		{
			return GetObject( GetObjectName( index ) );
		}

		public CObject GetObject( string name )
		{
			return m_clsDoc.BufferPage.GetObject( name );
		}

		public int GetObjectCount()
		{
			return m_clsDoc.BufferPage.GetObjectCount();
		}

		public int GetObjectIndex( string name )
		{
			return m_clsDoc.BufferPage.GetObjectIndex( name );
		}

		public string GetObjectName( int index )
		{
			return m_clsDoc.BufferPage.GetObjectName( index );
		}

		public bool ObjectExists( string name )
		{
			return m_clsDoc.BufferPage.ObjectExists( name );
		}

		public void SetObjectName( string name, string name2 )
		{
			CObject obj = GetObject( name );
			m_clsDoc.BufferPage.SetObjectName( name, name2 );
			if ( obj != null ) {
				obj.Name = name2;
			}
		}

		public void RemoveObject( string name )
		{
			m_clsDoc.BufferPage.RemoveObject( name );
		}

		public void SendToBack( string name )
		{
			m_clsDoc.BufferPage.SendToBack( name );
		}

		public void BringToFront( string name )
		{
			m_clsDoc.BufferPage.BringToFront( name );
		}
		#endregion

		#region Drawing calls
		/// <summary>
		/// Builds and lays out an object, then adds it unless its Excluded property is true.
		/// </summary>
		private CObject DrawObject( int type, double x, double y, double w, double h,
		                            string data, string format, string attrib )
		{
			return AddUnlessExcluded( NewObject( "", type, x, y, w, h, data, format, attrib ) );
		}

		/// <summary>
		/// An object whose Excluded property is true is returned without being added.
		/// </summary>
		private CObject AddUnlessExcluded( CObject obj )
		{
			if ( Generic.Util.CString.ToBoolean( obj.GetProperty( "Excluded", false ) ) ) {
				return obj;
			}
			return AddObject( obj );
		}

		/// <summary>
		/// x is the left edge, the centre or the right edge of the text for Align 0, 1 and 2.
		/// </summary>
		public CObject DrawString( double x, double y, string text, string attrib )
		{
			CObject obj = NewObject( "", CObject.STRING, x, y, 0, 0, text, "", attrib );
			int align = CDrawProperty.GetObjPropertyInt( obj, "Align", m_op.Align );
			if ( align == ALIGN_CENTER ) {
				obj.X = x - obj.W / 2;
			}
			else if ( align == ALIGN_RIGHT ) {
				obj.X = x - obj.W;
			}
			return AddUnlessExcluded( obj );
		}

		public CObject DrawString( double x, double y, string text )
		{
			return DrawString( x, y, text, "" );
		}

		public CObject DrawText( double x, double y, double w, string text, string attrib )
		{
			return DrawObject( CObject.TEXT, x, y, w, 0, text, "", attrib );
		}

		public CObject DrawLine( double x1, double y1, double x2, double y2, string attrib )
		{
			return DrawObject( CObject.LINE, x1, y1, x2 - x1, y2 - y1, "", "", attrib );
		}

		public CObject DrawLine( double x1, double y1, double x2, double y2 )
		{
			return DrawLine( x1, y1, x2, y2, "" );
		}

		public CObject DrawRectangle( double x, double y, double w, double h, string attrib )
		{
			return DrawObject( CObject.RECTANGLE, x, y, w, h, "", "", attrib );
		}

		/// <summary>
		/// The head is at x2, y2.
		/// </summary>
		public CObject DrawArrow( double x1, double y1, double x2, double y2, string attrib )
		{
			return DrawObject( CObject.ARROW, x1, y1, x2 - x1, y2 - y1, "", "", attrib );
		}

		public CObject DrawImage( double x, double y, double w, double h, string data, string attrib )
		{
			return DrawObject( CObject.IMAGE, x, y, w, h, data, "", attrib );
		}

		public CObject DrawTable( double x, double y, string data, string format, string attrib )
		{
			return DrawObject( CObject.TABLE, x, y, 0, 0, data, format, attrib );
		}

		public CObject DrawTableRow( double x, double y, string data, string format, string attrib )
		{
			return DrawObject( CObject.TABLEROW, x, y, 0, 0, data, format, attrib );
		}

		public CObject DrawGrid( double x, double y, double w, double h, string attrib )
		{
			return DrawObject( CObject.GRID, x, y, w, h, "", "", attrib );
		}

		/// <summary>
		/// Draws an ellipse at once on g, which is already in page units; nothing is added.
		/// </summary>
		public void DrawEllipse( Graphics g, double x, double y, double w, double h, string attrib )
		{
			RenderObject( g, NewObject( "", CObject.ELLIPSE, x, y, w, h, "", "", attrib ) );
		}

		public void DrawArc( Graphics g, double x, double y, double w, double h, string attrib )
		{
			RenderObject( g, NewObject( "", CObject.ARC, x, y, w, h, "", "", attrib ) );
		}

		public SizeF CalcString( string text, string attrib )
		{
			CObject obj = NewObject( "", CObject.STRING, 0, 0, 0, 0, text, "", attrib );
			return new SizeF( (float)obj.W, (float)obj.H );
		}

		public CObject CalcObject( int type, double w, string data, string format, string attrib )
		{
			return NewObject( "", type, 0, 0, w, 0, data, format, attrib );
		}
		#endregion

		#region Rendering
		/// <summary>
		/// Pixels per unit on screen at the given zoom; in pixel mode a unit is a pixel.
		/// </summary>
		private double GetScreenScale( double zoom )
		{
			if ( PixelMode ) {
				return zoom / 100;
			}
			return ScreenUnit / m_unit * zoom / 100;
		}

		/// <summary>
		/// Where the buffer page's unit origin lies from the page's corner, in units, and its
		/// scale; pixel mode has no margins.
		/// </summary>
		private void GetPageOrigin( out double x, out double y, out double scaleX, out double scaleY )
		{
			string attrib = m_clsDoc.BufferPage.PageAttrib;
			x = DocUtil.GetAttribDouble2( attrib, "TranslationX", TranslationX );
			y = DocUtil.GetAttribDouble2( attrib, "TranslationY", TranslationY );
			scaleX = DocUtil.GetAttribDouble2( attrib, "ScaleX", ScaleX );
			scaleY = DocUtil.GetAttribDouble2( attrib, "ScaleY", ScaleY );
			if ( ! PixelMode ) {
				x += DocUtil.GetAttribDouble2( attrib, "MarginLeft", MarginLeft );
				y += DocUtil.GetAttribDouble2( attrib, "MarginTop", MarginTop );
			}
		}

		/// <summary>
		/// Draws the buffer page at scale pixels a unit on a new white bitmap of the page's size;
		/// print is false on screen and true for the page's own output.
		/// </summary>
		private Bitmap RenderBufferPage( double scale, bool print )
		{
			double w, h, ox, oy, sx, sy;
			GetPageSize( out w, out h );
			GetPageOrigin( out ox, out oy, out sx, out sy );
			Bitmap bmp = new Bitmap( Math.Max( 1, (int)Math.Round( w * scale ) ),
			                         Math.Max( 1, (int)Math.Round( h * scale ) ) );
			// Fonts are sized in points at Unit dots an inch, as CStringCalc measures them.
			bmp.SetResolution( (float)m_unit, (float)m_unit );
			using ( Graphics g = Graphics.FromImage( bmp ) ) {
				g.Clear( Color.White );
				g.ScaleTransform( (float)(scale * sx), (float)(scale * sy) );
				g.TranslateTransform( (float)(ox / sx), (float)(oy / sy) );
				m_clsDoc.clsDraw.RenderPage( g, m_clsDoc.BufferPage, m_pageIndex, print );
			}
			return bmp;
		}

		public Bitmap GetPreviewBitmap( double zoom )
		{
			return RenderBufferPage( GetScreenScale( zoom ), false );
		}

		/// <summary>
		/// The page drawn widthInPixels wide, for saving as a picture: as printed, without what
		/// is drawn on screen only.
		/// </summary>
		public Bitmap GetPageBitmap( int widthInPixels )
		{
			double w, h;
			GetPageSize( out w, out h );
			return RenderBufferPage( widthInPixels / w, true );
		}

		/// <summary>
		/// g is already in page units.
		/// </summary>
		public void RenderObject( Graphics g, CObject obj )
		{
			m_clsDoc.clsDraw.RenderObject( g, obj );
		}

		public void PrintPage( object g, int pageIndex, bool bCustomTransform, double offsetx, double offsety )
		{
			new GalneVia.Draw.CPrint( this, m_clsDoc, m_clsDoc.clsDraw ).PrintPage( g, pageIndex, bCustomTransform, offsetx, offsety );
		}

		public void PageToClient( double zoom, double xp, double yp, out double xc, out double yc )
		{
			double s = GetScreenScale( zoom ), ox, oy, sx, sy;
			GetPageOrigin( out ox, out oy, out sx, out sy );
			xc = ( xp * sx + ox ) * s;
			yc = ( yp * sy + oy ) * s;
		}

		public void ClientToPage( double zoom, double xc, double yc, out double xp, out double yp )
		{
			double s = GetScreenScale( zoom ), ox, oy, sx, sy;
			GetPageOrigin( out ox, out oy, out sx, out sy );
			xp = ( xc / s - ox ) / sx;
			yp = ( yc / s - oy ) / sy;
		}

		/// <summary>
		/// The page's size in pixels at 100 %.
		/// </summary>
		public Size GetPageScreenSize()
		{
			double w, h, s = GetScreenScale( 100 );
			GetPageSize( out w, out h );
			return new Size( (int)Math.Round( w * s ), (int)Math.Round( h * s ) );
		}

		/// <summary>
		/// The zoom at which the page, in the given orientation, is pageScreenWidth pixels wide.
		/// </summary>
		public double CalcZoom( int pageScreenWidth, int orientation )
		{
			double w = ( orientation == (int)PageOrientationEnum.Landscape ) ? PageHeight : PageWidth;
			return 100.0 * pageScreenWidth / ( w * GetScreenScale( 100 ) );
		}
		#endregion

		#region Files
		public bool LoadScript( string file )
		{
			return m_clsDoc.LoadScript( file );
		}

		public bool SaveScript( string file )
		{
			return m_clsDoc.SaveScript( file );
		}

		public bool LoadDocument( string file )
		{
			return m_clsDoc.LoadDocument( file );
		}

		public bool SaveDocument( string file )
		{
			return m_clsDoc.SaveDocument( file );
		}
		#endregion
	}
}
