/*
 * Replays the script lines produced by CDocExport against the live document. Each line is trimmed
 * and ignored unless it starts with "doc.". The rest is classed as a method call (AddObject,
 * StorePage, SetPageAttrib) or a property assignment, then dispatched by exact keyword to the
 * matching Document member. Arguments are taken from quoted or comma-delimited text and converted
 * with fallback defaults. Any exception raised while handling a line is caught and discarded, so a
 * bad line is skipped and the remaining lines still run.
 */
using System;
using System.Collections.Specialized;
using System.Drawing;
using SelvaNex;
using SelvaNex.AceView;
using Generic.Util;
using GalneVia.Util;
using GalneVia.OM;
using GalneVia.Draw;

namespace GalneVia.Doc
{
	internal class CDocImport
	{
		private Document m_document;
		private CDoc m_clsDoc;
		public CDocImport(Document document, CDoc clsDoc)
		{
			m_document = document;
			m_clsDoc = clsDoc;
		}
		public bool LoadScript(StringCollection colDocument) 
		{
			// The document is cleared before replay, and true is returned however many lines were
			// ignored or failed.
			m_document.Clear();
			CollectionToDocument(colDocument);
			return true;
		}
		private void CollectionToDocument(StringCollection colDocument) 
		{
			for(int i=0; i<colDocument.Count; i++) 
			{
				RunScriptLine(colDocument[i]);
			}
		}
		private void RunScriptLine(string line) 
		{
			line = line.Trim();
			// Newlines and tabs left after trimming are replaced with CCD.NUL, so only leading and
			// trailing whitespace is removed outright.
			if(line.IndexOf('\n') != -1) line = CStringUtil.ReplaceString(line, "\n",CCD.NUL);
			if(line.IndexOf('\t') != -1) line = CStringUtil.ReplaceString(line, "\t",CCD.NUL);
			if(line.Length==0) return;
			// Separator and start-marker lines begin with a quote and are dropped here, as is any
			// other line not prefixed with "doc.".
			if(!line.StartsWith("doc.")) return;
			line = line.Substring("doc".Length+1);
			string keyword;
			string param;

			int pref;
			pref = line.IndexOf("=");
			// With no '=', the line is a call such as StorePage(), split at '(' into keyword and
			// argument text.
			if(pref < 0) 
			{
				keyword = CStringUtil.ParseString1(line, "(", out param);
				RunMethod(keyword, param);
			}
			else 
			{
				int pref1 = line.IndexOf(CCD.DQ);
				// An '=' that appears after CCD.DQ belongs to a quoted argument, as in
				// SetPageAttrib("a=1;b=2"), so the line is still treated as a method call.
				if(pref1 >= 0 && pref1 < pref) 
				{
					keyword = CStringUtil.ParseString1(line, "(", out param);
					RunMethod(keyword, param);
					return;
				}
				// A plain assignment: PageIndex=2 gives keyword PageIndex and parameter 2.
				keyword = CStringUtil.ParseString1(line, "=", out param);
				param = GetPropertyParam(param);
				RunProperty(keyword, param);
			}
		}
		/// <summary>
		/// Reads count arguments one at a time from the text after '('. A quoted argument takes the
		/// text between its quotes and then, unless it is the last, skips up to the next comma. An
		/// unquoted argument runs to the next comma, or to ')' when it is the last. For
		/// "T1",1,10,20,30,40,"d","f","x" this yields T1, 1, 10, 20, 30, 40, d, f and x.
		/// </summary>
		private string[] GetArguments(string args, int count) 
		{
			string[] arr = new string[count];
			
			string line = args;
            string strEnd = ",";
			string strLine;
			for(int i=0; i<count; i++) 
			{
				line = line.Trim();
				if(line.StartsWith("\"")) 
				{
					strLine = CStringUtil.ParseString(line, "\"", "\"", out line);
					arr[i] = strLine;
					if(i != count-1) strLine = CStringUtil.ParseString1(line, ",", out line);
				}
				else 
				{
					if(i == count-1) strEnd = ")";
					strLine =  CStringUtil.ParseString1(line, strEnd, out line);
					arr[i] = strLine;
				}
			}
			return arr;
		}
		private bool IsKeyword(string keyword2, string keyword) 
		{
			if(keyword2.CompareTo(keyword)==0) return true;
			return false;
		}
		
		/// <summary>
		/// A value that starts with a quote is reduced to the text between the quotes, as exported
		/// for Tag and FontName. Otherwise a value ending in ';' is cut at the first ';', and any
		/// other value is returned unchanged.
		/// </summary>
		private string GetPropertyParam(string param) 
		{
			string str=param;
			string s;
			string parsed;

			if(str.StartsWith("\"")) 
			{
				s = CStringUtil.ParseString(str, "\"", "\"", out parsed);
				return s;
			}
			if(CString.Right(str,1) != ";") return str;
			s = CStringUtil.ParseString1(str, ";", out parsed);
			return s;
		}

