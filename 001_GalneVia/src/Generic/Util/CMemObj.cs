/*
 * Holds one byte buffer with its size and a target position; CMemStream treats POSITION_PUT as an
 * append and sums BufferSize, not the array length, when it sizes and copies entries.
 */
using System;

namespace Generic.Util
{
    class CMemObj
    {
        public const long POSITION_PUT = -1;

        private Byte[] m_buffer;
        /// <summary>
        /// BufferSize is kept separately from Buffer.Length and is the value CMemStream relies on.
        /// </summary>
        private long m_bufferSize;
        private long m_position;

        public CMemObj(Byte[] buffer, long buffersize, long position)
        {
            m_buffer = buffer;
            m_bufferSize = buffersize;
            m_position = position;
        }


        // default - put
        public CMemObj()
        {
            m_buffer = null;
            m_bufferSize = 0;
            // A default object is an empty put entry.
            m_position = POSITION_PUT;
        }

        public Byte[] Buffer
        {
            get
            {
                return m_buffer;
            }
            set
            {
                m_buffer = value;
            }
        }

        public long BufferSize
        {
            get
            {
                return m_bufferSize;
            }
            set
            {
                m_bufferSize = value;
            }
        }

        public long Position
        {
            get
            {
                return m_position;
            }
            set
            {
                m_position = value;
            }
        }


    }
}
