/*
 * Rebuilds a document from a buffer produced by CDocMemExport. The file is read whole, and the
 * header block up to the first empty line must start with "AceView:". The comma-separated sizes in
 * its Content-Disposition line cut the rest of the buffer into parts, in order. Part 0 is replayed
 * as a script through CDocImport, which recreates pages and objects. Each later part's payload is
 * then attached as the Buffer property of the object whose Name and page match its header.
 */
using System;
using System.IO;
using Generic.Util;
using CCD = GalneVia.Doc.CCD;
using CPage = SelvaNex.AceView.CPage;
using Document = SelvaNex.AceView.Document;
using CObject = SelvaNex.AceView.CObject;
using GalneVia.OM;
using GalneVia.Util;

namespace GalneVia.Doc
{
	/// <summary>
	///	CDocMemExport에서 생성한 바이너리 버퍼를 다시 Document로 되돌려 보낸다. 
	/// </summary>
	internal class CDocMemImport
	{
		/// <summary>
		/// One part: its header text, plus the payload bytes that follow the header, limited to
		/// FileSize.
		/// </summary>
		public struct MemFile
		{
			public string header;
			public byte[] buffer;
		}

		public CDocMemImport()
		{
		}

		public bool LoadDocument(string filename, Document document, CDoc clsDoc) 
		{
			CMemStream memStream = new CMemStream();
			// The document is cleared first, so a load that fails while reading the file or
			// checking the header leaves it empty.
			document.Clear();
			if(!DocumentFileToBuffer(filename, memStream)) return false;
			long outHeadersByteSize;
			Collection outBufferSizes;
			byte[] buf = memStream.GetBuffer();
			if(!GetDocumentHeaderInfo(buf, out outHeadersByteSize, out outBufferSizes)) return false;
			
			Collection colAttach = BufferToCollection(buf, outHeadersByteSize, outBufferSizes);
			// The script must be applied before the attachments, because SetBuffersToObjects looks
			// up objects that the script creates.
			if(!LoadScriptBuffer((byte[])colAttach.Item(0), document, clsDoc)) return false;
			SetBuffersToObjects(colAttach, document, clsDoc);
						
			return true;
		}
		private bool LoadScriptBuffer(byte[] scriptBuffer, Document document, CDoc clsDoc) 
		{
			MemFile mf = GetMemFile(scriptBuffer);
			IO io = new IO();
			System.Collections.Specialized.StringCollection col = new System.Collections.Specialized.StringCollection();
			if(!io.ReadText(mf.buffer, col)) return false;
			
			CDocImport obj = new CDocImport(document, clsDoc);
			if(!obj.LoadScript(col)) return false;
			
			return true;
		}

		private bool DocumentFileToBuffer(string filename, CMemStream stream) 
		{
			byte[] outBuffer = null;
			if(!CIO.LoadDataBuffer(filename, out outBuffer)) return false;
			if(outBuffer==null)  return false;
			stream.SetBuffer(outBuffer);
			return true;
		}
		private bool GetDocumentHeaderInfo(byte[] buffer, out long outHeadersByteSize, out Collection outBufferSizes) 
		{
			outHeadersByteSize = 0;
			outBufferSizes = null;
			long headerSize = GetBufferHeaderSize(buffer);
			string headerString = GetBufferHeaderString(buffer, headerSize); //바이너리->텍스트
			string strCustomHeader = CDocMemExport.STR_Product+":";
			if(!CString.StartWith(headerString, strCustomHeader))  return false;

			string strBufferSizes = CString.GetPartBetween(headerString, "Content-Disposition:", "\r\n");
			// The sizes stay as strings in header order, one per part, and BufferToCollection
			// parses each one as it reads.
			outBufferSizes = CString.StringToStringCollection(strBufferSizes.Trim(),",");
			outHeadersByteSize = headerSize;
			return true;
		}
		private string GetBufferHeaderString(byte[] buffer, long nHeaderSize) 
		{
			byte[] bufOut = new byte[nHeaderSize];
			MemoryStream ms = new MemoryStream(buffer);
			ms.Read(bufOut, 0, (int)nHeaderSize);
			ms.Close();
			return CBuffer.BufferToString(bufOut);
		}	
		private MemFile GetMemFile(byte[] buffer) 
		{
			long headerSize = GetBufferHeaderSize(buffer);
			string headerString = GetBufferHeaderString(buffer, headerSize); 

			string strContentDisposition = CString.GetPartBetween(headerString, "Content-Disposition:", "\r\n");
			string s = CString.GetKeyValue(strContentDisposition, "FileSize");
			long size = CString.ToLong(s);
			// Offset and size are clamped to the buffer: with a 1000-byte part, a 200-byte header
			// and FileSize 900, only the 800 available bytes are copied, and a negative size also
			// takes everything after the header.
			long offset = Math.Min(headerSize, (long)buffer.Length);
			long available = buffer.Length - offset;
			if(size < 0 || size > available) size = available;
			MemFile mf;
			mf.header = headerString;
			mf.buffer = CBuffer.CopyBuffer(buffer, offset, size);
			return mf;
		}

