/*
 * Unit tests for the object model and its helpers. They cover CCD token escaping, CPage ordering,
 * naming, exclusion and cloning, attribute strings on CObject and CPage, the DocUtil and
 * CStringUtil attribute readers, the CMap, CCollection and CObjectMaster keyed collections, and
 * the byte buffers that carry script lines. Attribute strings throughout are key=value pairs
 * joined by ';', and the tests pin down how repeated keys, empty values and missing keys resolve.
 * Each test builds its own objects, so tests share no state.
 */
using System.Collections.Specialized;
using System.Drawing;
using GalneVia.Doc;
using GalneVia.OM;
using GalneVia.Util;
using SelvaNex.AceView;
using Xunit;

namespace GalneVia.Tests
{
	public class CCDTests
	{
		[Fact]
		public void TokensRoundTripWithoutCarriageReturns()
		{
			// Newline, tab and quotes are mixed in; the asserts check that no newline or quote is
			// left on the tokenised line and that the round trip restores the string.
			string s = "a\nb\t\"c\"";
			string line = CCD.ReplaceWithTokens(s);
			Assert.DoesNotContain("\n", line);
			Assert.DoesNotContain("\"", line);
			Assert.Equal(s, CCD.ReplaceTokens(line));
			// CR is dropped by design.
			Assert.Equal("a\nb", CCD.ReplaceTokens(CCD.ReplaceWithTokens("a\r\nb")));
		}
	}

	public class PageTests
	{
		/// <summary>
		/// Builds a 10 by 10 rectangle at the origin with the given name and attribute string.
		/// </summary>
		static CObject Obj(string name, string attrib = "")
		{
			return new CObject(name, CObject.RECTANGLE, 0, 0, 10, 10, "", "", attrib);
		}

		/// <summary>
		/// Lists object names in page order, which is the order the asserts compare against.
		/// </summary>
		static string[] Names(CPage page)
		{
			string[] names = new string[page.GetObjectCount()];
			for (int i = 0; i < names.Length; i++)
				names[i] = page.GetObjectName(i);
			return names;
		}

		[Fact]
		public void SendToBackAndBringToFrontKeepOrder()
		{
			CPage page = new CPage();
			page.AddObject(Obj("a"));
			page.AddObject(Obj("b"));
			page.AddObject(Obj("c"));

			// SendToBack moves c to index 0 and BringToFront moves an object to the end, keeping
			// the others in their relative order.
			page.SendToBack("c");
			Assert.Equal(new[] { "c", "a", "b" }, Names(page));
			page.BringToFront("c");
			Assert.Equal(new[] { "a", "b", "c" }, Names(page));
			page.BringToFront("a");
			Assert.Equal(new[] { "b", "c", "a" }, Names(page));
			Assert.Equal(2, page.GetObjectIndex("a"));
			Assert.Equal("a", page.GetObject("a").Name);

			// With a single object, both moves leave the same instance in place and the count
			// stays at 1.
			CPage single = new CPage();
			CObject only = single.AddObject(Obj("only"));
			single.SendToBack("only");
			Assert.Same(only, single.GetObject("only"));
			single.BringToFront("only");
			Assert.Same(only, single.GetObject("only"));
			Assert.Equal(1, single.GetObjectCount());
		}

