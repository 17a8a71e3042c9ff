/*
 * Moves data between streams, byte arrays and strings. Strings are encoded as UTF-16 little-endian
 * through GetEncoding, two bytes per character. The "Ascii" methods convert between that layout
 * and one byte per character by dropping or adding the high byte of each UTF-16 unit.
 */
using System;
using System.Text;
using System.IO;

namespace Generic.Util
{
    class CBuffer
    {
        // Put in our buffer (array of bytes)

        public static bool StreamToBuffer(Stream stream, out byte[] outBuffer)
        {
            outBuffer = null;
            if (stream == null)
            {
                // A null stream or any exception returns false and leaves outBuffer null.
                return false;
            }
            try
            {
                // The buffer is sized from the whole stream length, cast to int.
                int size = (int)(stream.Length);
                byte[] buffer = new byte[size];
                stream.Read(buffer, 0, size);
                outBuffer = buffer;
                return true;
            }
            catch (Exception exception)
            {
                String msg = exception.Message;
                return false;
            }
        }

        public static System.Text.Encoding GetEncoding()
        {
            // Encoding.Unicode is UTF-16 little-endian, and its GetBytes adds no byte order mark.
            return System.Text.Encoding.Unicode;
        }

        public static string BufferToString(Byte[] buffer)
        {
            if (buffer == null)
            {
                return "";
            }
            System.Text.Encoding encode = GetEncoding();
            return encode.GetString(buffer);
        }

        public static byte[] StringToBuffer(string data)
        {
            System.Text.Encoding encode = GetEncoding();
            return encode.GetBytes(data);
        }
        // MS Unicode to Ascii

        public static byte[] UnicodeStringToAsciiBytes(string unicodeString)
        {
            System.Text.Encoding encode = GetEncoding();
            byte[] unicodeBytes = encode.GetBytes(unicodeString);			//Here unicode has 2 bytes / char
            int nBytes = unicodeBytes.Length / 2;
            byte[] unicodeAnsiBytes = new byte[nBytes];

            for (int i = 0; i < nBytes; i++)
            {
                // Only the low byte of each UTF-16 unit is kept: "Aé" becomes 0x41 0xE9, and a
                // character above U+00FF loses its high byte, so U+0141 also gives 0x41.
                unicodeAnsiBytes[i] = unicodeBytes[i * 2];		// get the lower byte - remove the upper byte
            }

            return unicodeAnsiBytes;
        }

        public static byte[] AsciiBytesToUnicodeBytes(byte[] asciiBytes)
        {
            int nBytes = asciiBytes.Length;
            int nUnicodeBytes = 2 * nBytes;						// a char is 2 bytes in mem in UNICODE
            byte[] unicodeBytes = new byte[nUnicodeBytes];

            for (int i = 0; i < nBytes; i++)
            {
                unicodeBytes[i * 2] = asciiBytes[i];			// set the lower byte
                // Each byte becomes the character with the same code, from 0 to 255.
                unicodeBytes[i * 2 + 1] = 0;			// set the upper byte to null
            }
            return unicodeBytes;
        }

        public static string UnicodeBytesToUnicodeString(byte[] bytes)
        {
            if (bytes == null)
            {
                return "";
            }
            System.Text.Encoding encode = GetEncoding();
            return encode.GetString(bytes);
        }

        public static string AsciiBytesToUnicodeString(byte[] bytes)
        {
            byte[] unicodeBytes = AsciiBytesToUnicodeBytes(bytes);
            return UnicodeBytesToUnicodeString(unicodeBytes);
        }


        public static byte[] CopyBuffer(byte[] buffer, long position, long bytecount)
        {
            byte[] buf;

            buf = new byte[bytecount];
            MemoryStream ms = new MemoryStream(buffer);

            ms.Position = position;
            // If position plus bytecount runs past the end of buffer, the tail of the result stays
            // zero.
            ms.Read(buf, 0, (int)bytecount);
            ms.Close();

            return buf;
        }

    }
}
