using System;

namespace Generic.Util
{
    // MemStream is just like an open stream, ready for write
    // Use GetBufferSizes method for inconsistent file system OS like Windows SE
    // to separate buffer chunk

    class CMemStream
    {
        private long m_position;
        private Collection m_pMemObjMap;

        private Byte[] m_pBuffer;		// Buffer content is always updated (Update or Clear)
        private long m_nBufferSize;

        public CMemStream()
        {
            m_pMemObjMap = new Collection();
            Reset();
        }

        public long Position
        {
            get { return m_position; }
            set { m_position = value; }
        }

        // This method does not reset buffersize but rather return it

        public String GetBufferSizes(out long outBufferSize)
        {
            CMemObj pMemObj;

            int nCount = m_pMemObjMap.Count;

            String pszSizes = "";

            long totalbuffersize = 0;
            for (int i = 0; i < nCount; i++)
            {
                // Add To File - Put

                pMemObj = (CMemObj)(m_pMemObjMap.Item(i));
                // The comma is only skipped when i is 0, so a non-put first entry leads to a
                // leading comma.
                if (pMemObj.Position == CMemObj.POSITION_PUT)			// -1
                {
                    if (i > 0)
                    {
                        pszSizes = pszSizes + ",";
                    }
                    pszSizes = pszSizes + pMemObj.BufferSize.ToString();
                    totalbuffersize = totalbuffersize + pMemObj.BufferSize;
                }
            }
            outBufferSize = totalbuffersize;
            return pszSizes;
        }

        private void Reset()
        {
            m_pBuffer = null;
            m_nBufferSize = 0;
            m_position = 0;
        }

        private void ClearMap()
        {
            m_pMemObjMap.Clear();
        }

        public void Clear()
        {
            Reset();
            ClearMap();
        }

        public Byte[] GetBuffer()
        {
            return m_pBuffer;

        }

        public void SetBuffer(Byte[] pBuffer)
        {
            m_nBufferSize = pBuffer.Length;

            m_pBuffer = pBuffer;

        }

        // When put, everyting is added to memory. text string and binary, memory efficient
        public void Put(String data)
        {
            Byte[] buf = CBuffer.StringToBuffer(data);
            int size = buf.Length;
            // The string bytes are copied into a new buffer, so the caller's array is not kept.
            Put(buf, size, true);
        }


        public void Put(Byte[] buf, long size, bool bCreateNewBuffer)
        {
            AddNewObj(buf, size, CMemObj.POSITION_PUT, bCreateNewBuffer);
        }

        public void Insert(String data, long position)
        {
            Byte[] buf = CBuffer.StringToBuffer(data);
            int size = buf.Length;
            Insert(buf, size, position);
        }

        public void Insert(Byte[] buf, long size, long position)
        {
            // Pending puts must be merged before inserting, or the position would refer to a stale
            // buffer.
            Update();        // delete map, and assemble map objects

            // copies the buffer to a new buffer at the position
            Byte[] pDest = CMem.Insert(m_pBuffer, buf, position);

            if (pDest != null)
            {
                m_pBuffer = pDest;
                // The size grows even when CMem.Insert returned dest unchanged for a position
                // below zero.
                m_nBufferSize += size;
            }

        }

        // this method is used everytime we need to get return
        public long Update()
        {
            // speed up when there is no doc manipulation
            if (m_pMemObjMap.Count == 0)
            {
                return m_nBufferSize;
            }

            Byte[] pBufferForInsert;
            long bufferInsertSize;
            Byte[] pNewBuffer;
            pBufferForInsert = AssembleMemObjects(out bufferInsertSize);

            if (bufferInsertSize > 0)
            {
                pNewBuffer = CMem.Combine(m_pBuffer, pBufferForInsert);
                m_pBuffer = pNewBuffer;
                m_nBufferSize += bufferInsertSize;
            }

            // The map must be emptied so the same puts are not appended again on the next Update.
            ClearMap();				// !very important to prepare for another memory management
            return m_nBufferSize;
        }

        private void AddNewObj(Byte[] buf, long size, long position, bool bCreateNewBuffer)
        {
            CMemObj pMemObj = NewObj(buf, size, position, bCreateNewBuffer);
            m_pMemObjMap.Add(pMemObj);
        }



        private CMemObj NewObj(Byte[] buf, long size, long position, bool bCreateNewBuffer)
        {
            Byte[] pNewBuffer;
            if (bCreateNewBuffer)
            {
                pNewBuffer = CMem.Alloc(size);
                CMem.Copy(pNewBuffer, buf, 0);
            }
            else
            {
                // Without a copy, the stream shares the caller's array, and later changes to it
                // show up in the output.
                pNewBuffer = buf;
            }
            return new CMemObj(pNewBuffer, size, position);
        }

        // Long buffer size, make the buffer out to be huge - overflow
        // this is not nice, however this is the system we are stuck with
        // Array size also cannot exceed Int32

        private Byte[] AssembleMemObjects(out long buffersize)
        {
            long putsize;
            long insertsize;
            long msize = GetMemMapSize(out putsize, out insertsize);
            // Insert-type objects are counted in msize but never copied, so their share stays
            // zero-filled.
            Byte[] pBuffer = CMem.Alloc(msize);

            // put position only for now
            pBuffer = PutMemObjects(pBuffer);

            buffersize = msize;

            return pBuffer;
        }

        // we do not support inserting sequence of object to be legacy or binary mixed
        // have normal data just one insert or put at it
        // we do not support Insert & Put on the same section

        private long GetMemMapSize(out long putsize, out long insertsize)
        {
            CMemObj pMemObj;
            long putObjSize = 0;
            long insertObjSize = 0;
            for (int i = 0, nCount = m_pMemObjMap.Count; i < nCount; i++)
            {
                pMemObj = (CMemObj)(m_pMemObjMap.Item(i));
                if (pMemObj.Position == CMemObj.POSITION_PUT)
                {
                    putObjSize = putObjSize + pMemObj.BufferSize;
                }
                else
                {
                    insertObjSize = insertObjSize + pMemObj.BufferSize;
                }
            }
            putsize = putObjSize;
            insertsize = insertObjSize;
            return putObjSize + insertObjSize;
        }


        private Byte[] PutMemObjects(Byte[] pBuffer)
        {
            CMemObj pMemObj;
            Byte[] buf = pBuffer;
            long pos = 0;
            for (int i = 0, nCount = m_pMemObjMap.Count; i < nCount; i++)
            {
                // Add To File - Put

                pMemObj = (CMemObj)(m_pMemObjMap.Item(i));
                if (pMemObj.Position == CMemObj.POSITION_PUT)			// -1
                {
                    CMem.Copy(buf, pMemObj.Buffer, pos);
                    pos = pos + pMemObj.BufferSize;
                }
            }
            return buf;
        }
    }
}