		[Fact]
		public void AddObjectNamesAndExclusion()
		{
			CPage page = new CPage();
			// An empty name with Name=box in the attributes takes its name from the attribute.
			CObject named = page.AddObject("", CObject.RECTANGLE, 0, 0, 1, 1, "", "", "Name=box");
			Assert.Equal("box", named.Name);
			Assert.Same(named, page.GetObject("box"));

			// Object3 is added by hand so the asserts can check that generated names do not
			// collide with it.
			page.AddObject(Obj("Object3"));
			CObject u1 = page.AddObject("", CObject.LINE, 0, 0, 1, 1, "", "", "");
			CObject u2 = page.AddObject("", CObject.LINE, 0, 0, 1, 1, "", "", "");
			Assert.NotEqual("", u1.Name);
			Assert.NotEqual(u1.Name, u2.Name);
			Assert.NotEqual("Object3", u1.Name);
			Assert.Equal(4, page.GetObjectCount());

			// An existing name gives back the object already there.
			CObject again = page.AddObject("box", CObject.LINE, 5, 5, 1, 1, "", "", "");
			Assert.Same(named, again);
			Assert.Equal(4, page.GetObjectCount());

			Assert.Equal(-1, page.GetObjectIndex("missing"));
			Assert.Null(page.GetObject("missing"));

			// The excluded object is returned, yet the page does not report it by name.
			CObject excluded = page.AddObject("grid", CObject.GRID, 0, 0, 1, 1, "", "", "Excluded=true");
			Assert.NotNull(excluded);
			Assert.False(page.ObjectExists("grid"));

			// Renaming keeps the object at index 0; removing it moves Object3 from index 1 to
			// index 0.
			page.SetObjectName("box", "box2");
			Assert.Equal(0, page.GetObjectIndex("box2"));
			Assert.False(page.ObjectExists("box"));
			page.RemoveObject("box2");
			Assert.Equal("Object3", page.GetObjectName(0));
		}

		[Fact]
		public void ClonedPagesShareNoObjects()
		{
			CPage page = new CPage();
			page.SetAttrib("PageName=p1", false);
			page.AddObject(Obj("a", "FontSize=10"));

			// The clone has its own object instances and its own page properties, so edits to the
			// copy's objects, properties and object list leave the original unchanged.
			CPage copy = page.Clone();
			CObject c = copy.GetObject("a");
			Assert.NotSame(page.GetObject("a"), c);
			c.X = 99;
			c.SetProperty("FontSize", "30");
			copy.SetProperty("PageName", "p2");
			copy.RemoveObject("a");
			Assert.Equal(0.0, page.GetObject("a").X);
			Assert.Equal("10", page.GetObject("a").GetProperty("FontSize"));
			Assert.Equal("p1", page.GetProperty("PageName"));

			// The stored page and the buffer page as CDoc keeps them.
			CPage stored = new CPage("", page.omObjectList.Clone());
			stored.GetObject("a").Y = 7;
			Assert.Equal(0.0, page.GetObject("a").Y);

			CPages pages = new CPages();
			pages.AddPage("p", page);
			// CPages.Clone gives new pages with new objects and keeps page properties.
			CPages pages2 = pages.Clone();
			Assert.NotSame(page, pages2.GetPage(0));
			pages2.GetPage(0).GetObject("a").W = 55;
			Assert.Equal(10.0, page.GetObject("a").W);
			Assert.Equal("p1", pages2.GetPageProperty(0, "PageName"));
		}

		[Fact]
		public void AttribStringsBecomeProperties()
		{
			// Spaces after ';' and a trailing ';' are accepted; the empty entry after the last ';'
			// creates no property with an empty name.
			CObject o = Obj("t", " FontSize=18; FontBold=1;Align=2;");
			Assert.Equal("18", o.GetProperty("FontSize"));
			Assert.Equal("1", o.GetProperty("FontBold"));
			Assert.Equal("2", o.GetProperty("Align"));
			Assert.False(o.PropertyExists(""));

			// UpdateAttrib rebuilds the properties from Attrib, so keys no longer in it, such as
			// Align, are gone; GetProperty's second argument is returned when the key is missing.
			o.Attrib = "FontSize=20";
			o.UpdateAttrib();
			Assert.Equal("20", o.GetProperty("FontSize"));
			Assert.False(o.PropertyExists("Align"));
			Assert.Equal("x", o.GetProperty("Align", "x"));

			CPage page = new CPage();
			// SetAttrib with true merges, and the later B wins; with false it replaces all
			// properties, so A is gone.
			page.SetAttrib("A=1;B=2", false);
			page.SetAttrib("B=3;C=4", true);
			Assert.Equal("1", page.GetProperty("A"));
			Assert.Equal("3", page.GetProperty("B"));
			page.SetAttrib("C=5", false);
			Assert.Null(page.GetProperty("A"));
			Assert.Equal("5", page.GetProperty("C"));
		}
	}

