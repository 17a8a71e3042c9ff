/*
 * Plays a metafile into a rectangle by enumerating its records and replaying each one through a
 * callback. Draw stores the metafile and the callback delegate in static fields before enumeration
 * starts, and the callback reads that field. Calls therefore share one slot.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace GalneVia.Draw
{
	/// <summary>
	/// Summary description for CMetafile.
	/// </summary>
	internal class CMetafile
	{
		private static Metafile m_metafile;
		/// <summary>
		/// Kept in a field so the delegate stays referenced while the enumeration calls it.
		/// </summary>
		private static Graphics.EnumerateMetafileProc metafileDelegate;

		public static void Draw(Graphics g, Metafile mf, float x, float y, float w, float h)
		{
			m_metafile = mf;

			RectangleF rectF = new RectangleF(x, y, w, h);
			metafileDelegate = new Graphics.EnumerateMetafileProc(MetafileCallback);					

			g.EnumerateMetafile(m_metafile, rectF, metafileDelegate);
		}

		private static bool MetafileCallback( EmfPlusRecordType recordType, int flags, int dataSize, IntPtr data, PlayRecordCallback callbackData)
		{
			// Record data is copied into a managed array when present. A record without data is
			// replayed with a null array.
			byte[] dataArray = null;

			if(data != IntPtr.Zero)
			{
				dataArray = new byte[dataSize];
				System.Runtime.InteropServices.Marshal.Copy(data, dataArray, 0, dataSize);
			}

			// do not modify anything here, unless absolutely necessary
			m_metafile.PlayRecord( recordType, flags, dataSize, dataArray);

			// Returning true continues the enumeration through all records.
			return true;
		}
	}
}
