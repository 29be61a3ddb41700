// Part of the Dart.Snmp stand-in: SNMP v1/v2c messages in BER (the SNMP wire format).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using Dart.Snmp.SimpleType;

namespace Dart.Snmp
{
    /// <summary>
    /// Converts SNMP v1/v2c messages to BER bytes and back, once per UDP datagram that Agent and
    /// ManagerSlave send or receive. Encode builds from the inside out: first the PDU header, then
    /// a SEQUENCE of id/value bindings, then the version, the community and the PDU under its
    /// PduType tag, all wrapped in one outer SEQUENCE. For a TrapMessage the header is the
    /// enterprise, the agent address, the trap numbers and TickCount in hundredths of a second; for
    /// any other message it is the request id, error status and error index. Decode walks the same
    /// nesting with Read, which checks each tag, reads short or long lengths and advances a shared
    /// position. Only Get, GetNext, Set, Response and Inform PDUs decode; other PDU types and
    /// version 3 throw, and unknown value tags become Null.
    /// </summary>
    internal static class Ber
    {
        internal const byte GetPdu = 0xA0, GetNextPdu = 0xA1, ResponsePdu = 0xA2, SetPdu = 0xA3,
            TrapV1Pdu = 0xA4, InformPdu = 0xA6, TrapV2Pdu = 0xA7;
        private const byte Sequence = 0x30, IpAddressTag = 0x40;

        internal static byte[] Encode(MessageBase msg)
        {
            if (msg.Version == SnmpVersion.V3) throw new NotSupportedException("SNMP v3 is not supported by this stand-in.");
            var pdu = new MemoryStream();
            TrapMessage trap = msg as TrapMessage;
            if (trap != null)
            {
                Tlv(pdu, 0x06, Oid(trap.Enterprise));
                Tlv(pdu, IpAddressTag, IPAddress.Parse(trap.AgentAddress).GetAddressBytes());
                Tlv(pdu, 0x02, Int(trap.GenericTrap));
                Tlv(pdu, 0x02, Int(trap.SpecificTrap));
                Tlv(pdu, 0x43, UInt((ulong)(Environment.TickCount & int.MaxValue) / 10));
            }
            else
            {
                ResponseMessage resp = msg as ResponseMessage;
                Tlv(pdu, 0x02, Int(msg.Id));
                Tlv(pdu, 0x02, Int(resp != null ? (int)resp.ErrorStatus : 0));
                Tlv(pdu, 0x02, Int(resp != null ? resp.ErrorIndex : 0));
            }
            var binds = new MemoryStream();
            foreach (Variable v in msg.Variables)
            {
                var bind = new MemoryStream();
                Tlv(bind, 0x06, Oid(v.Id));
                Value(bind, v.Value);
                Tlv(binds, Sequence, bind.ToArray());
            }
            Tlv(pdu, Sequence, binds.ToArray());
            var body = new MemoryStream();
            Tlv(body, 0x02, Int((int)msg.Version));
            Tlv(body, 0x04, System.Text.Encoding.ASCII.GetBytes(msg.Community ?? string.Empty));
            Tlv(body, msg.PduType, pdu.ToArray());
            var all = new MemoryStream();
            Tlv(all, Sequence, body.ToArray());
            return all.ToArray();
        }

        internal static MessageBase Decode(byte[] data)
        {
            int pos = 0;
            byte[] body = Read(data, ref pos, Sequence);
            pos = 0;
            int version = (int)ToLong(Read(body, ref pos, 0x02));
            if (version == 3) throw new NotSupportedException("SNMP v3 is not supported by this stand-in.");
            string community = System.Text.Encoding.ASCII.GetString(Read(body, ref pos, 0x04));
            byte type = body[pos];
            byte[] pdu = Read(body, ref pos, type);
            MessageBase msg;
            switch (type)
            {
                case GetPdu: case GetNextPdu: msg = new GetMessage(type); break;
                case SetPdu: msg = new SetMessage(); break;
                case ResponsePdu: msg = new ResponseMessage(); break;
                case InformPdu: msg = new InformMessage(); break;
                default: throw new InvalidDataException("Unsupported SNMP PDU type 0x" + type.ToString("X2"));
            }
            msg.Version = (SnmpVersion)version;
            msg.Community = community;
            pos = 0;
            msg.Id = (int)ToLong(Read(pdu, ref pos, 0x02));
            int status = (int)ToLong(Read(pdu, ref pos, 0x02));
            int index = (int)ToLong(Read(pdu, ref pos, 0x02));
            ResponseMessage resp = msg as ResponseMessage;
            if (resp != null) { resp.ErrorStatus = (ErrorStatus)status; resp.ErrorIndex = index; }
            byte[] binds = Read(pdu, ref pos, Sequence);
            int bp = 0;
            while (bp < binds.Length)
            {
                byte[] bind = Read(binds, ref bp, Sequence);
                int vp = 0;
                string id = OidText(Read(bind, ref vp, 0x06));
                byte tag = bind[vp];
                msg.Variables.Add(new Variable(id, ToValue(tag, Read(bind, ref vp, tag))));
            }
            return msg;
        }

