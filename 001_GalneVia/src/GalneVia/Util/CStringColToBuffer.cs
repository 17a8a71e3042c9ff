using System.Collections.Specialized;
using System.Text;
using Generic.Util;

namespace GalneVia.Util
{
	/// <summary>
	/// Turns script lines into the byte buffer that IO.ReadText(byte[]) reads back.
	/// </summary>
	internal class CStringColToBuffer
	{
		/// <summary>
		/// Each line is ended by CRLF and the text is encoded as CBuffer encodes it (UTF-16
		/// little-endian), without a byte order mark.
		/// </summary>
		public static byte[] StringColToBuffer(StringCollection col)
		{
			StringBuilder sb = new StringBuilder();

			for(int i=0;i<col.Count;i++)
			{	sb.Append(col[i]);
				sb.Append(IO.CRLF);
			}

			return CBuffer.StringToBuffer(sb.ToString());
		}
	}
}
