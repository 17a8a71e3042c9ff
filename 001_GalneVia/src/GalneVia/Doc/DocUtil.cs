using System.Collections.Specialized;
using Generic.Util;
using GalneVia.OM;
using GalneVia.Util;

namespace GalneVia.Doc
{
	/// <summary>
	/// Reads values from attribute strings such as "FontSize=18;FontBold=1", and copies such
	/// strings into an object store as string keywords.
	/// </summary>
	internal class DocUtil
	{
		/// <summary>
		/// Names and values are trimmed. An absent key or an empty value gives defaultVal. When a
		/// key appears twice the later pair wins, as it does in the store OMAddKeywords fills.
		/// </summary>
		public static string GetAttribString2( string attrib, string key, string defaultVal )
		{
			StringCollection nameList = new StringCollection();
			StringCollection valueList = new StringCollection();
			CStringUtil.GetAttribList( attrib, ";", "=", nameList, valueList );

			for ( int i = nameList.Count - 1; i >= 0; i-- ) {
				if ( nameList[i] == key ) {
					if ( valueList[i] == "" ) {
						return defaultVal;
					}
					return valueList[i];
				}
			}
			return defaultVal;
		}

		public static int GetAttribInt2( string attrib, string key, int defaultVal )
		{
			return CConv.StringToInteger( GetAttribString2( attrib, key, "" ), defaultVal );
		}

		public static double GetAttribDouble2( string attrib, string key, double defaultVal )
		{
			return CConv.StringToDouble( GetAttribString2( attrib, key, "" ), defaultVal );
		}

		/// <summary>
		/// "1" and "true" in any case give true, any other value false.
		/// </summary>
		public static bool GetAttribBoolean2( string attrib, string key, bool defaultVal )
		{
			string s = GetAttribString2( attrib, key, "" );
			if ( s == "" ) {
				return defaultVal;
			}
			return s == "1" || s.ToLower() == "true";
		}

		/// <summary>
		/// Each pair with a name becomes a string keyword; segments without a name are skipped.
		/// </summary>
		public static void OMAddKeywords( CObjectMaster om, string objName, string secName,
		                                  string attrib, string token1, string token2 )
		{
			StringCollection nameList = new StringCollection();
			StringCollection valueList = new StringCollection();
			CStringUtil.GetAttribList( attrib, token1, token2, nameList, valueList );

			for ( int i = 0; i < nameList.Count; i++ ) {
				if ( nameList[i] != "" ) {
					om.AddKeyword( objName, secName, nameList[i], valueList[i] );
				}
			}
		}

		/// <summary>
		/// The pairs set over the keywords already there, which AddKeyword does.
		/// </summary>
		public static void OMSetKeywords( CObjectMaster om, string objName, string secName,
		                                  string attrib, string token1, string token2 )
		{
			OMAddKeywords( om, objName, secName, attrib, token1, token2 );
		}

		/// <summary>
		/// "Object" and a number, starting at the object count plus one.
		/// </summary>
		public static string OMGetUniqueName( CObjectMaster om )
		{
			int n = om.Count() + 1;
			string name = "Object" + n;
			while ( om.IsObjectPresent( name ) ) {
				n++;
				name = "Object" + n;
			}
			return name;
		}
	}
}
