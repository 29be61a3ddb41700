/*
 * Holds one WebSocket frame's header fields and payload, and builds the wire bytes of an outgoing
 * frame. CreateTxPacket masks every frame it builds, drawing a random key when none is set.
 * IQWebSocketRxDataHandler fills these fields for received frames.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Net;
using System.Security.Cryptography;

namespace Honeywell.Bramelin.IQ.WebSocket
{
    public class IQWebSocketFrame
    {

        private bool m_FIN;
        private bool m_RSV1;
        private bool m_RSV2;
        private bool m_RSV3;
        private sbyte m_OpCode;
        private bool m_MASK;
        private Int64 m_PayLoadlength;
        private List<byte> m_MaskKey;
        private List<byte> m_PayLoadData;


        #region Public Properties

        public bool FIN
        {
            get { return m_FIN; }
            set { m_FIN = value; }
        }

        public bool RSV1
        {
            get { return m_RSV1; }
            set { m_RSV1 = value; }
        }

        public bool RSV2
        {
            get { return m_RSV2; }
            set { m_RSV2 = value; }
        }

        public bool RSV3
        {
            get { return m_RSV3; }
            set { m_RSV3 = value; }
        }

        public sbyte OpCode
        {
            get { return m_OpCode; }
            set { m_OpCode = value; }
        }

        public bool MASK
        {
            get { return m_MASK; }
            set { m_MASK = value; }
        }

        public Int64 PayLoadlength
        {
            get { return m_PayLoadlength; }
            set { m_PayLoadlength = value; }
        }

        public List<byte> MaskKey
        {
            get { return m_MaskKey; }
            // Setting a key also turns on masking.
            set { MASK = true; m_MaskKey = value; }
        }

        public List<byte> PayLoadData
        {
            get { return m_PayLoadData; }
            // The length follows the list: its Count, or 0 for null, so PayLoadlength matches the
            // data unless it is set directly.
            set
            {
                m_PayLoadData = value;
                if (m_PayLoadData != null)
                {
                    PayLoadlength = m_PayLoadData.Count();
                }
                else
                {
                    PayLoadlength = 0;
                }
            }
        }

        #endregion
        public IQWebSocketFrame()
        {


        }

        /// <summary>
        /// Builds the frame in this order: flags and opcode, a length byte with the mask bit,
        /// optional extended length, a 4-byte key, then the payload XOR-ed with the key.
        /// </summary>
        public byte[] CreateTxPacket()
        {
            if (!MASK)
            {
                MASK = true;
                using (RandomNumberGenerator rSeed = RandomNumberGenerator.Create())
                {
                    // A new 4-byte key comes from the cryptographic random generator whenever the
                    // frame is not already masked.
                    byte[] Seed = new byte[4];
                    rSeed.GetBytes(Seed);
                    MaskKey = Seed.ToList<byte>();
                }
            }

            int PayLengthBytes = 0;

            // Lengths up to 125 fit in the 7 length bits, lengths up to 65535 use marker 126 plus
            // 2 bytes, and larger lengths use marker 127 plus 8 bytes.
            if (PayLoadlength > 125)
            {
                if (PayLoadlength > UInt16.MaxValue)
                {
                    PayLengthBytes = 8;
                }
                else
                {
                    PayLengthBytes = 2;
                }
            }
            // Always reserves 4 key bytes, since MASK is true by this point.
            byte[] TxPacket = new byte[2 + PayLengthBytes + 4 + PayLoadlength];

            if (FIN)
            {
                TxPacket[0] |= 0x80;
            }
            if (RSV1)
            {
                TxPacket[0] |= 0x40;
            }
            if (RSV2)
            {
                TxPacket[0] |= 0x20;
            }
            if (RSV3)
            {
                TxPacket[0] |= 0x10;
            }
            TxPacket[0] |= (byte)((byte)OpCode & 0x0F);

            switch (PayLengthBytes)
            {
                case 0:
                    TxPacket[1] = (byte)(PayLoadlength & 0x7F);
                    break;
                case 2:
                    TxPacket[1] = 126;
                    UInt16 x = (UInt16)PayLoadlength;
                    // Big-endian: 300 gives 300/256 = 1 and 300%256 = 44, so the bytes are 0x01
                    // 0x2C.
                    TxPacket[2] = (byte)(x / 256);
                    TxPacket[3] = (byte)(x % 256);
                    break;
                case 8:
                    TxPacket[1] = 127;
                    // HostToNetworkOrder reorders the bytes so that BitConverter yields them most
                    // significant byte first.
                    byte[] pll = BitConverter.GetBytes((UInt64)IPAddress.HostToNetworkOrder(PayLoadlength));

                    for (int i = 0; i < 8; i++)
                    {
                        TxPacket[2 + i] = pll[i];
                    }
                    break;
            }

            byte[] mask = MaskKey.ToArray();

            if (MASK)
            {
                TxPacket[1] |= 0x80;
                for (int i = 0; i < mask.Length; i++)
                {
                    TxPacket[2 + PayLengthBytes + i] = mask[i];
                }
            }

            if (PayLoadlength > 0)
            {
                byte[] Data = PayLoadData.ToArray();
                for (int i = 0; i < Data.Length; i++)
                {
                    // The key repeats every 4 bytes; for example, payload byte 5 is XOR-ed with
                    // mask[1].
                    TxPacket[2 + PayLengthBytes + 4 + i] = (byte)(Data[i] ^ mask[i % 4]);
                }
            }
            return TxPacket;
        }

    }
}
