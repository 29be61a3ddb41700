/*
 * Gathers received bytes in one list and splits complete WebSocket frames off its front. The
 * header properties read the first bytes of that list, so they describe whichever frame currently
 * starts it. GetWebSocketFrame returns null until a whole frame has arrived, and removes the
 * frame's bytes when it returns one.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Honeywell.Bramelin.IQ.WebSocket
{
    public class IQWebSocketRxDataHandler
    {
        private List<byte> m_RxBuf = new List<byte>();

        #region Public class methodes

        public void AddRxData(byte[] RxBuf, int RxLength)
        {
            // Copies only the first RxLength bytes, so the caller can reuse its buffer at once.
            m_RxBuf.AddRange(RxBuf.Take(RxLength));


        }


        /// <summary>
        /// Example: bytes 0x81 0x05 followed by 5 payload bytes give LenSizeBytes 0, no mask and
        /// Len 5. MinLen is then 7, so the frame is returned once 7 bytes are buffered.
        /// </summary>
        public IQWebSocketFrame GetWebSocketFrame()
        {
            IQWebSocketFrame f = null;
            if (m_RxBuf.Count >= 2)
            {
                int LenSizeBytes = ExtraPayLoadHeaderSize;
                int maskbytes = MASK ? 4 : 0;
                long Len = PayLoadLenght;
                long MinLen = 2 + LenSizeBytes + (long)maskbytes + Len;
                // Len is -1 while the extended length bytes are still missing, and the frame waits
                // for more data.
                if ((Len >= 0) && (m_RxBuf.Count >= MinLen))
                {
                    f = new IQWebSocketFrame();
                    f.FIN = FIN;
                    f.RSV1 = RSV1;
                    f.RSV2 = RSV2;
                    f.RSV3 = RSV3;
                    f.OpCode = OpCode;
                    f.MASK = MASK;
                    f.PayLoadlength = Len;

                    if (MASK)
                    {
                        f.MaskKey = m_RxBuf.GetRange(2 + LenSizeBytes, 4);
                    }

                    if (Len > 0)
                    {
                        if (MASK)
                        {
                            f.PayLoadData = m_RxBuf.GetRange(2 + LenSizeBytes + 4, (int)Len);
                            for (int i = 0; i < f.PayLoadData.Count; i++)
                            {
                                // Removes the mask in place, so callers receive plain payload
                                // bytes.
                                f.PayLoadData[i] = (byte)(f.PayLoadData[i] ^ f.MaskKey[i % 4]);
                            }
                        }
                        else
                        {
                            f.PayLoadData = m_RxBuf.GetRange(2 + LenSizeBytes, (int)Len);
                        }
                    }
                    // Only the bytes of this frame are removed; any bytes of the next frame stay
                    // for the next call.
                    m_RxBuf.RemoveRange(0, (int)MinLen);

                }
            }
            return f;
        }


        #endregion


        public bool FIN
        {
            get
            {
                if (m_RxBuf.Count == 0) return false;
                return ( (m_RxBuf[0] & 0x80) != 0);
            }
        }

        public bool RSV1
        {
            get
            {
                if (m_RxBuf.Count == 0) return false;
                return ((m_RxBuf[0] & 0x40) != 0);
            }
        }

        public bool RSV2
        {
            get
            {
                if (m_RxBuf.Count == 0) return false;
                return ((m_RxBuf[0] & 0x20) != 0);
            }
        }

        public bool RSV3
        {
            get
            {
                if (m_RxBuf.Count == 0) return false;
                return ((m_RxBuf[0] & 0x10) != 0);
            }
        }

        public sbyte OpCode
        {
            get
            {
                // -1 marks an empty buffer, which matches none of the opcodes EndRead handles.
                if (m_RxBuf.Count == 0) return -1;
                return (sbyte)(m_RxBuf[0] & 0x0F);
            }
        }

        public bool MASK
        {
            get
            {
                if (m_RxBuf.Count < 2) return false;
                return ((m_RxBuf[1] & 0x80) != 0);
            }
        }

        /// <summary>
        /// -1 means fewer than 2 bytes, so the length field is not yet known.
        /// </summary>
        public int ExtraPayLoadHeaderSize
        {
            get
            {
                int retcode = -1;
                if (m_RxBuf.Count >= 2)
                {
                    switch (m_RxBuf[1] & 0x7F)
                    {
                        case 126:
                            retcode = 2;
                            break;
                        case 127:
                            retcode = 8;
                            break;
                        default:
                            retcode = 0;
                            break;
                    }
                }
                return retcode;
            }
        }

        /// <summary>
        /// -1 when the bytes holding the length have not all arrived.
        /// </summary>
        public Int64 PayLoadLenght
        {
            get
            {
                Int64 retcode = -1;
                switch(ExtraPayLoadHeaderSize)
                {
                    case 0:
                        if (m_RxBuf.Count >= 2)
                        {
                            retcode = ((m_RxBuf[1] & 0x7F) << 0);
                        }
                        break;
                    case 2:
                        if (m_RxBuf.Count >= 4)
                        {
                            // Big-endian: 0x01 0x2C gives 300.
                            retcode = ((m_RxBuf[2] << 8) | (m_RxBuf[3] << 0));
                        }
                        break;
                    case 8:
                        if (m_RxBuf.Count >= 10)
                        {
                            retcode = 0;
                            for (int i = 0; i < 8; i++)
                            {
                                // Shifts in one byte at a time, most significant first, across the
                                // 8 length bytes.
                                retcode = retcode << 8;
                                retcode |= (m_RxBuf[2 + i] << 0);
                            }
                        }
                        break;
                    default:
                        break;
                }
                return retcode;
            }
        }

    }
}
