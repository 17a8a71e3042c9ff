/*
 * Turns the in-memory document into a list of script lines that CDocImport can replay. The list
 * starts with a start marker and one "doc.Name=value" line per global setting. Each page then gets
 * a separator, a PageIndex line, a SetPageAttrib call, one AddObject call per kept object and a
 * StorePage call, and a final separator closes the list. GetMemDocument resets the per-export
 * folder state and clears the list before building it, so one instance can be reused. When a
 * script path is given, image and file objects have their memory contents written to a folder
 * beside that path, and their Data is rewritten to point there before the object line is built.
 */
using System;
using System.Collections.Specialized;
using System.Drawing;
using GalneVia.Util;
using GalneVia.Draw;
using Generic.Util;
using GalneVia.OM;
using SelvaNex;
using SelvaNex.AceView;

namespace GalneVia.Doc
{
	internal class CDocExport
	{
		/// <summary>
		/// Lines starting with a single quote do not begin with "doc.", so the importer skips them;
		/// this marker and the separator below act as comment lines.
		/// </summary>
		const string DOC_START_MARK = "'AC.1.2..";
		const string SECTION_SEP_MARK = "'-----------------------------------------------------";
		
		private Document m_document;
		/// <summary>
		/// Source of each page's attribute and object lists; pages are fetched by index from 0 up
		/// to m_document.PageCount.
		/// </summary>
		private CDoc m_clsDoc;

		/// <summary>
		/// Output buffer; it keeps its lines until Clear or the next GetMemDocument call, and
		/// callers receive this same collection rather than a copy of it.
		/// </summary>
		private StringCollection m_colDocument;
		/// <summary>
		/// Script path for this export; when empty, attachments are not written to disk, and
		/// SaveMemFile also empties it when the attachment folder cannot be created.
		/// </summary>
		private string m_strFile;
		/// <summary>
		/// Absolute attachment folder, computed on the first attachment and reused for the rest of
		/// the export; m_strChildFolder holds only its last segment, which is used to build the
		/// relative FileName stored in object data.
		/// </summary>
		private string m_strFolder;
		private string m_strChildFolder;
		/// <summary>
		/// Appended to every generated line; because it is empty, each line ends with its value or
		/// closing parenthesis.
		/// </summary>
		private string LINEEND_SEP = "";
		public CDocExport(Document document, CDoc clsDoc)
		{
			m_document = document;
			m_clsDoc = clsDoc;
			m_colDocument = new StringCollection();
		}
		public StringCollection GetMemDocument(string file) 
		{
			// Resetting the folder fields makes each export choose its own attachment folder
			// through GetFolder instead of reusing the previous one.
			m_strFile = file;
			m_strFolder = "";
			m_strChildFolder = "";
			Clear();
			DocumentToCollection();
			return m_colDocument;
		}
		public void Clear() 
		{
			m_colDocument.Clear();
		}
		private void DocumentToCollection() 
		{
			DocumentGlobalAttribToCollection();

			int count = m_document.PageCount;
			CPage page;
			string s;
			OM.CObjectMaster om;
			for(int i=0; i<count; i++) 
			{
				page = m_clsDoc.GetPage(i);
				om = page.omObjectList;

				s = SECTION_SEP_MARK;
				AddToCollection(s);

				// PageIndex is written before the page's attributes and objects, which is the
				// order in which the importer replays them.
				AddToCollection(ToPropertyString("PageIndex", "" + i));
				s = ToPageAttribString(page);
				AddToCollection(ToMethodString("SetPageAttrib", s));
				
				PageObjectsToCollection(om, i);

				AddToCollection(ToMethodString("StorePage", ""));
			}
			s = SECTION_SEP_MARK;
			AddToCollection(s);
		}
		/// <summary>
		/// Joins the page's secProp keywords as name=value pairs separated by ';' and wraps the
		/// result in double quotes, so entries a=1 and b=2 give "a=1;b=2". Entries with an empty
		/// name are skipped, but the separator depends on position, so a skipped last entry leaves
		/// a trailing ';'. Each value is cast to string, so a value of another type throws.
		/// </summary>
		private string ToPageAttribString(CPage page) 
		{
			OM.CObjectMaster keys = page.omPageAttrib;
			string strName;
			string strVal;
			string str;
			int count = keys.GetKeywordCount("namObject", "secProp");
			str = "";
			for(int i = 0; i<count; i++) 
			{
				strName = keys.GetKeywordName("namObject", "secProp", i);
				
				if(strName.Length > 0) 
				{
					strVal = (string)keys.GetKeywordValue("namObject", "secProp", i);
					str += strName + "=" + strVal;
					if(i != count-1) str += ";";
				}
			}
			str = "\"" + str + "\"";
			return str;
		}
		private void PageObjectsToCollection(OM.CObjectMaster objectList, int nPage) 
		{
			// Objects without a keyObject entry are skipped; image and file objects are saved
			// first, so the Data read by ObjectToString already holds the rewritten FileName.
			int count = objectList.Count();	
			string strObj;
			string s;
			CObject obj;
			for(int i=0; i<count; i++) 
			{
				strObj = objectList.GetObjectName(i);
				obj = (CObject)objectList.GetObjectKeywordValue(strObj, "secData", "keyObject");
				if(obj==null) continue;

				if(obj.Type == CObject.IMAGE || obj.Type == CObject.FILE) 
				{
					SaveMemFile(obj, nPage);
				}
				s = ObjectToString(obj);
				// Text and table objects with empty Data produce no AddObject line at all; objects
				// of other types are written even when their Data is empty.
				if(obj.Data.Length==0 
					&& (obj.Type==CObject.TEXT||obj.Type==CObject.TABLE)) continue;
				AddToCollection(ToMethodString("AddObject", s));
			}
		}
		/// <summary>
		/// Builds the nine comma-separated AddObject arguments in the order the importer reads
		/// them: quoted name, type, X, Y, W, H, then quoted data, format and extra properties.
		/// Extras are joined the same way as page attributes, but each value is concatenated onto
		/// "" so a null value becomes empty text instead of failing a cast. Data, format and extras
		/// pass through CCD.ReplaceWithTokens before they are quoted.
		/// </summary>
		private string ObjectToString(CObject obj) 
		{
			OM.CObjectMaster keys = obj.omAttrib;
			int count = keys.GetKeywordCount("namObject", "secProp");
			string strName;
			string strVal;
			string strExtra = "";
			for(int i = 0; i<count; i++) 
			{
				strName = keys.GetKeywordName("namObject", "secProp", i);
				if(strName.Length > 0) 
				{
					strVal = "" + keys.GetKeywordValue("namObject", "secProp", i);
					strExtra += strName + "=" + strVal;
					if(i != count-1) 
						strExtra += ";";
				}
			}
			string data;
			string strFormat;
			
			data = CCD.ReplaceWithTokens(obj.Data);
			strFormat = CCD.ReplaceWithTokens(obj.Format);
			strExtra = CCD.ReplaceWithTokens(strExtra);

			string s="";
			s += "\"" + obj.Name + "\",";
			s += obj.Type + ",";
			s += obj.X + ",";
			s += obj.Y + ",";
			s += obj.W + ",";
			s += obj.H + ",";
			s += "\"" + data + "\",";
			s += "\"" + strFormat + "\",";
			s += "\"" + strExtra + "\"";

			return s;
		}
		
