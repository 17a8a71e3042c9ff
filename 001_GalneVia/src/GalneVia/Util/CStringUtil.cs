/*
 * Static helpers that split and join delimited strings, read name/value attribute strings such as
 * "a=1;b=2", parse number lists, and compute bounds and transforms of point lists. Most of the
 * splitting rests on ParseString1, which cuts a string at the first occurrence of a token.
 * StringToStringArray and StringToList append one extra token so the last item is cut like the
 * others, and the attribute, number and point helpers go through them. Number parsing falls back
 * to a default instead of throwing, so text that fails to parse becomes 0 in the arrays. These
 * methods use no fields, so they can be called in any order.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Drawing;
using System.Text;

namespace GalneVia.Util
{
	/// <summary>
	/// Summary description for CStringUtil.
	/// </summary>
	internal partial class CStringUtil
	{
		/// <summary>
		/// Replaces every occurrence of s1 with s2, case-sensitively, as StringBuilder.Replace
		/// does.
		/// </summary>
		public static string ReplaceString(string s,string s1,string s2)
		{
			StringBuilder	sb = new StringBuilder(s);

			sb.Replace(s1,s2);

			return sb.ToString();
		}

		/// <summary>
		/// Cuts s at the first occurrence of token into [text before, text after] and drops the
		/// token itself. Without a match the result is ["", s], so an empty first element alone
		/// does not show whether the token was found. Example: ("a=b;c", "=") gives ["a", "b;c"].
		/// </summary>
		public static string[]	ParseString1(string s,string token)
		{
			string[]		s1 = new string[2];
			int				index;
			string			s_found = "";
			string			s_remain = s;

			index = s.IndexOf(token);

			if(index>=0)
			{	if(index > 0)	s_found = s.Substring(0,index);
				s_remain = s.Substring(index+token.Length);
			}

			s1[0] = s_found;
			s1[1] = s_remain;

			return s1;
		}

		/// <summary>
		/// Same cut, but returns the text before the token and passes the rest out through remain.
		/// </summary>
		public static string ParseString1(string str, string token, out string remain)
		{
			string[]	sl = ParseString1(str,token);

			remain = sl[1];

			return sl[0];
		}

		/// <summary>
		/// Returns the text after the first token1, cut at the next token2, plus whatever follows
		/// that token2. If token1 is absent, the whole string is cut at token2. Example:
		/// ("x=1;y=2", "=", ";") gives ["1", "y=2"].
		/// </summary>
		public static string[]	ParseString(string s,string token1,string token2)
		{
			string[]	s1 = ParseString1(s,token1);
			string[]	s2 = ParseString1(s1[1],token2);

			return s2;
		}

		public static string ParseString(string str, string token1, string token2, out string remain)
		{
			string[]	sl = ParseString(str,token1, token2);

			remain = sl[1];

			return sl[0];
		}

		/// <summary>
		/// Reads prop from a string shaped like name=value;name=value.
		/// </summary>
		public static string GetAttribValue(string attrib,string prop)
		{	return GetAttribValue2(attrib,prop,"=",";");	}

		/// <summary>
		/// Finds prop as a substring and keeps trying later occurrences until one is followed,
		/// after trimming spaces, by token1. Returns "" when attrib is empty or no occurrence
		/// qualifies. Example: ("a=1; b = 2", "b", "=", ";") reaches "= 2;", then takes the text
		/// between "=" and ";", giving "2".
		/// </summary>
		public static string GetAttribValue2(string attrib,string prop,string token1, string token2)
		{
			string	s,s1,
					s_prop = "",
					s_found = "";
			string[]	sl;

			if(attrib.Length == 0)	return s_found;

			// Appending token2 terminates the last value, so the final pair is cut the same way as
			// the others.
			s1 = attrib + token2;

			if(s1.IndexOf(prop)< 0)	return s_found;

			while(s1.IndexOf(prop)>=0)
			{	sl = ParseString1(s1,prop);
				s1 = sl[1];
				s1 = s1.Trim();

				// Strictly longer than token1 so that at least one character follows it; the
				// appended token2 keeps this true for an empty last value such as "a=".
				if(s1.Length > token1.Length)
				{	s_prop = s1.Substring(0,token1.Length);
					if(s_prop.CompareTo(token1) == 0)	break;
				}

				// Gives up with "" once no later occurrence of prop is left to try.
				if(s1.IndexOf(prop)<0)	return s_found;
			}

			sl = ParseString(s1,token1,token2);

			s = sl[0];
			// A quoted value such as name="a;b" keeps only the text between the first two quotes.
			// A ";" inside the quotes still ends the value first, because the token2 split happens
			// before this step; the quote appended here closes such a cut value, giving "a".
			if(s.IndexOf("\"")>=0)
			{	sl = ParseString(s + "\"","\"","\"");
				s = sl[0];
			}

			// Removes spaces around the value, so " 2" becomes "2".
			s_found = s.Trim();

			return s_found;
		}

		/// <summary>
		/// Merges two attribute strings, and attrib2 wins. Pairs of attrib1 whose trimmed name
		/// appears in attrib2 are dropped, the others are rewritten as name=value;, and attrib2 is
		/// appended unchanged. Example: ("a=1;b=2", "b=3") gives "a=1;b=3".
		/// </summary>
		public static string MergeAttrib(string attrib1, string attrib2)
		{
			string	retString = "";

			StringCollection	retList1 = new StringCollection(),
								retList2 = new StringCollection(),
								retList3;

			GetAttribList(attrib1, ";", "=", retList1, retList2);
			retList3 = GetAttribNameList(attrib2, ";", "=");

			for(int i=0;i<retList1.Count;i++)
			{	string	s = retList1[i];
				if(retList3.Contains(s) == false)
					retString += s + "=" + retList2[i] + ";";
			}

			retString += attrib2;

			return retString;
		}

		/// <summary>
		/// Counts non-overlapping occurrences of token by cutting after each match from left to
		/// right. Example: ("a,b,c", ",") gives 2.
		/// </summary>
		public static int GetTokenCount(string data,string token)
		{	int		count = 0;
			string	s = data;

			while(s.IndexOf(token)>=0)
			{	count ++;

				string[]	sl;
				sl = ParseString1(s,token);
				s = sl[1];
			}
			return count;
		}

		/// <summary>
		/// Splits data at each token and keeps empty items. The appended token makes the number of
		/// items equal to the number of tokens: "a,,b" becomes "a,,b," with 3 tokens and yields
		/// ["a", "", "b"]. Empty data yields one empty string, not an empty array.
		/// </summary>
		public static string[] StringToStringArray(string data,string token)
		{
			string[]	retString;

			string	s1 = data + token;

			int		size = GetTokenCount(s1,token);

			retString = new string[size];

			string[] sl;
			for(int i=0;(s1.IndexOf(token)>=0) && (i<size);i++)
			{	sl = ParseString1(s1,token);
				s1 = sl[1];
				retString[i] = sl[0];
			}

			return retString;
		}
		/// <summary>
		/// Same split as StringToStringArray, but into a StringCollection. Input that ends in token
		/// gives an empty last item, so "a;" gives ["a", ""].
		/// </summary>
		public static StringCollection StringToList(string sIn,string token)
		{
			StringCollection retList = new StringCollection();
			string	s = sIn + token;

			string[] sl;

			while(s.IndexOf(token)>=0)
			{	sl = ParseString1(s,token);
				retList.Add(sl[0]);	
				s = sl[1];
			}
			return retList;
		}
		/// <summary>
		/// Joins items with token between them and none after the last; an empty collection gives
		/// "".
		/// </summary>
		public static string ListToString(StringCollection cIn,string token)
		{
			string	str = "";

			int		count = cIn.Count;

			for(int i=0;i<count;i++)
			{	str += cIn[i];
				if(i != count-1)	str += token;
			}

			return str;
		}
		/// <summary>
		/// Returns the trimmed name part of each token1-separated item. ParseString1 always returns
		/// two elements, so every item adds a name; an item without token2 adds "", because nothing
		/// is found before a missing token.
		/// </summary>
		public static StringCollection	GetAttribNameList(string attrib,string token1,string token2)
		{
			StringCollection tokens = StringToList(attrib,token1);
			StringCollection nameList = new StringCollection();
		
			string[]		tok;

			for(int i=0;i<tokens.Count;i++)
			{								
				string	s = tokens[i];
				tok = ParseString1(s,token2);
				if(tok.Length > 0)
					nameList.Add(tok[0].Trim());
			}
			return nameList;
		}
		/// <summary>
		/// Returns the trimmed value part of each item, in the same order as GetAttribNameList; an
		/// item without token2 gives the whole item as its value.
		/// </summary>
		public static StringCollection	GetAttribValueList(string attrib,string token1,string token2)
		{
			StringCollection tokens = StringToList(attrib,token1);
			StringCollection valueList = new StringCollection();
		
			string[]		tok;

			for(int i=0;i<tokens.Count;i++)
			{								
				string	s = tokens[i];
				tok = ParseString1(s,token2);
				if(tok.Length > 0)
					valueList.Add(tok[1].Trim());
			}
			return valueList;
		}
		/// <summary>
		/// Fills nameList and valueList in parallel, so index i in both belongs to the same item.
		/// Entries are appended to the caller's collections, which are not cleared first.
		/// </summary>
		public static void	GetAttribList(
			string attrib
			, string token1, string token2
			, StringCollection nameList
			, StringCollection valueList)
		{
			StringCollection tokens = StringToList(attrib,token1);
			string[]		tok;

			for(int i=0;i<tokens.Count;i++)
			{								
				string	s = tokens[i];
				tok = ParseString1(s,token2);
				if(tok.Length > 0)
				{
					nameList.Add(tok[0].Trim());
					valueList.Add(tok[1].Trim());
				}
			}
		}
		/// <summary>
		/// Returns the index of the first item equal to name under string.CompareTo, which compares
		/// with the current culture, or -1 if none matches. With duplicate names the first one
		/// wins.
		/// </summary>
		public static int GetIndexInList(StringCollection cIn,string name)
		{
			int	index = -1;
			for(int i=0;i<cIn.Count;i++)
			{	string	s = cIn[i];
				if(s.CompareTo(name) == 0)	{index = i;break;}
			}
			return index;
		}

		/// <summary>
		/// Returns the item at index after splitting on token, or "" when index is negative or past
		/// the last item.
		/// </summary>
		public static string GetStringItem(string sIn,string token,int index)
		{
			string		itemString = "";
			StringCollection	itemList = StringToList(sIn,token);
			int				size = itemList.Count;

			if((size>0) && (index>=0) && (index<=(size-1)))
				itemString = itemList[index];

			return itemString;
		}
		/// <summary>
		/// Unlike GetAttribValue2, this matches whole trimmed names, so "b" does not match "ab=1".
		/// Returns the value of the first pair with that name, or "" if there is none.
		/// </summary>
		public static string 	GetAttribItem(
			string attrib
			, string prop_token,string value_token
			, string itemName)
		{
			StringCollection	nameList = new StringCollection();
			StringCollection	valueList = new StringCollection();
			GetAttribList(attrib,prop_token,value_token,nameList,valueList);

			int	index = GetIndexInList(nameList,itemName);

			if(index<0)	return "";

			return valueList[index];
		}
		/// <summary>
		/// True when some item's trimmed name equals itemName exactly.
		/// </summary>
		public static bool IsAttribItemPresent (
			string attrib
			, string prop_token,string value_token
			, string itemName)
		{
			StringCollection	nameList = GetAttribNameList(attrib,prop_token,value_token);

			int	index = GetIndexInList(nameList,itemName);

			if(index<0)	return false;

			return true;
		}

		/// <summary>
		/// Takes each item enclosed by token1 and token3 and splits its content at token2 into a
		/// trimmed name and value, which are appended to the given collections. It stops once
		/// either token1 or token3 is no longer present. Example: ("[a:1][b:2]", "[", ":", "]")
		/// adds names a and b with values 1 and 2.
		/// </summary>
		public static void	StringToList2(
				string sIn
				,string token1,string token2,string token3
				, StringCollection nameList
				, StringCollection valueList)
		{
			string	sData = sIn;

			while((sData.IndexOf(token1) >= 0) && (sData.IndexOf(token3) >= 0))
			{	string	s1,s2;

				string[] sl = ParseString(sData,token1,token3);
				s1 = sl[0];
				sData = sl[1];
				sl = ParseString1(s1,token2);
				s1 = sl[0];
				s2 = sl[1];

				nameList.Add(s1.Trim());
				valueList.Add(s2.Trim());
			}

		}
		/// <summary>
		/// Shallow copy: a new collection that holds the same items in the same order.
		/// </summary>
		public static StringCollection CloneStringCollection(StringCollection c)
		{
			StringCollection	result = new StringCollection();

			for(int i=0;i<c.Count;i++)
				result.Add(c[i]);

			return result;
		}
		/// <summary>
		/// Reverse of GetAttribList. Writes keywordList[i], value_token and valueList[i] for each
		/// pair, with prop_token between pairs and none after the last. valueList must have at
		/// least as many items as keywordList.
		/// </summary>
		public static string	ListToAttrib(
			StringCollection keywordList
			, StringCollection valueList
			,string prop_token,string value_token)
		{
			string	retString = "";

			for(int i=0;i<keywordList.Count;i++)
			{	if(i != keywordList.Count-1)
					retString += keywordList[i] + value_token + valueList[i] +prop_token;
				else
					retString += keywordList[i] + value_token + valueList[i];
			}
			return retString;
		}

		/// <summary>
		/// Casts each element to string; an element that is not a string makes the cast throw
		/// InvalidCastException, and null elements stay null.
		/// </summary>
		public static StringCollection	ObjectListToStringList(ArrayList aList)
		{
			StringCollection	retString = new StringCollection();

			for(int i=0;i<aList.Count;i++)
			{	retString.Add((string)aList[i]);
			}
			return retString;
		}
		/**
		 * <summary>
		 * This function takes in a points string and does the transformation on it given a bounding rect.
		 * </summary>
		 * <remarks>
		 * This code is different from the polygon transforn points in that it takes the points as they are
		 * and then translates the points with x and y... rather than concat form
		 * </remarks>
		 * <param name="data">The coordinates of each point in the shape, separated by commas or,
		 * if there is no comma, by spaces</param>
		 * <param name="x"> The x distance by which translate the tranformed points</param>
		 * <param name="y"> The y distance by which translate the tranformed points</param>
		 * <param name="w"> The width to which the points are scaled in x direction</param>
		 * <param name="h"> The height to which the points are scaled in y direction</param>
		 * <param name="keepAspect"> if this is true then the same scale is used in both directions, taken from
		 * w and the width of the points, or from h and the height when the width is zero</param>
		 * <returns>The tranformed points double array</returns> 
		 */
		public static double[] Transform(string data, double x, double y, double w, double h,bool keepAspect)
		{
			// A comma anywhere means comma separation; otherwise the data is split on single
			// spaces, so repeated spaces give empty items that parse as 0.
			string	token = ",";
			if(data.IndexOf(token) < 0)	token = " ";

			string[] ss = StringToStringArray(data,token);
			double[]	p = StringArrayToDoubleArray(ss);

			// At least three numbers are needed, so a single point yields null; an odd trailing
			// value is ignored because n rounds down.
			if(p.Length < 3)	return null;

			int n = p.Length/2;

			if(2 * n > p.Length)	return null;
	
			if(n==0)				return null;

			// With no target size, the parsed numbers come back unscaled and untranslated.
			if(w == 0 && h == 0)	return p;

			double[]	xt = new double[n];
			double[]	yt = new double[n];
			for(int i=0;i<n;i++)
			{	xt[i] = p[2*i];
				yt[i] = p[2*i+1];
			}
			double[]	br = GetBoundingRect(xt,yt,n);
	
			double x_min, y_min, x_max, y_max;
			x_min = br[0]; y_min = br[1]; x_max =  br[2]; y_max = br[3];

			double width = x_max - x_min;
			double height = y_max - y_min;
			
			// When all points sit on one spot, there is no extent to scale from.
			if(width == 0 && height == 0)	return null;

			double	scale_x = 0, scale_y = 0;

			// Keeping the aspect takes the scale from w and the width, or from h and the height
			// when the points form a vertical line; the other target dimension is then ignored.
			if(keepAspect == true)
			{	if(width != 0)
				{											
					scale_x = w / width;
					scale_y = scale_x;
				}
				else if(height != 0)
				{	scale_y = h / height;
					scale_x = scale_y;
				}
			}
			else
			{
				// Without keepAspect, each axis needs its own extent, so a horizontal or vertical
				// line yields null.
				if(width == 0 || height == 0)	return null;
				scale_x = w / width;
				scale_y = h / height;
			}
			
			double[]	t;
			t = new double[2*n];
			// Moves the bounding box's top-left corner to (x, y) and scales from there. Example:
			// "0,0,10,5" with x=100, y=200, w=20, h=10 and no aspect gives scales 2 and 2 and
			// points (100,200) and (120,210).
			for (int i=0; i<n; i++)
			{	double x_temp, y_temp;
				x_temp = x + ((p[2*i] - x_min) * scale_x);
				y_temp = y + ((p[2*i + 1] - y_min) * scale_y);
		
				t[2*i]   = x_temp;
				t[2*i+1] = y_temp;
			}

			return t;
		}
		/// <summary>
		/// Splits data and parses each item; an item that fails to parse becomes 0.
		/// </summary>
		public static double[] StringToDoubleArray(string data,string token)
		{
			string[]	strArray = StringToStringArray(data,token);
		
			return StringArrayToDoubleArray(strArray);
		}
		/// <summary>
		/// An empty array gives null; each entry goes through StringToDouble with a default of 0.
		/// </summary>
		public static double[] StringArrayToDoubleArray( string[] strArray)
		{
			int n = strArray.Length;
			if(n==0)	return null;

			double[] p = new double[n];
			for(int i=0;i<n;i++)
			{	p[i] = StringToDouble(strArray[i],0);
			}
			return p;
		}
		public static float[] StringToFloatArray(string data,string token)
		{
			string[]	strArray = StringToStringArray(data,token);
		
			return StringArrayToFloatArray(strArray);
		}
		/// <summary>
		/// Same as the double version but narrows to float; an empty array gives null.
		/// </summary>
		public static float[] StringArrayToFloatArray( string[] strArray)
		{
			int n = strArray.Length;
			if(n==0)	return null;

			float[] p = new float[n];
			for(int i=0;i<n;i++)
			{	p[i] = StringToFloat(strArray[i],0);
			}
			return p;
		}
		public static int[] StringToIntArray(string data,string token)
		{
			string[]	strArray = StringToStringArray(data,token);
		
			return StringArrayToIntArray(strArray);
		}
		/// <summary>
		/// Entries go through StringToInteger with a default of 0, so decimals such as "1.5" become
		/// 0.
		/// </summary>
		public static int[] StringArrayToIntArray( string[] strArray)
		{
			int n = strArray.Length;
			if(n==0)	return null;

			int[] p = new int[n];
			for(int i=0;i<n;i++)
			{	p[i] = StringToInteger(strArray[i],0);
			}
			return p;
		}
		public static PointF[] StringToPoints(string data,string token)
		{
			string[]	strArray = StringToStringArray(data,token);

			return StringArrayToPoints(strArray);
		}
		/// <summary>
		/// Parses the numbers and pairs them into points; an odd count of numbers gives null.
		/// </summary>
		public static PointF[] StringArrayToPoints(string[] strArray)
		{
			return DoubleArrayToPointArray(StringArrayToDoubleArray(strArray));
		}
		/// <summary>
		/// Pairs x,y values into points. A null, empty or odd-length array gives null.
		/// </summary>
		public static PointF[] DoubleArrayToPointArray(double[] p)
		{
			if(p == null || p.Length == 0 || p.Length % 2 != 0)	return null;

			int n = p.Length/2;

			PointF[] points = new PointF[n];
			for(int i=0;i<n;i++)
			{	points[i] = new PointF((float)p[2*i], (float)p[2*i+1]);
			}
			return points;
		}
		/**
		 * <summary>
		 * This function takes in an string value reads it and converts it to a double, if the 
		 * value read is invalid it returns the default double value
		 * </summary>
		 * <param name="strValue"> the string value to be converted to a double</param>
		 * <param name="defaultVal"> the default value in case the string value passed in can not be
		 * converted to a double</param>
		 * <returns>The double value for the string argument strValue</returns>
		 */
		public static double StringToDouble(string strValue,double defaultVal)
		{
			try
			{
				return Convert.ToDouble(strValue);
			}	
			catch(Exception e)
			{	string	msg = e.Message;
			}

			return defaultVal;
		}
		public static float StringToFloat(string strValue,float defaultVal)
		{
			try
			{
				// Parsed as a double and then narrowed; values beyond float's range become
				// infinity instead of failing.
				return (float)Convert.ToDouble(strValue);
			}	
			catch(Exception e)
			{	string	msg = e.Message;
			}

			return defaultVal;
		}
		public static int StringToInteger(string strValue,int defaultVal)
		{
			try
			{
				// Only whole numbers parse: "1.5" throws FormatException, and defaultVal is
				// returned.
				return Convert.ToInt32(strValue);
			}	
			catch(Exception e)
			{	string	msg = e.Message;
			}

			return defaultVal;
		}
		/// <summary>
		/// Returns [x_min, y_min, x_max, y_max] over the first npoints entries. The extremes start
		/// from index 0, so npoints must be at least 1 and both arrays must hold at least npoints
		/// values.
		/// </summary>
		public static double[] GetBoundingRect(double[] xp, double[] yp, int npoints)
		{
			double[] p;

			double x_max, x_min, y_max, y_min;
		
			x_max = xp[0];
			x_min = xp[0];
			y_max = yp[0];
			y_min = yp[0];

			for (int i=0; i<npoints; i++)
			{
				if (xp[i] < x_min)
					x_min = xp[i];
				if (yp[i] < y_min)
					y_min = yp[i];
				if (xp[i] > x_max)
					x_max = xp[i];
				if (yp[i] > y_max)
					y_max = yp[i];
			}
			
			p = new double[4];
			p[0] = x_min;
			p[1] = y_min;
			p[2] = x_max;
			p[3] = y_max;
			
			return p;
		}
		/// <summary>
		/// Bounding box of a flat x,y list, in the same [x_min, y_min, x_max, y_max] order. Fewer
		/// than three numbers yields null, and an odd trailing value is ignored.
		/// </summary>
		public static double[]	GetBoundingRect(double[] p)
		{
			if(p.Length < 3)	return null;

			int n = p.Length/2;

			if(2 * n > p.Length)	return null;
	
			if(n==0)				return null;

			double	x_min = p[0], y_min = p[1];
			double	x_max = p[0], y_max = p[1];
		
			for (int i=0;i<n; i++)
			{	double x = p[2*i];
				double y = p[2*i+1];

				if (x < x_min)
					x_min = x;
				if (y < y_min)
					y_min = y;
				if (x > x_max)
					x_max = x;
				if (y > y_max)
					y_max = y;
			}

			double[] ret_points = new double[4];
			ret_points[0] = x_min;
			ret_points[1] = y_min;
			ret_points[2] = x_max;
			ret_points[3] = y_max;

			return ret_points;
		}
		/// <summary>
		/// Parses a delimited number list and returns its bounding box through GetBoundingRect,
		/// which yields null when fewer than three numbers result.
		/// </summary>
		public static double[]	GetBoundingRect1(string data,string token)
		{	double[] points;

			points = StringToDoubleArray(data,token);

			return GetBoundingRect(points);
		}
		/// <summary>
		/// Merges the bounds of each sub-object into one box. Sub-objects that cannot be parsed are
		/// skipped; the box starts from the first one that parses.
		/// </summary>
		public static double[] GetPolyObjectBoundingRect(string data,string token_subobject,string token_pointarray)
		{
			string[]	subobjList = StringToStringArray(data,token_subobject);
			
			if(subobjList.Length == 0)	return null;
			
			double		left = 0, top=0, right=0,bottom=0;
			bool		found = false;

			for(int i=0;i<subobjList.Length;i++)
			{	double[] p = GetBoundingRect1(subobjList[i],token_pointarray);

				if(p != null)
				{	if(!found)
					{	found = true;
						left = p[0];
						top = p[1];
						right = p[2];
						bottom = p[3];
					}
					else
					{	
						if(left > p[0])		left = p[0];
						if(top > p[1])		top = p[1];
						if(right < p[2])	right = p[2];
						if(bottom < p[3])	bottom = p[3];
					}
				}
			}

			// If no sub-object parsed, found stays false and the result is all zeros, not null.
			double[]	result = new double[4];
		
			result[0] = left;
			result[1] = top;
			result[2] = right;
			result[3] = bottom;

			return result;
		}
		/// <summary>
		/// Transforms each x,y pair of p in place with TransformPoint and returns the same array;
		/// an odd trailing value is left unchanged. A null array or one with fewer than two values
		/// yields null.
		/// </summary>
		public static double[] TransformPolygonArrayToArray(
			double[] p
			,double currentX
			,double currentY
			,double objectScaleX
			,double objectScaleY
			,double objectRotation
			,double objectTranslationX
			,double objectTranslationY
			, string token)
		{
			double[] xy;

			if(p==null)	return null;

			int n = p.Length/2;
			if(n == 0)	return null;

			for(int i=0;i<n;i++)
			{	xy = TransformPoint(p[2 * i], p[2 * i + 1], currentX, currentY, objectScaleX, objectScaleY, objectRotation, objectTranslationX, objectTranslationY);
				p[2 * i] = xy[0];
				p[2 * i + 1] = xy[1];
			}

			return p;
		}
		public static double[] TransformPoint(double x1,double y1,
											double currentX,double currentY,
											double objectScaleX,double objectScaleY,
											double objectRotation,
											double objectTranslationX,double objectTranslationY)
		{

			double[] array = new double[2];
			double	acc_tangent,angle;
			// Scaling is applied about the origin, before any rotation or translation.
			double	xt1 = objectScaleX * x1;
			double	yt1 = objectScaleY * y1;

			double	x2, x2i, y2i,
				dx,dy;

			double	a_temp, r_temp;


			// With a rotation, the scaled point is turned about (currentX, currentY) by converting
			// it to a distance and an angle; without one, currentX and currentY are not used.
			if(objectRotation != 0)
			{
				dx = xt1 - currentX;
				dy = yt1 - currentY;
			
				a_temp = dx;
				r_temp = dy;

				if(a_temp < 0)	a_temp = -a_temp;
				if(r_temp < 0)	r_temp = -r_temp;

				x2 = Math.Sqrt(dx*dx+dy*dy);
			
				// A dx close to zero would divide by almost nothing, so the angle is set directly;
				// a positive dy gives the negative angle because y is treated as growing downward.
				if(a_temp < .000001)
				{	if(dy > 0)	angle = -Math.PI/2;
					else		angle = Math.PI/2;
				}
				else
				{				
					acc_tangent = Math.Atan(r_temp/a_temp);
					angle = acc_tangent;

					// Atan gives the first-quadrant angle of |dy|/|dx|. The quadrant tests map it
					// to an angle from +x with y pointing down, so a point up and to the right
					// (dx>0, dy<0) gets a positive angle.
					if(dx >= 0 && dy <= 0)		angle = acc_tangent;
					else if(dx <= 0 && dy <= 0)	angle = Math.PI -acc_tangent;
					else if(dx <= 0 && dy >= 0)	angle = Math.PI+acc_tangent;
					else if(dx >= 0 && dy >= 0)	angle = -acc_tangent;

				}
				// objectRotation is in degrees. Example: point (10, 0), scale 1, center (0, 0),
				// rotation 90 starts at angle 0 and ends at 90 degrees, so the result is about (0,
				// -10) plus the translation.
				angle += Math.PI * objectRotation/180;			
				x2i = x2 * Math.Cos(angle);
				// The minus sign undoes the downward-y angle convention and converts back to the
				// point's coordinates.
				y2i = -x2 * Math.Sin(angle);

				xt1 = objectTranslationX + currentX + x2i;
				yt1 = objectTranslationY + currentY + y2i;
			}
			else
			{
				xt1 = objectTranslationX + xt1;
				yt1 = objectTranslationY + yt1;
			}

			array[0] = xt1;
			array[1] = yt1;
			
			return array;
		}
		/// <summary>
		/// Returns the angle in degrees of the line from (x1, y1) to (x2, y2), with y pointing down
		/// and the same quadrant mapping as TransformPoint. Results run from -90 up to just under
		/// 270. For example, (0,0) to (10,-10) gives 45, a horizontal line to the left gives 180,
		/// and two equal points give 90.
		/// </summary>
		public static double	GetLineAngle(double x1, double y1, double x2, double y2)
		{
			double ret_angle = 0;

			double	dx = x2-x1;
			double	dy = y2 - y1;

			double	a_temp,r_temp;
			a_temp = dx;
			r_temp = dy;

			if(a_temp < 0)	a_temp = -a_temp;
			if(r_temp < 0)	r_temp = -r_temp;

			if(a_temp < .000001)
			{	if(dy > 0)	ret_angle = -Math.PI/2.0;
				else		ret_angle = Math.PI/2.0;
			}
			else
			{				
				ret_angle = Math.Atan(r_temp/a_temp);

				if(dx >= 0 && dy <= 0)		ret_angle = ret_angle;
				else if(dx <= 0 && dy <= 0)	ret_angle = Math.PI - ret_angle;
				else if(dx <= 0 && dy >= 0)	ret_angle = Math.PI + ret_angle;
				else if(dx >= 0 && dy >= 0)	ret_angle = -ret_angle;

			}

			ret_angle = 180.0 * ret_angle / Math.PI;
			return ret_angle;
		}

		/// <summary>
		/// Interleaves the arrays as x0,y0,x1,y1 with token between every value, using default
		/// double formatting; arrays of different lengths give "".
		/// </summary>
		public static string DoubleArrayToString2(double[] x, double[] y, string token)
		{
			string strOut = "";

			if(x.Length != y.Length)	return "";

			for(int i=0;i<x.Length;i++)
			{	strOut = strOut + x[i] + token + y[i];
				if(i != x.Length-1)	strOut += token;
			}

			return strOut;
		}

		/// <summary>
		/// Parses the coordinates, transforms each pair with TransformPoint and writes them back
		/// with the same token. An odd trailing value is dropped, and fewer than two numbers give
		/// "".
		/// </summary>
		public static string TransformPolygonToString(
				string data
				,double currentX
				,double currentY
				,double objectScaleX
				,double objectScaleY
				,double objectRotation
				,double objectTranslationX
				,double objectTranslationY
				, string token)
		{
			string	retString = "";

			double[] d = StringToDoubleArray(data,token);
			if(d == null)	return retString;
			int n = d.Length/2;

			if(n == 0)	return retString;


			
			double[] xy;

			for(int i=0;i<n;i++)
			{	xy = TransformPoint(d[2 * i], d[2 * i + 1], currentX, currentY, objectScaleX, objectScaleY, objectRotation, objectTranslationX, objectTranslationY);

				retString = retString + xy[0] + token + xy[1];
				if(i!=n-1)	retString = retString + token;
			}

			return retString;
		}
		/// <summary>
		/// Looks up the value of tagkey in tag, splits it on commas and pairs the parts with the
		/// comma-separated attribkeys, stopping at the shorter list. Example: tag "pos=10,20",
		/// tagkey "pos", attribkeys "x,y" and tokens "=" and ";" give "x=10;y=20".
		/// </summary>
		public static string	ConvertTagToAttrib(
			string tag
			, string tagkey
			, string attribkeys
			, string token1, string token2)
		{
			string	retString = "";

			if(tag.Length == 0)	return retString;

			string	s = GetAttribValue2(tag,tagkey,token1,token2);

			string[] valueList = StringToStringArray(s,",");
			string[] keyList = StringToStringArray(attribkeys,",");

			int		count = keyList.Length;

			if(valueList.Length < count)	count = valueList.Length;

			for(int i=0;i<count;i++)
			{	retString = retString + keyList[i] + "=" + valueList[i];
				if(i!=count-1)	retString = retString + ";";
			}

			return retString;
		}
		/// <summary>
		/// Points on the edges count as inside. The test expects x1 &lt;= x2 and y1 &lt;= y2;
		/// otherwise it is false for every point.
		/// </summary>
		public static bool IsPointInsideRect(double x,double y,double x1,double y1,double x2,double y2)
		{
			if(x >= x1 && x <= x2 && y >= y1 && y <= y2)	return true;
			return false;

		}

	}
}
