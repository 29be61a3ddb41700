// Stand-in for the BACnet library (not served here): BACnet/IP framing (BVLC, NPDU) and the
// tag encoding of ASHRAE 135 for the services that BacnetClient and BacnetDeviceStandIn use.
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace System.IO.BACnet
{
    /// <summary>
    /// BacnetWriter builds an APDU tag by tag and then wraps it in BVLC and NPDU headers.
    /// BacnetReader walks a packet from a given position: IstKontext, IstOeffnend and
    /// IstSchliessend read one tag header and rewind when it is not the wanted tag.
    /// </summary>
    internal class BacnetWriter
    {
        public readonly List<byte> Daten = new List<byte>();

        public BacnetWriter Bytes(params byte[] b) { Daten.AddRange(b); return this; }

        /// <summary>
        /// Lengths of 65536 or more have no encoding in this stub; the standard writes them as the
        /// marker 255 followed by a four-byte length.
        /// </summary>
        private void Kopf(int tag, bool kontext, int laenge)
        {
            byte b = (byte)((tag << 4) | (kontext ? 0x08 : 0));
            if (laenge <= 4) Daten.Add((byte)(b | laenge));
            else if (laenge < 254) Daten.AddRange(new[] { (byte)(b | 5), (byte)laenge });
            else Daten.AddRange(new[] { (byte)(b | 5), (byte)254, (byte)(laenge >> 8), (byte)laenge });
        }

        public BacnetWriter Open(int tag) { Daten.Add((byte)((tag << 4) | 0x0E)); return this; }
        public BacnetWriter Close(int tag) { Daten.Add((byte)((tag << 4) | 0x0F)); return this; }

        private static byte[] Unsigned(uint v)
        {
            var b = BitConverter.GetBytes(v).Reverse().SkipWhile(x => x == 0).ToArray();
            return b.Length == 0 ? new byte[] { 0 } : b;
        }

        private static byte[] Signed(int v)
        {
            byte[] b = BitConverter.GetBytes(v).Reverse().ToArray();
            int i = 0;
            while (i < 3 && ((b[i] == 0 && (b[i + 1] & 0x80) == 0) || (b[i] == 0xFF && (b[i + 1] & 0x80) != 0))) i++;
            return b.Skip(i).ToArray();
        }

        private static byte[] ObjektId(BacnetObjectId id)
        {
            return BitConverter.GetBytes(((uint)id.type << 22) | (id.instance & 0x3FFFFF)).Reverse().ToArray();
        }

        private BacnetWriter Roh(int tag, bool kontext, byte[] inhalt) { Kopf(tag, kontext, inhalt.Length); Daten.AddRange(inhalt); return this; }

        public BacnetWriter CtxUnsigned(int tag, uint v) { return Roh(tag, true, Unsigned(v)); }
        public BacnetWriter CtxObjectId(int tag, BacnetObjectId id) { return Roh(tag, true, ObjektId(id)); }
        public BacnetWriter CtxBool(int tag, bool v) { return Roh(tag, true, new[] { (byte)(v ? 1 : 0) }); }

        /// <summary>One value with its application tag.</summary>
        public BacnetWriter Wert(BacnetValue v)
        {
            int tag = (int)v.Tag;
            switch (v.Tag)
            {
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_NULL: Kopf(0, false, 0); return this;
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_BOOLEAN: Kopf(1, false, Convert.ToBoolean(v.Value) ? 1 : 0); return this;
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_UNSIGNED_INT:
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_ENUMERATED: return Roh(tag, false, Unsigned(Convert.ToUInt32(v.Value)));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_SIGNED_INT: return Roh(tag, false, Signed(Convert.ToInt32(v.Value)));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_REAL: return Roh(tag, false, BitConverter.GetBytes(Convert.ToSingle(v.Value)).Reverse().ToArray());
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_DOUBLE: return Roh(tag, false, BitConverter.GetBytes(Convert.ToDouble(v.Value)).Reverse().ToArray());
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_OCTET_STRING: return Roh(tag, false, v.Value as byte[] ?? Encoding.UTF8.GetBytes(v.Value.ToString()));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_CHARACTER_STRING: return Roh(tag, false, new byte[] { 0 }.Concat(Encoding.UTF8.GetBytes(v.Value?.ToString() ?? "")).ToArray());
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_BIT_STRING:
                    var bits = ((BacnetBitString)v.Value).Bits;
                    var inhalt = new byte[1 + (bits.Count + 7) / 8];
                    inhalt[0] = (byte)((8 - bits.Count % 8) % 8);
                    for (int i = 0; i < bits.Count; i++) if (bits[i]) inhalt[1 + i / 8] |= (byte)(0x80 >> (i % 8));
                    return Roh(tag, false, inhalt);
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_DATE:
                    var d = (DateTime)v.Value;
                    return Roh(tag, false, new[] { (byte)(d.Year - 1900), (byte)d.Month, (byte)d.Day, (byte)(d.DayOfWeek == DayOfWeek.Sunday ? 7 : (int)d.DayOfWeek) });
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_TIME:
                    var t = (DateTime)v.Value;
                    return Roh(tag, false, new[] { (byte)t.Hour, (byte)t.Minute, (byte)t.Second, (byte)(t.Millisecond / 10) });
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_OBJECT_ID: return Roh(tag, false, ObjektId((BacnetObjectId)v.Value));
                default: throw new NotSupportedException(v.Tag.ToString());
            }
        }

        /// <summary>BVLC (original unicast or broadcast) and NPDU before the APDU.</summary>
        public byte[] Paket(bool broadcast)
        {
            var p = new List<byte> { 0x81, (byte)(broadcast ? 0x0B : 0x0A), 0, 0, 0x01, 0x00 };
            p.AddRange(Daten);
            p[2] = (byte)(p.Count >> 8);
            p[3] = (byte)p.Count;
            return p.ToArray();
        }
    }

    internal class BacnetReader
    {
        private readonly byte[] daten;
        public int Pos;
        public int Tag, Laenge;
        public bool Kontext, Oeffnend, Schliessend;

        public BacnetReader(byte[] daten, int pos) { this.daten = daten; Pos = pos; }

        public bool Ende { get { return Pos >= daten.Length; } }
        public byte Byte() { return daten[Pos++]; }
        public byte[] Rest() { return daten.Skip(Pos).ToArray(); }

        /// <summary>Reads the tag header; Oeffnend/Schliessend mark the opening and closing tags.</summary>
        public void Kopf()
        {
            byte b = daten[Pos++];
            Tag = b >> 4;
            Kontext = (b & 0x08) != 0;
            Laenge = b & 0x07;
            if (Tag == 15) Tag = daten[Pos++];
            Oeffnend = Kontext && Laenge == 6;
            Schliessend = Kontext && Laenge == 7;
            if (Laenge == 5)
            {
                Laenge = daten[Pos++];
                if (Laenge == 254) { Laenge = (daten[Pos] << 8) | daten[Pos + 1]; Pos += 2; }
            }
        }

        /// <summary>True and past it when the next tag is the context tag tag (not opening/closing).</summary>
        public bool IstKontext(int tag)
        {
            if (Ende) return false;
            int alt = Pos;
            Kopf();
            if (Kontext && Tag == tag && !Oeffnend && !Schliessend) return true;
            Pos = alt;
            return false;
        }

        public bool IstOeffnend(int tag) { return Pruefe(tag, true); }
        public bool IstSchliessend(int tag) { return Pruefe(tag, false); }

        private bool Pruefe(int tag, bool oeffnend)
        {
            if (Ende) return false;
            int alt = Pos;
            Kopf();
            if (Tag == tag && (oeffnend ? Oeffnend : Schliessend)) return true;
            Pos = alt;
            return false;
        }

        public byte[] Inhalt() { var b = daten.Skip(Pos).Take(Laenge).ToArray(); Pos += Laenge; return b; }
        public uint Unsigned() { return Inhalt().Aggregate(0u, (a, x) => (a << 8) | x); }

        public BacnetObjectId ObjektId()
        {
            uint v = Unsigned();
            return new BacnetObjectId((BacnetObjectTypes)(v >> 22), v & 0x3FFFFF);
        }

        /// <summary>One application-tagged value, after Kopf().</summary>
        public BacnetValue Wert()
        {
            var tag = (BacnetApplicationTags)Tag;
            switch (tag)
            {
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_NULL: return new BacnetValue(tag, null);
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_BOOLEAN: return new BacnetValue(tag, Laenge != 0);
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_UNSIGNED_INT:
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_ENUMERATED: return new BacnetValue(tag, Unsigned());
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_SIGNED_INT:
                    byte[] s = Inhalt();
                    int wert = (s[0] & 0x80) != 0 ? -1 : 0;
                    foreach (byte x in s) wert = (wert << 8) | x;
                    return new BacnetValue(tag, wert);
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_REAL: return new BacnetValue(tag, BitConverter.ToSingle(Inhalt().Reverse().ToArray(), 0));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_DOUBLE: return new BacnetValue(tag, BitConverter.ToDouble(Inhalt().Reverse().ToArray(), 0));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_OCTET_STRING: return new BacnetValue(tag, Inhalt());
                // The first content byte, the character set, is skipped and the rest is always
                // read as UTF-8. The library also decodes the standard's other character sets,
                // such as UCS-2 and ISO 8859-1.
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_CHARACTER_STRING: return new BacnetValue(tag, Encoding.UTF8.GetString(Inhalt().Skip(1).ToArray()));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_BIT_STRING:
                    byte[] b = Inhalt();
                    var bs = new BacnetBitString();
                    for (int i = 0; i < (b.Length - 1) * 8 - b[0]; i++) bs.Bits.Add((b[1 + i / 8] & (0x80 >> (i % 8))) != 0);
                    return new BacnetValue(tag, bs);
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_DATE:
                    byte[] d = Inhalt();
                    return new BacnetValue(tag, new DateTime(d[0] + 1900, d[1], d[2]));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_TIME:
                    byte[] t = Inhalt();
                    return new BacnetValue(tag, new DateTime(1, 1, 1, t[0], t[1], t[2], t[3] * 10));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_OBJECT_ID: return new BacnetValue(tag, ObjektId());
                default: return new BacnetValue(BacnetApplicationTags.BACNET_APPLICATION_TAG_CONTEXT_SPECIFIC_DECODED, Inhalt());
            }
        }

        /// <summary>The values up to the closing tag tag.</summary>
        public IList<BacnetValue> Werte(int tag)
        {
            var werte = new List<BacnetValue>();
            while (!IstSchliessend(tag))
            {
                Kopf();
                werte.Add(Wert());
            }
            return werte;
        }
    }
}
