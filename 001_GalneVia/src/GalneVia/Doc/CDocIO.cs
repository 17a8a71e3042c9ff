/*
 * Serves as the front end for two save formats: a plain text script with attachments in a sibling
 * folder (SaveScript/LoadScript), and a single packed binary file holding the script and the
 * attachment bytes (SaveDocument/LoadDocument). One exporter instance is shared by both; its
 * buffer is cleared after a script write and rebuilt at the start of every export.
 */
using System.Collections.Specialized;
using SelvaNex;
using SelvaNex.AceView;
using Generic.Util;
using GalneVia.Util;

namespace GalneVia.Doc
{
	internal class CDocIO
	{
		private CDocExport m_clsDocExport;
		private CDocImport m_clsDocImport;
		private Document m_document;
		private CDoc m_clsDoc;
		private IO m_io;

		public CDocIO(Document document, CDoc clsDoc)
		{
			m_clsDocExport = new CDocExport(document, clsDoc);
			m_clsDocImport = new CDocImport(document, clsDoc);
			m_document = document;
			m_clsDoc = clsDoc;
			m_io = new IO();
		}
		public bool SaveScript(string file)  
		{
			StringCollection col = m_clsDocExport.GetMemDocument(file);
			bool bRet = m_io.WriteText(file, col);
			m_clsDocExport.Clear();
			return bRet;
		}
		public bool LoadScript(string file) 
		{
			StringCollection col = new StringCollection();
			if(m_io.ReadText(file, col)) 
			{
				m_document.SetProperty("FileName",file);
				return m_clsDocImport.LoadScript(col);
			}
			else 
			{
				return false;
			}
		}
		public bool SaveDocument(string file) 
		{
			// The empty path stops SaveMemFile from writing attachments to disk; CDocMemExport
			// embeds their bytes in the packed buffer instead.
			StringCollection col = m_clsDocExport.GetMemDocument("");
			byte[] bufScript = CStringColToBuffer.StringColToBuffer(col);
			CDocMemExport obj = new CDocMemExport();
			byte[] buf = obj.GetDocumentBuffer(m_document, m_clsDoc, bufScript);
			return CIO.WriteDataBuffer(file, buf);
		}
		public bool LoadDocument(string file) 
		{
			CDocMemImport obj = new CDocMemImport();
			return obj.LoadDocument(file, m_document, m_clsDoc);
		}
	}
	

}