		/// <summary>
		/// Both line forms carry the "doc." prefix that RunScriptLine requires;
		/// ToPropertyString("PageIndex","2") gives doc.PageIndex=2, and
		/// ToMethodString("StorePage","") gives doc.StorePage().
		/// </summary>
		private string ToPropertyString(string key, string val) 
		{
			return "doc." + key + "=" + val + LINEEND_SEP;
		}
		private string ToMethodString(string key, string arg) 
		{
			return "doc." + key + "(" + arg + ")" + LINEEND_SEP;
		}
		private void AddToCollection(string s) 
		{
			m_colDocument.Add(s);
		}

		private void DocumentGlobalAttribToCollection() 
		{
			//----------------------------------------
			// document
			//----------------------------------------
			string s;

			s = DOC_START_MARK+"--global doc attrib--";
			AddToCollection(s);
			
			AddToCollection(ToPropertyString("Unit", m_document.Unit.ToString()));
			// Tag and FontName are wrapped with CString.DQ, which matches GetPropertyParam taking
			// the quoted part of any value that starts with a quote.
			AddToCollection(ToPropertyString("Tag", CString.DQ(m_document.Tag)));
			AddToCollection(ToPropertyString("PixelMode", m_document.PixelMode.ToString()));
			AddToCollection(ToPropertyString("Orientation", m_document.Orientation.ToString()));
			AddToCollection(ToPropertyString("PageHeight", m_document.PageHeight.ToString()));
			AddToCollection(ToPropertyString("PageWidth", m_document.PageWidth.ToString()));
			AddToCollection(ToPropertyString("MarginLeft", m_document.MarginLeft.ToString()));
			AddToCollection(ToPropertyString("MarginRight", m_document.MarginRight.ToString()));
			AddToCollection(ToPropertyString("MarginTop", m_document.MarginTop.ToString()));
			AddToCollection(ToPropertyString("MarginBottom", m_document.MarginBottom.ToString()));
			AddToCollection(ToPropertyString("PenColor", CDrawProperty.ColorToString(m_document.PenColor)));
			AddToCollection(ToPropertyString("PenWidth", m_document.PenWidth.ToString()));
			AddToCollection(ToPropertyString("PenStyle", m_document.PenStyle.ToString()));
			AddToCollection(ToPropertyString("PenOn", m_document.PenOn.ToString()));
			AddToCollection(ToPropertyString("FillColor", CDrawProperty.ColorToString(m_document.FillColor)));
			AddToCollection(ToPropertyString("FillStyle", m_document.FillStyle.ToString()));
			AddToCollection(ToPropertyString("FillOn", m_document.FillOn.ToString()));
			AddToCollection(ToPropertyString("TextColor", CDrawProperty.ColorToString(m_document.TextColor)));
			AddToCollection(ToPropertyString("LineSpace", m_document.LineSpace.ToString()));
			AddToCollection(ToPropertyString("FontName", CString.DQ(m_document.FontName)));
			AddToCollection(ToPropertyString("FontSize", m_document.FontSize.ToString()));
			AddToCollection(ToPropertyString("FontBold", m_document.FontBold.ToString()));
			AddToCollection(ToPropertyString("FontItalic", m_document.FontItalic.ToString()));
			AddToCollection(ToPropertyString("FontStrikeout", m_document.FontStrikeout.ToString()));
			AddToCollection(ToPropertyString("FontUnderline", m_document.FontUnderline.ToString()));
		}
		
