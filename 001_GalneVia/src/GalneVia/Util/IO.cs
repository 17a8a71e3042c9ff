/*
 * Writes lines of text to a file, replacing any existing file, and reads text lines from a file or
 * a byte buffer into a StringCollection. Both read paths pass through the private StreamReader
 * overload, which appends each line to the caller's collection and then closes the reader.
 */
using System.IO;
using System.Text;
using System.Collections.Specialized;

namespace GalneVia.Util
{
	/// <summary>
	/// Summary description for IO.
	/// </summary>
	internal class IO
	{	public const string CRLF = "\r\n";
		public IO()
		{
		}
		public bool	WriteText(string filename, StringCollection	v)
		{	if(File.Exists(filename))	File.Delete(filename);

			StreamWriter	file = File.CreateText(filename);


			for(int i=0;i<v.Count;i++)
			{	file.WriteLine(v[i]);
			}

			file.Close();
			
			return true;
		}
		public bool WriteText(string filename, string data)
		{
			if(File.Exists(filename))	File.Delete(filename);

			StreamWriter	file = File.CreateText(filename);

			file.WriteLine(data);

			file.Close();
			return true;
		}
		public bool ReadText(string filename, StringCollection	v)
		{	if(File.Exists(filename) == false)	return false;

			StreamReader	file = File.OpenText(filename);

			return ReadText(file,v);
		}
		/// <summary>
		/// Bytes are decoded as UTF-16 little-endian unless a byte order mark says otherwise.
		/// </summary>
		public bool ReadText(byte[] buffer,StringCollection v)
		{	
			MemoryStream	m = new MemoryStream(buffer);

			StreamReader	file = new StreamReader(m,Encoding.Unicode);

			return  ReadText(file,v);
			
		}
		private bool ReadText(StreamReader r,StringCollection	v)
		{
			while(r.Peek() != -1)
				v.Add(r.ReadLine());

			r.Close();
			return true;
		}
	}
}
