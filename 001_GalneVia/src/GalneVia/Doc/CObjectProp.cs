/*
 * Holds per-object layout settings with these defaults: aspect ratio kept, alignment 0, no border,
 * zero margins and rotation, no page advance, and "|" and ";" as table column and row separators.
 * Each property reads and writes its field directly, with no range or null checks.
 */
using Generic.Util;

namespace GalneVia.Doc
{
	internal class CObjectProp
	{
	  bool m_keepAspectRatio = true;
	  /// <summary>
	  /// Alignment is a bare int; this class gives no meaning to its values and starts it at 0.
	  /// </summary>
	  int m_align = 0;
    bool m_objectBorderOn = false;
    double m_objectMarginBottom = 0.0;
    double m_objectMarginLeft = 0.0;
    double m_objectMarginRight = 0.0;
    double m_objectMarginTop = 0.0;
    double m_objectRotation = 0.0;
    bool m_pageAdvance = false;
    string m_tableSepCol = "|";
    string m_tableSepRow = ";";
			
		internal CObjectProp()
		{
		}
		
		internal bool KeepAspectRatio
		{
			get
			{
				return m_keepAspectRatio;
			}
			set
			{
				m_keepAspectRatio = value;
			}
		}
			
		internal int Align
		{
			get
			{
				return m_align;
			}
			set
			{
				m_align = value;
			}
		}
			
		internal bool BorderOn
		{
			get
			{
				return m_objectBorderOn;
			}
			set
			{
				m_objectBorderOn = value;
			}
		}
		
    internal double ObjectMarginBottom
    {
			get
			{
				return m_objectMarginBottom;
			}
 			set
			{
				m_objectMarginBottom = value;
			}
    }
    
    internal double ObjectMarginLeft
    {
			get
			{
				return m_objectMarginLeft;
			}
 			set
			{
				m_objectMarginLeft = value;
			}
    }
    
    internal double ObjectMarginRight
    {
			get
			{
				return m_objectMarginRight;
			}
 			set
			{
				m_objectMarginRight = value;
			}
    }
    
    internal double ObjectMarginTop
    {
			get
			{
				return m_objectMarginTop;
			}
 			set
			{
				m_objectMarginTop = value;
			}
    }
    
    internal double Rotation
    {
			get
			{
				return m_objectRotation;
			}
 			set
			{
				m_objectRotation = value;
			}
    }
    
    internal bool PageAdvance
    {
			get
			{
				return m_pageAdvance;
			}
 			set
			{
				m_pageAdvance = value;
			}
    }
    
    /// <summary>
    /// Any string is accepted here, including null or one equal to TableSepRow; nothing in this
    /// class keeps the two separators apart.
    /// </summary>
    internal string TableSepCol
    {
			get
			{
				return m_tableSepCol;
			}
			set
			{
				m_tableSepCol = value;
			}
    }
    
    internal string TableSepRow
    {
			get
			{
				return m_tableSepRow;
			}
			set
			{
				m_tableSepRow = value;
			}
    }
  }
}
