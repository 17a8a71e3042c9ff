/*
 * Packs the exported script and the bytes of every file, image and metafile object into one
 * buffer. Each item becomes a self-contained part with its own boundary, Content-Disposition
 * fields (Name, Type, FileName, FileSize, Page) and closing boundary; the script part always comes
 * first, with page 0. A text header block is then inserted at offset 0. It carries the total part
 * length and, in its Content-Disposition line, the part sizes that CDocMemImport uses to cut the
 * buffer back into parts.
 */
using System;
using Generic.Util;
using GalneVia.OM;
using SelvaNex.AceView;

namespace GalneVia.Doc
{
	/// <summary>
	///BufferSize를 헤더로 해서 Header+ScriptImg+Imgs 구성
	///	AceView: Product=AceView100; DocVersion=100\r\n
	///		Content-Length: 4789760\r\n
	///		Content-Disposition: (buffer sizes)\r\n
	///		Content-Type: multipart/form-data; boundary=---------------------------7d33b92ca0399\r\n
	///		Accept: image/gif, image/x-xbitmap, image/jpeg, image/pjpeg, */*\r\n
	///		Accept-Language: en-us\r\n
	///		\r\n
	///		-----------------------------7d33b92ca0399\r\n"
	///		Content-Disposition: form-data; Name="AceScript"; Type=53; FileName="AceScript.txt"; FileSize=88881; Page=0\r\n
	///		Content-Type: application/octet-stream\r\n
	///		\r\n
	///		....
	///		\r\n
	///		-----------------------------7d33b92ca0399--\r\n
	/// </summary>
	internal class CDocMemExport
	{
		
		public const string CRLF = "\r\n";

		//----------------------------------------------------------
		// const 
		//----------------------------------------------------------
		public const string				STR_Product = "AceView";
		/// <summary>
		/// Written after "AceView: " on the first header line; the importer only checks that the
		/// header text starts with "AceView:".
		/// </summary>
		public const string				STR_CustomHeader = "Product="+STR_Product+"100; DocVersion=100";
		/// <summary>
		/// Same text as the literal boundary that AddMemFile writes around each part.
		/// </summary>
		public const string				STR_Boundary = "---------------------------7d33b92ca0399";
		public const string CrLf = CRLF;
		
		//----------------------------------------------------------
		// item name
		//----------------------------------------------------------
		public const string NAM_AceScript = "AceScript";
		public const string NAM_AceScriptFile = "AceScript.txt";
		public const string NAM_AceScriptID = "0.AceScript";
		
		//----------------------------------------------------------
		// separator
		//----------------------------------------------------------
		public const string DOC_SEP_HeaderName = ":";
		public const string DOC_SEP_Section = "\r\n\r\n";
		
		//----------------------------------------------------------
		// Header field name
		//----------------------------------------------------------
		public const string DOC_HDR_ContentType = "Content-Type:";
		public const string DOC_HDR_ContentDisposition = "Content-Disposition:";
		
		//----------------------------------------------------------
		// Key name
		//----------------------------------------------------------
		public const string SKEY_boundary         = "boundary";
		public const string SKEY_Name    = "Name";
		public const string SKEY_FileName= "FileName";
		public const string SKEY_FileSize= "FileSize";
		public const string SKEY_Page    = "Page";
		public const string SKEY_Buffer  = "Buffer";
		public const string SKEY_BufferSize  = "BufferSize";
		public const string SKEY_Type    = "Type";

		//----------------------------------------------------------
		// separator
		//----------------------------------------------------------
		public const string SSEP_Item           = ";";
		public const string SSEP_Value          = "=";
		public const string SSEP_Dir            = "\\";
		public const string STR_Dot            = ".";


		//----------------------------------------------------------
		// string
		//----------------------------------------------------------
		public const string STR_EMPTY		="";
		public const string STR_0			="0";
		
		public CDocMemExport()
		{
		}