		/// <summary>
		/// Only the three keywords below are recognised, and any other method name is ignored.
		/// count sets how many arguments GetArguments extracts: nine for AddObject, one for
		/// SetPageAttrib.
		/// </summary>
		protected void RunMethod(string keywordIn, string param) 
		{
			try 
			{
				string keyword = "AddObject";
				int count = 9;
				if(IsKeyword(keywordIn, keyword)) 
				{
					string[] arr = GetArguments(param, count);
					// Arguments map by position to the exporter's order: name, type, X, Y, W, H,
					// data, format, extra.
					m_document.AddObject(arr[0], ToInteger(arr[1]), ToDouble(arr[2]), 
						ToDouble(arr[3]), ToDouble(arr[4]), ToDouble(arr[5]),
						arr[6], arr[7], arr[8]);
						 
					return;
				}
				keyword = "StorePage";
				count = 0;
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.StorePage();
					return;
				}
				keyword = "SetPageAttrib";
				count = 1;
				if(IsKeyword(keywordIn, keyword)) 
				{
					string[] arr = GetArguments(param, count);
					m_document.SetPageAttrib(arr[0]);
					return;
				}
			}
			catch(Exception ex) 
			{
				string strMessage = ex.Message;
				strMessage = null;
			}
		}
		/// <summary>
		/// Assigns each known property after conversion; unknown names fall through every check and
		/// are ignored.
		/// </summary>
		protected void RunProperty(string keywordIn, string param) 
		{
			try 
			{
				string keyword = "PageIndex";
				if(IsKeyword(keywordIn, keyword)) 
				{
					// The exporter writes PageIndex at the start of each page section, before that
					// page's attributes and objects.
					m_document.PageIndex = ToInteger(param);
					return;
				}
				keyword = "Unit";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.Unit = ToDouble(param);
					return;
				}
				keyword = "Tag";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.Tag = param;
					return;
				}
				keyword = "PixelMode";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.PixelMode = ToBoolean(param);
					return;
				}
				keyword = "MarginBottom";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.MarginBottom = ToDouble(param);
					return;
				}
				keyword = "MarginLeft";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.MarginLeft = ToDouble(param);
					return;
				}
				keyword = "MarginRight";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.MarginRight = ToDouble(param);
					return;
				}
				keyword = "MarginTop";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.MarginTop = ToDouble(param);
					return;
				}
				keyword = "Orientation";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.Orientation = ToInteger(param);
					return;
				}
				keyword = "PageHeight";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.PageHeight = ToDouble(param);
					return;
				}
				keyword = "PageWidth";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.PageWidth = ToDouble(param);
					return;
				}
				keyword = "PenColor";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.PenColor = ToColor(param);
					return;
				}
				keyword = "PenWidth";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.PenWidth = ToDouble(param);
					return;
				}
				keyword = "PenStyle";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.PenStyle = ToInteger(param);
					return;
				}
				keyword = "PenOn";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.PenOn = ToBoolean(param);
					return;
				}
				keyword = "FillColor";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.FillColor = ToColor(param);
					return;
				}
				keyword = "FillStyle";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.FillStyle = ToInteger(param);
					return;
				}
				keyword = "FillOn";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.FillOn = ToBoolean(param);
					return;
				}
				keyword = "FontName";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.FontName = param;
					return;
				}
				keyword = "FontSize";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.FontSize = ToDouble(param);
					return;
				}
				keyword = "FontBold";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.FontBold = ToBoolean(param);
					return;
				}
				keyword = "FontItalic";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.FontItalic = ToBoolean(param);
					return;
				}
				keyword = "FontUnderline";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.FontUnderline = ToBoolean(param);
					return;
				}
				keyword = "FontStrikeout";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.FontStrikeout = ToBoolean(param);
					return;
				}
				keyword = "TextColor";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.TextColor = ToColor(param);
					return;
				}
				keyword = "LineSpace";
				if(IsKeyword(keywordIn, keyword)) 
				{
					m_document.LineSpace = ToDouble(param);
					return;
				}
			}
			catch(Exception ex) 
			{
				string strMessage = ex.Message;
				strMessage = null;
			}
		}
		/// <summary>
		/// The helpers pass 0, 0d and false to CConv as the fallback for text it cannot convert.
		/// </summary>
		private int ToInteger(string v) 
		{
			return CConv.StringToInteger(v, 0);
		}
		private double ToDouble(string v) 
		{
			return CConv.StringToDouble(v, 0d);
		}
		private bool ToBoolean(string v) 
		{
			return CConv.StringToBoolean(v, false);
		}
		private Color ToColor(string v) 
		{
			// Only the first three entries are used, as red, green and blue, so the resulting
			// color is fully opaque; an array with fewer than three entries throws, and the
			// caller's catch absorbs it.
			int[] aColor = CDrawProperty.StringToColor(v);
			return Color.FromArgb(aColor[0], aColor[1], aColor[2]);
		}
	}
}