	public class UtilTests
	{
		[Fact]
		public void AttribValuesAndDefaults()
		{
			// FontBold=1 and Italic=true both read as true and Bold=0 as false. Name= has an empty
			// value, which GetAttribString2 answers with the default.
			string a = "FontSize=18;FontBold=1;Bold=0;Italic=true;Scale=1.5;Name=";
			Assert.Equal(18, DocUtil.GetAttribInt2(a, "FontSize", 0));
			Assert.Equal(7, DocUtil.GetAttribInt2(a, "Missing", 7));
			Assert.Equal(1.5, DocUtil.GetAttribDouble2(a, "Scale", 0));
			Assert.True(DocUtil.GetAttribBoolean2(a, "FontBold", false));
			Assert.False(DocUtil.GetAttribBoolean2(a, "Bold", true));
			Assert.True(DocUtil.GetAttribBoolean2(a, "Italic", false));
			Assert.True(DocUtil.GetAttribBoolean2(a, "Missing", true));
			Assert.Equal("dflt", DocUtil.GetAttribString2(a, "Name", "dflt"));
			Assert.Equal("dflt", DocUtil.GetAttribString2(a, "Size", "dflt"));
			// When a key is repeated, the last occurrence wins.
			Assert.Equal("2", DocUtil.GetAttribString2("Align=1;Align=2", "Align", ""));
		}

		[Fact]
		public void MergeAttribLetsSecondWin()
		{
			// b is taken from its place and appended with the second string's value: a=1;b=2;c=3
			// merged with b=9 gives a=1;c=3;b=9.
			string m = CStringUtil.MergeAttrib("a=1;b=2;c=3", "b=9");
			Assert.Equal("a=1;c=3;b=9", m);
			Assert.Equal(9, DocUtil.GetAttribInt2(m, "b", 0));
		}

		[Fact]
		public void MapKeepsKeysAndValuesInStep()
		{
			// Trace: a,b,c; removing b gives a,c; inserting d at 1 gives a,d,c; removing index 0
			// gives d,c; inserting e at 0 gives e,d,c.
			CMap map = new CMap();
			map.Add("a", "1");
			map.Add("b", "2");
			map.Add("c", "3");
			map.Remove("b");
			map.Insert("d", "4", 1);
			map.Remove(0);
			map.Insert("e", "5", 0);
			Assert.Equal(new[] { "e", "d", "c" }, new[] { map.Key(0), map.Key(1), map.Key(2) });
			// For each position, the key's index and value looked up by key must match the
			// position and the value looked up by index, so keys and values stay aligned.
			for (int i = 0; i < map.Count(); i++)
			{
				Assert.Equal(i, map.GetItemIndex(map.Key(i)));
				Assert.Equal(map.Item(map.Key(i)), map.Item(i));
			}
			Assert.Equal("5", map.Item(0));
			Assert.False(map.IsItemPresent("b"));

			// A null value survives Clone.
			map.Add("n", null);
			Assert.Null(map.Clone().Item("n"));

			// Inserting a present key fails and leaves the collection as it was.
			Generic.Util.CCollection cc = new Generic.Util.CCollection();
			cc.Add("a", "1");
			cc.Add("b", "2");
			Assert.Throws<System.ArgumentException>(() => cc.Insert("b", "3", 0));
			Assert.Equal(2, cc.Count);
			Assert.Equal(new[] { "a", "b" }, new[] { cc.Key(0), cc.Key(1) });
		}