		public byte[] GetDocumentBuffer(SelvaNex.AceView.Document document, CDoc clsDoc, byte[] pScriptBuffer) 
		{
			CMemStream stream = new CMemStream();
			// The script goes first so the importer can treat part 0 as the script and every later
			// part as an object attachment.
			AddMemFile(stream, NAM_AceScript, CObject.SCRIPT, NAM_AceScriptFile, pScriptBuffer, 0);
			
			AddMemFilesForDocument(stream, document, clsDoc);
			
			long buffSize;
			// GetBufferSizes returns the size list placed in the header and a total through
			// buffSize; if that total differs from the length Update reports, null is returned and
			// no buffer is built.
			string strBufferSizes = stream.GetBufferSizes(out buffSize);
			
			long len1 = stream.Update();
			
			if(buffSize!=len1) return null;
			string  headers = GetHeaders(len1, strBufferSizes);
			
			// Headers are inserted at the front only after the parts are final, because the header
			// text contains their combined length and sizes.
			stream.Insert(headers, 0);

			return stream.GetBuffer();
		}
		/// <summary>
		/// The last header line has no CRLF of its own; DOC_SEP_Section supplies it plus the empty
		/// line that GetBufferHeaderSize uses to find where the header ends. Content-Length is the
		/// length of the parts alone, not including this header.
		/// </summary>
		private string GetHeaders(long nContentLen, string strBufferSizes) 
		{
			string s = "";
			s += STR_Product+DOC_SEP_HeaderName+" "+STR_CustomHeader+CRLF;
			s += "Content-Length"+DOC_SEP_HeaderName+" "+nContentLen+CRLF;
			s += DOC_HDR_ContentDisposition+" "+strBufferSizes+CRLF;
			s += DOC_HDR_ContentType+" multipart/form-data; boundary="+STR_Boundary+CRLF;
			s += "Accept"+DOC_SEP_HeaderName+" image/gif, image/x-xbitmap, image/jpeg, image/pjpeg, */*"+CRLF;
			s += "Accept-Language"+DOC_SEP_HeaderName+" en-us";
			s += DOC_SEP_Section;
			return s;
		}
		private void AddMemFilesForDocument(CMemStream stream, SelvaNex.AceView.Document document, CDoc clsDoc) 
		{
			int count = document.PageCount;

			for(int i=0; i<count; i++) 
			{
				CPage page = clsDoc.GetPage(i);
				AddMemFilesForPage(stream, page, i);
			}
		}
		// docBuffer += bufferSize + buffer..
		private void AddMemFile(CMemStream docStream, string name, int type, string filename, byte[] pBuffer, int page)
		{	
			// Each part is built in its own stream and appended with a single Put, so the document
			// stream receives one block per part.
			CMemStream stream = new CMemStream();
			long buffSize = pBuffer.Length;
			
			stream.Put("-----------------------------7d33b92ca0399"+CRLF);
			
			// FileSize records only the payload length, which lets the reader drop the trailing
			// CRLF and closing boundary when extracting the bytes; Name and Page are what the
			// importer uses to find the owning object again.
			stream.Put("Content-Disposition: form-data; Name=\"" + name +
				"\"; Type=" + type +
				"; FileName=\"" + filename +
				"\"; FileSize=" + buffSize +
				"; Page=" + page + CRLF);

			stream.Put("Content-Type: application/octet-stream"+CRLF);
			stream.Put(CRLF);
			stream.Put(pBuffer, buffSize, false);
			stream.Put(CRLF);
			stream.Put("-----------------------------7d33b92ca0399--"+CRLF);

			long ln = stream.Update();
			byte[] bufTemp = stream.GetBuffer();
			
			docStream.Put(bufTemp, ln, false);
		}
		/// <summary>
		/// Skips objects with no keyObject entry and any type other than file, image or metafile;
		/// the return value only tells whether the page had any objects.
		/// </summary>
		private bool AddMemFilesForPage(CMemStream stream, CPage page, int nPage)
		{
			OM.CObjectMaster objectList = page.omObjectList;
			int count = objectList.Count();
			if(count<=0)
				return false;

			string strObj;
			CObject obj;
			for(int j=0;j<count;j++) 
			{
				strObj = objectList.GetObjectName(j);
				obj = (CObject)objectList.GetObjectKeywordValue(strObj, "secData", "keyObject");
				if(obj != null) 
				{
					if(((obj.Type == CObject.FILE)||(obj.Type == CObject.IMAGE)
						||(obj.Type == CObject.META))) 
					{
						AddMemFileForObject(stream, obj, nPage);
					}
				}
			}
			return true;
		}
		/// <summary>
		/// Prefers the file named by FileName in Data when it exists on disk, and otherwise uses
		/// the in-memory Buffer property. If the file load fails or neither source yields bytes,
		/// the object gets no part. The FileName written in the part header is the Data value even
		/// when the bytes came from memory.
		/// </summary>
		private void AddMemFileForObject(CMemStream stream, CObject obj, int nPage) 
		{
			byte[] buf=null;
			string s = obj.Data;
			string strFile = CString.GetKeyValue(s , SKEY_FileName);

			if(CIO.FileExists(strFile)) 
			{
				if(!CIO.LoadDataBuffer(strFile, out buf)) return;
			}
			else if(obj.MemPropertyExists(SKEY_Buffer)) 
			{
				buf = (byte[])obj.GetMemProperty(SKEY_Buffer);
			}
			if(buf==null) return;
				
			AddMemFile(stream, obj.Name, obj.Type, strFile, buf, nPage);
		}
	}
}