		//----------------------------------
		// save mem buffer to file when file document
		private void SaveMemFile(CObject obj, int nPage) 
		{
			// With no script path, as when SaveDocument passes "", nothing is written and Data
			// keeps its original FileName.
			if(m_strFile=="") return;
			if(m_strFolder == "") m_strFolder = GetFolder(m_strFile, out m_strChildFolder);
			string name = CString.GetKeyValue(obj.Data, "FileName");
			// A FileName that already names an existing file is left unchanged, so only contents
			// held solely in memory are copied out.
			if(CIO.FileExists(name)) return;
			if(CString.Contain(name, "\\")) name = CString.RevGetPartAfter(name, "\\");
			// The page-index prefix keeps same-named attachments on different pages apart;
			// C:\img\logo.png on page 3 becomes 3_logo.png inside the attachment folder.
			name = "" + nPage + "_"+name;
			string child = m_strChildFolder + "\\" + name;
			string pfile = m_strFolder + "\\" + name;
			if(!CIO.FileExists(pfile)) 
			{		
				// If the folder is missing and cannot be created, emptying m_strFile makes
				// SaveMemFile a no-op for the rest of this export, and this object's Data stays
				// unchanged.
				if(!CIO.DirExists(m_strFolder) && !CIO.MakeDir(m_strFolder)) 
				{
					m_strFile = "";
					return;
				}
				
				if(obj.MemPropertyExists("Buffer")) 
				{
					byte[] buf = (byte[])obj.GetMemProperty("Buffer");
					if(buf!=null) CIO.WriteDataBuffer(pfile, buf);					
				}
				else if (obj.MemPropertyExists("Image")) 
				{
					CImage image = new CImage(null);
					// Metafile images are not written by this branch; Data is still rewritten
					// below either way.
					if(!image.IsMetafile(obj)) 
					{
						Image img = (Image)obj.GetMemProperty("Image");
						img.Save(pfile);
					}
				}
				
			}
			// Data is replaced as a whole with a path relative to the script's folder, such as
			// report_files\3_logo.png, so any other key=value entries it held are dropped.
			obj.Data = "FileName="+child;
		}
		/// <summary>
		/// Derives the attachment folder from the script path. Double forward slashes become
		/// backslashes, and the file name loses its extension and gains "_files". For
		/// C:\docs\report.txt it tries C:\docs\report_files, then report_files_2, report_files_3
		/// and so on until a folder with that name does not exist. The counter rises before first
		/// use, so no "_1" folder is produced, and outChildfolder receives only the last segment.
		/// </summary>
		private string GetFolder(string file, out string outChildfolder) 
		{
			string pfile = CString.ReplaceString(file, "//", "\\");
			
			string fn;
			string path1 = CString.SingleRevSplit(pfile, "\\", out fn);
			fn = CString.RevGetPartBefore(fn, ".");
			string base_fold = fn+"_files";
			path1 += "\\";
			outChildfolder =  base_fold;
			string pf = path1 + outChildfolder;

			int i = 1;
			while(CIO.DirExists(pf)) 
			{
				i++;
				outChildfolder = base_fold+"_"+i;
				pf = path1 + outChildfolder;
			}
			return pf;
		}

	}
}