		[Fact]
		public void CollectionsAndValuesConvertBack()
		{
			// With ';' and '=' as separators, the two conversions give back this string unchanged.
			Generic.Util.CCollection cc = Generic.Util.CString.StringToCCollection("a=1;b=2;c=3", ";", "=");
			Assert.Equal("a=1;b=2;c=3", Generic.Util.CString.CCollectionToString(cc, ";", "="));
			// ToConvert returns a value of the same type for a float and for an int.
			Assert.IsType<float>(Generic.Util.CString.ToConvert(1.5f));
			Assert.IsType<int>(Generic.Util.CString.ToConvert(2));
		}

		[Fact]
		public void ObjectMasterSections()
		{
			// Keywords sit under an object and a section. SetKeywordValue changes k1 in place, so
			// it stays at index 0 with value v3, and a missing section answers null.
			CObjectMaster om = new CObjectMaster();
			om.AddObject("o", "t");
			om.AddKeyword("o", "sec", "k1", "v1");
			om.AddKeyword("o", "sec", "k2", "v2");
			om.SetKeywordValue("o", "sec", "k1", "v3");
			Assert.Equal(2, om.GetKeywordCount("o", "sec"));
			Assert.Equal("k1", om.GetKeywordName("o", "sec", 0));
			Assert.Equal("v3", om.GetKeywordValue("o", "sec", 0));
			Assert.Equal("v2", om.GetObjectKeywordValue("o", "sec", "k2"));
			Assert.Null(om.GetKeywordValue("o", "other", "k1"));

			// Adding o again keeps its keywords, and the object count stays at 1.
			om.AddObject("o", "t2");
			Assert.True(om.IsKeywordPresent("o", "sec", "k2"));
			om.RemoveSection("o", "sec");
			Assert.Equal(0, om.GetKeywordCount("o", "sec"));
			Assert.Equal(1, om.Count());
		}

		[Fact]
		public void PointsFromPairs()
		{
			// Numbers pair up into points, and a space after a comma is accepted; an odd count, an
			// empty string, an empty array and null all yield null.
			PointF[] p = CStringUtil.StringToPoints("1,2, 3,4", ",");
			Assert.Equal(new[] { new PointF(1, 2), new PointF(3, 4) }, p);
			Assert.Null(CStringUtil.StringToPoints("1,2,3", ","));
			Assert.Null(CStringUtil.StringToPoints("", ","));
			Assert.Null(CStringUtil.DoubleArrayToPointArray(new double[0]));
			Assert.Null(CStringUtil.DoubleArrayToPointArray(null));
		}

		[Fact]
		public void ScriptBufferReadsBack()
		{
			StringCollection lines = new StringCollection();
			// An empty line and non-ASCII characters test that lines and their encoding survive
			// the buffer.
			lines.AddRange(new[] { "doc.PageIndex=0", "", "doc.AddObject(\"\u00e9\u4e2d\")" });
			byte[] buf = CStringColToBuffer.StringColToBuffer(lines);
			StringCollection back = new StringCollection();
			Assert.True(new IO().ReadText(buf, back));
			Assert.Equal(new[] { "doc.PageIndex=0", "", "doc.AddObject(\"\u00e9\u4e2d\")" }, Cast(back));
			// Each line is written with a CR LF ending.
			Assert.Equal("a\r\n", Generic.Util.CBuffer.BufferToString(CStringColToBuffer.StringColToBuffer(new StringCollection { "a" })));

			// A new stream takes an insert before any put.
			Generic.Util.CMemStream stream = new Generic.Util.CMemStream();
			// On an empty stream, an insert at 0 works as the first write.
			stream.Insert("head", 0);
			Assert.Equal("head", Generic.Util.CBuffer.BufferToString(stream.GetBuffer()));
		}

		/// <summary>
		/// Converts to a string array so Assert.Equal compares the lines element by element.
		/// </summary>
		static string[] Cast(StringCollection c)
		{
			string[] s = new string[c.Count];
			c.CopyTo(s, 0);
			return s;
		}
	}
}
