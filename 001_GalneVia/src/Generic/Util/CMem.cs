/*
 * Static byte-array helpers modeled on memcpy and memset, plus joining arrays and inserting one
 * into another. Combine and Insert can return one of their inputs unchanged instead of a new
 * array.
 */
using System;
using System.Collections.Generic;

namespace Generic.Util
{
    // CMem handles static methods for memory, just like memcpy, memset
    class CMem
    {
        public CMem()
        {
        }

        public static byte[] Copy(byte[] dest, byte[] src, long index)
        {
            // Array.CopyTo throws if src does not fit in dest starting at index.
            src.CopyTo(dest, index);
            return dest;
        }

        public static byte[] Clone(byte[] src)
        {
            return (byte[])src.Clone();
        }

        public static void Set(byte[] dest, byte c, long count)
        {
            for (long i = 0; i < count; i++)
            {
                dest[i] = c;
            }
        }

        public static byte[] Alloc(long buffersize)
        {
            return new byte[buffersize];
        }


        public static byte[] Combine(byte[] buffer1, byte[] buffer2)
        {
            if (buffer1 == null)
            {
                // When one side is null, the other array is returned as is, not copied.
                return buffer2;
            }
            if (buffer2 == null)
            {
                return buffer1;
            }
            long size = buffer1.Length + buffer2.Length;

            byte[] dest = Alloc(size);

            dest = Copy(dest, buffer1, 0);
            dest = Copy(dest, buffer2, buffer1.Length);

            return dest;
        }

        // copies the buffer to a new buffer at the position

        public static byte[] Insert(byte[] dest, byte[] src, long position)
        {
            if (src == null || src.Length == 0 || position < 0)
            {
                return dest;
            }

            long src_size = src.Length;
            long dest_size = dest == null ? 0 : dest.Length;

            // A position at or past the end appends, so position 4 in a 4-byte dest is an append.
            if (position > dest_size - 1)
            {
                return Combine(dest, src);
            }

            if (position == 0)
            {
                return Combine(src, dest);
            }

            long size = dest_size + src_size;

            byte[] d = Alloc(size);

            d = Copy(d, dest, 0);
            // For dest [a,b,c,d], src [x,y] and position 2, the first copy gives a b c d 0 0,
            // shifting the tail gives a b c d c d, and writing src gives a b x y c d.
            Array.Copy(dest, position, d, position + src_size, dest_size - position);
            d = Copy(d, src, position);

            return d;
        }
    }
}