		// get header size 
		// need to be verified by user of this function, it doesn't chk the validity. looking for 2 'CrLf'
		private long GetBufferHeaderSize(byte[] buffer) 
		{
			MemoryStream stream = new MemoryStream(buffer);
			StreamReader strdr = new StreamReader(stream, CBuffer.GetEncoding());
			long nHeaderSize = 0;
			try {
			string txtReadLine;
			while ((txtReadLine = strdr.ReadLine()) != null) 
			{
				// Each non-empty line counts its characters plus two for CRLF, and the first empty
				// line adds its own two and ends the count; lines of 10 and 9 characters followed
				// by an empty line give 12 + 11 + 2 = 25.
				if (txtReadLine != "")
					nHeaderSize += txtReadLine.Length + 2;
				else 
				{
					nHeaderSize += 2;
					break;
				}
			}
			strdr.Close();
			stream.Close();
			// The character count is doubled to give bytes, which matches the buffer only when
			// CBuffer.GetEncoding uses two bytes per character; the example above returns 50. If
			// there is no empty line, every line is counted.
			return nHeaderSize * 2;
			}
			catch(Exception ex) 
			{
				string s = ex.Message;
				strdr.Close();
				stream.Close();
				// A size of 0 makes LoadDocument fail its prefix check; for a part, it means the
				// payload is taken from offset 0.
				return 0;
			}
		}

		
		private Collection BufferToCollection(byte[] docBuffer, long nHeaderByteSize, Collection colBufferSizes) 
		{
			Collection col = new Collection();
			MemoryStream mstream = new MemoryStream(docBuffer);
			mstream.Position = nHeaderByteSize;
			long nSize;
			string strSize;
			byte[] outBuffer;
			int count = colBufferSizes.Count;
			for(int i=0;i<count;i++) 
			{
				strSize = (string)colBufferSizes.Item(i);
				nSize = CString.ToLong(strSize);
				// Sizes are consumed in order from just past the header, and a size that is
				// negative or larger than what remains is cut to the remaining bytes; sizes 500
				// and 300 with 700 bytes left give parts of 500 and 200 bytes.
				long remaining = Math.Max(0L, mstream.Length - mstream.Position);
				if(nSize < 0 || nSize > remaining) nSize = remaining;
				outBuffer = new byte[nSize];
				mstream.Read(outBuffer, 0, (int)nSize);		
				col.Add(outBuffer);
			}
			mstream.Close();
			return col;
		}
		private void SetBuffersToObjects(Collection colBuffers, Document document, CDoc clsDoc) 
		{
			MemFile mf;
			// Index 0 is the script part, already applied, so attachments start at 1.
			for(int i=1; i<colBuffers.Count; i++) 
			{
				mf = GetMemFile((byte[])colBuffers.Item(i));
				SetBufferToObject(mf, document, clsDoc);
			}
		}
		private void SetBufferToObject(MemFile mf, Document document, CDoc clsDoc) 
		{
			string strContentDisposition = CString.GetPartBetween(mf.header, "Content-Disposition:", "\r\n");
			// The disposition text is split into key/value pairs at ';' and '='; Name keeps its
			// quotes until RemoveDQ removes them.
			CCollection param = CString.StringToCCollection(strContentDisposition, ";", "=");
			int type = CString.ToInteger(param.Item("Type"));
			int nPage = CString.ToInteger(param.Item("Page"));
			string key = (string) param.Item("Name");
			key = CString.RemoveDQ(key);

			CPage page = clsDoc.GetPage(nPage);
			// Parts for pages the script did not create are dropped, as are parts whose Name
			// matches no object on the page.
			if(page==null) return;
			
			OM.CObjectMaster om = page.omObjectList;
			CObject obj = (CObject)om.GetObjectKeywordValue(key, "secData", "keyObject");
			if(obj != null) 
			{
				byte[] b = mf.buffer;
				// Stored under the same "Buffer" key that both exporters read, so a reloaded
				// document can be saved again with its attachments.
				obj.SetMemProperty("Buffer", b);
			}
		}
	}
}