        private static void Value(Stream s, SnmpType value)
        {
            if (value == null) { Tlv(s, 0x05, new byte[0]); return; }
            Integer i = value as Integer;
            if (i != null) { Tlv(s, 0x02, Int(i.Value)); return; }
            OctetString o = value as OctetString;
            if (o != null) { Tlv(s, 0x04, System.Text.Encoding.Default.GetBytes(o.Value)); return; }
            ObjectIdentifier oid = value as ObjectIdentifier;
            if (oid != null) { Tlv(s, 0x06, Oid(oid.Value)); return; }
            UInteger u = value as UInteger;
            if (u != null) { Tlv(s, value.Tag, UInt(u.Value)); return; }
            Counter64 c = value as Counter64;
            if (c != null) { Tlv(s, 0x46, UInt(c.Value)); return; }
            Tlv(s, 0x05, new byte[0]);
        }

        private static SnmpType ToValue(byte tag, byte[] v)
        {
            switch (tag)
            {
                case 0x02: return new Integer((int)ToLong(v));
                case 0x04: return new OctetString(System.Text.Encoding.Default.GetString(v));
                case 0x06: return new ObjectIdentifier(OidText(v));
                case 0x40: return new OctetString(new IPAddress(v).ToString());
                case 0x41: return new Counter((uint)ToULong(v));
                case 0x42: return new Gauge((uint)ToULong(v));
                case 0x43: return new TimeTicks((uint)ToULong(v));
                case 0x46: return new Counter64(ToULong(v));
                default: return new Null();
            }
        }

        private static void Tlv(Stream s, byte tag, byte[] content)
        {
            s.WriteByte(tag);
            int len = content.Length;
            if (len < 0x80) s.WriteByte((byte)len);
            else
            {
                var lb = new List<byte>();
                while (len > 0) { lb.Insert(0, (byte)(len & 0xFF)); len >>= 8; }
                s.WriteByte((byte)(0x80 | lb.Count));
                s.Write(lb.ToArray(), 0, lb.Count);
            }
            s.Write(content, 0, content.Length);
        }

        private static byte[] Read(byte[] data, ref int pos, byte expected)
        {
            byte tag = data[pos++];
            if (tag != expected) throw new InvalidDataException("BER tag 0x" + tag.ToString("X2") + " where 0x" + expected.ToString("X2") + " was expected");
            int len = data[pos++];
            if ((len & 0x80) != 0)
            {
                int n = len & 0x7F;
                len = 0;
                for (int i = 0; i < n; i++) len = (len << 8) | data[pos++];
            }
            byte[] content = new byte[len];
            Array.Copy(data, pos, content, 0, len);
            pos += len;
            return content;
        }

        private static byte[] Int(long value)
        {
            var b = new List<byte>();
            do { b.Insert(0, (byte)(value & 0xFF)); value >>= 8; }
            while (!((value == 0 && (b[0] & 0x80) == 0) || (value == -1 && (b[0] & 0x80) != 0)));
            return b.ToArray();
        }

        private static byte[] UInt(ulong value)
        {
            var b = new List<byte>();
            do { b.Insert(0, (byte)(value & 0xFF)); value >>= 8; } while (value != 0);
            if ((b[0] & 0x80) != 0) b.Insert(0, 0);
            return b.ToArray();
        }

        private static long ToLong(byte[] v)
        {
            long r = (v.Length > 0 && (v[0] & 0x80) != 0) ? -1 : 0;
            foreach (byte x in v) r = (r << 8) | x;
            return r;
        }

        private static ulong ToULong(byte[] v)
        {
            ulong r = 0;
            foreach (byte x in v) r = (r << 8) | x;
            return r;
        }

        private static byte[] Oid(string text)
        {
            string[] parts = text.Trim().TrimStart('.').Split('.');
            var b = new List<byte>();
            uint first = uint.Parse(parts[0]), second = parts.Length > 1 ? uint.Parse(parts[1]) : 0;
            SubId(b, first * 40 + second);
            for (int i = 2; i < parts.Length; i++) SubId(b, uint.Parse(parts[i]));
            return b.ToArray();
        }

        private static void SubId(List<byte> b, uint value)
        {
            var t = new List<byte> { (byte)(value & 0x7F) };
            value >>= 7;
            while (value > 0) { t.Insert(0, (byte)(0x80 | (value & 0x7F))); value >>= 7; }
            b.AddRange(t);
        }

        private static string OidText(byte[] v)
        {
            var parts = new List<string>();
            ulong cur = 0;
            for (int i = 0; i < v.Length; i++)
            {
                cur = (cur << 7) | (uint)(v[i] & 0x7F);
                if ((v[i] & 0x80) == 0)
                {
                    if (parts.Count == 0) { parts.Add((cur / 40).ToString()); parts.Add((cur % 40).ToString()); }
                    else parts.Add(cur.ToString());
                    cur = 0;
                }
            }
            return string.Join(".", parts.ToArray());
        }
    }
}
