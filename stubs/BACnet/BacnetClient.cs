// Stand-in for the BACnet library (not served here): a BACnet/IP client over UDP with the calls
// that 128_BACnetRuntime makes (Who-Is/I-Am, ReadProperty, WriteProperty, SubscribeCOV, COV
// notifications).
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Threading;

namespace System.IO.BACnet
{
    /// <summary>
    /// A BACnet/IP client over one UDP socket. A background thread hands each packet to
    /// BacnetClient, which raises OnIam or OnCOVNotification, or stores answers by invoke id for
    /// the confirmed request waiting on them. The dontFragment and maxPayload arguments are taken
    /// but not used in this stub, unlike the library, which applies them to the socket's
    /// don't-fragment option and to the largest packet size.
    /// </summary>
    public class BacnetIpUdpProtocolTransport : IDisposable
    {
        private readonly int port;
        private readonly bool exklusiv;
        private readonly string lokal;
        private UdpClient udp;
        internal Action<byte[], IPEndPoint> Empfangen;

        public BacnetIpUdpProtocolTransport(int port, bool useExclusivePort = false, bool dontFragment = false, int maxPayload = 1472, string localEndpointIp = "")
        {
            this.port = port;
            exklusiv = useExclusivePort;
            lokal = localEndpointIp;
        }

        private IPAddress LokaleAdresse { get { return string.IsNullOrEmpty(lokal) ? IPAddress.Any : IPAddress.Parse(lokal); } }

        /// <summary>The broadcast address of the subnet of the local address, or the limited broadcast when bound to all.</summary>
        internal IPEndPoint Broadcast
        {
            get
            {
                var info = NetworkInterface.GetAllNetworkInterfaces().SelectMany(n => n.GetIPProperties().UnicastAddresses)
                    .FirstOrDefault(u => u.Address.Equals(LokaleAdresse) && u.IPv4Mask != null);
                if (info == null) return new IPEndPoint(IPAddress.Broadcast, port);
                byte[] ip = info.Address.GetAddressBytes(), maske = info.IPv4Mask.GetAddressBytes();
                return new IPEndPoint(new IPAddress(ip.Select((b, i) => (byte)(b | ~maske[i])).ToArray()), port);
            }
        }

        internal void Start()
        {
            udp = new UdpClient(AddressFamily.InterNetwork);
            udp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, !exklusiv);
            udp.Client.Bind(new IPEndPoint(LokaleAdresse, port));
            udp.EnableBroadcast = true;
            new Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        var von = new IPEndPoint(IPAddress.Any, 0);
                        byte[] paket = udp.Receive(ref von);
                        Empfangen?.Invoke(paket, von);
                    }
                }
                catch (SocketException) { }
                catch (ObjectDisposedException) { }
                catch (NullReferenceException) { }
            }) { IsBackground = true }.Start();
        }

        internal void Send(byte[] paket, IPEndPoint an) { udp.Send(paket, paket.Length, an); }

        public void Dispose() { udp?.Close(); udp = null; }

        /// <summary>The APDU of a BACnet/IP packet (BVLC unicast or broadcast, NPDU without network message), or -1.</summary>
        internal static int ApduStart(byte[] p)
        {
            if (p.Length < 6 || p[0] != 0x81 || (p[1] != 0x0A && p[1] != 0x0B) || p[4] != 0x01) return -1;
            byte steuer = p[5];
            int pos = 6;
            if ((steuer & 0x80) != 0) return -1;
            if ((steuer & 0x20) != 0) pos += 3 + p[pos + 2];
            if ((steuer & 0x08) != 0) pos += 3 + p[pos + 2];
            if ((steuer & 0x20) != 0) pos++;
            return pos < p.Length ? pos : -1;
        }
    }

    public class BacnetClient : IDisposable
    {
        public delegate void IamHandler(BacnetClient sender, BacnetAddress adr, uint device_id, uint max_apdu, BacnetSegmentations segmentation, ushort vendor_id);
        public delegate void COVNotificationHandler(BacnetClient sender, BacnetAddress adr, byte invoke_id, uint subscriberProcessIdentifier, BacnetObjectId initiatingDeviceIdentifier, BacnetObjectId monitoredObjectIdentifier, uint timeRemaining, bool need_confirm, ICollection<BacnetPropertyValue> values, BacnetMaxSegments max_segments);

        public event IamHandler OnIam;
        public event COVNotificationHandler OnCOVNotification;

        public int Timeout;
        public int Retries;
        /// <summary>Priority sent with WriteProperty; 0 sends none.</summary>
        public uint WritePriority;

        private readonly BacnetIpUdpProtocolTransport transport;
        private byte naechsteId;
        private readonly Dictionary<byte, byte[]> antworten = new Dictionary<byte, byte[]>();

        public BacnetClient(BacnetIpUdpProtocolTransport transport, int timeout = 1000, int retries = 3)
        {
            this.transport = transport;
            Timeout = timeout;
            Retries = retries;
        }

        public void Start()
        {
            transport.Empfangen = Empfangen;
            transport.Start();
        }

        public void Stop() { transport.Dispose(); }
        public void Dispose() { Stop(); }

        /// <summary>
        /// Sends a Who-Is with no device-instance range. The library's WhoIs also takes optional
        /// low and high instance limits and a receiver address; this stub has no such parameters.
        /// </summary>
        public void WhoIs()
        {
            transport.Send(new BacnetWriter().Bytes(0x10, 0x08).Paket(true), transport.Broadcast);
        }

        /// <summary>
        /// Only an unsegmented complex ack is read here, since the two skipped bytes leave no room
        /// for a segment header. The library reassembles segmented answers. An error, reject or
        /// abort answer just gives false.
        /// </summary>
        public bool ReadPropertyRequest(BacnetAddress adr, BacnetObjectId objectId, BacnetPropertyIds propertyId, out IList<BacnetValue> values)
        {
            values = null;
            var r = Anfrage(adr, BacnetConfirmedServices.SERVICE_CONFIRMED_READ_PROPERTY, w => w.CtxObjectId(0, objectId).CtxUnsigned(1, (uint)propertyId));
            if (r == null || r.Byte() >> 4 != 3) return false;
            r.Pos += 2;
            r.IstKontext(0); r.ObjektId();
            r.IstKontext(1); r.Unsigned();
            if (r.IstKontext(2)) r.Unsigned();
            if (!r.IstOeffnend(3)) return false;
            values = r.Werte(3);
            return true;
        }

        public bool WritePropertyRequest(BacnetAddress adr, BacnetObjectId objectId, BacnetPropertyIds propertyId, IEnumerable<BacnetValue> values)
        {
            var r = Anfrage(adr, BacnetConfirmedServices.SERVICE_CONFIRMED_WRITE_PROPERTY, w =>
            {
                w.CtxObjectId(0, objectId).CtxUnsigned(1, (uint)propertyId).Open(3);
                foreach (var v in values) w.Wert(v);
                w.Close(3);
                if (WritePriority > 0) w.CtxUnsigned(4, WritePriority);
            });
            return r != null && r.Byte() >> 4 == 2;
        }

        public bool SubscribeCOVRequest(BacnetAddress adr, BacnetObjectId objectId, uint subscribeId, bool cancel, bool issueConfirmedNotifications, uint lifetime)
        {
            var r = Anfrage(adr, BacnetConfirmedServices.SERVICE_CONFIRMED_SUBSCRIBE_COV, w =>
            {
                w.CtxUnsigned(0, subscribeId).CtxObjectId(1, objectId);
                if (!cancel) w.CtxBool(2, issueConfirmedNotifications).CtxUnsigned(3, lifetime);
            });
            return r != null && r.Byte() >> 4 == 2;
        }

        /// <summary>
        /// Sends service_id for the object's property with InOutBuffer (already encoded values) as its
        /// value part, and hands back the encoded value part of the answer (empty for a simple ack).
        /// </summary>
        public bool RawEncodedDecodedPropertyConfirmedRequest(BacnetAddress adr, BacnetObjectId objectId, BacnetPropertyIds propertyId, BacnetConfirmedServices service_id, ref byte[] InOutBuffer)
        {
            byte[] aus = InOutBuffer;
            var r = Anfrage(adr, service_id, w =>
            {
                w.CtxObjectId(0, objectId).CtxUnsigned(1, (uint)propertyId);
                if (aus != null && aus.Length > 0) w.Open(3).Bytes(aus).Close(3);
            });
            if (r == null) return false;
            int typ = r.Byte() >> 4;
            if (typ == 2) { InOutBuffer = new byte[0]; return true; }
            if (typ != 3) return false;
            r.Pos += 2;
            r.IstKontext(0); r.ObjektId();
            r.IstKontext(1); r.Unsigned();
            if (r.IstKontext(2)) r.Unsigned();
            byte[] rest = r.IstOeffnend(3) ? r.Rest() : new byte[1];
            InOutBuffer = rest.Take(rest.Length - 1).ToArray();
            return true;
        }

        public void SimpleAckResponse(BacnetAddress adr, BacnetConfirmedServices service, byte invoke_id)
        {
            transport.Send(new BacnetWriter().Bytes(0x20, invoke_id, (byte)service).Paket(false), adr.EndPoint);
        }

        /// <summary>One confirmed request, repeated Retries times until an answer with its invoke id comes within Timeout; the reader stands at the answer's APDU.</summary>
        private BacnetReader Anfrage(BacnetAddress adr, BacnetConfirmedServices service, Action<BacnetWriter> inhalt)
        {
            byte id;
            lock (antworten) { id = naechsteId++; antworten.Remove(id); }
            var w = new BacnetWriter().Bytes(0x00, 0x05, id, (byte)service);
            inhalt(w);
            byte[] paket = w.Paket(false);
            for (int versuch = 0; versuch < Math.Max(1, Retries); versuch++)
            {
                transport.Send(paket, adr.EndPoint);
                lock (antworten)
                {
                    DateTime bis = DateTime.Now.AddMilliseconds(Timeout);
                    while (!antworten.ContainsKey(id) && DateTime.Now < bis)
                        Monitor.Wait(antworten, bis - DateTime.Now);
                    if (antworten.TryGetValue(id, out byte[] antwort))
                    {
                        antworten.Remove(id);
                        return new BacnetReader(antwort, BacnetIpUdpProtocolTransport.ApduStart(antwort));
                    }
                }
            }
            return null;
        }

        private void Empfangen(byte[] p, IPEndPoint von)
        {
            int start = BacnetIpUdpProtocolTransport.ApduStart(p);
            if (start < 0) return;
            int typ = p[start] >> 4;
            if (typ == 1 && p[start + 1] == 0x00)
            {
                var r = new BacnetReader(p, start + 2);
                r.Kopf(); var dev = r.ObjektId();
                r.Kopf(); uint maxApdu = r.Unsigned();
                r.Kopf(); uint seg = r.Unsigned();
                r.Kopf(); uint vendor = r.Unsigned();
                OnIam?.Invoke(this, new BacnetAddress(von), dev.instance, maxApdu, (BacnetSegmentations)seg, (ushort)vendor);
            }
            else if (typ == 1 && p[start + 1] == 0x02)
                Meldung(new BacnetReader(p, start + 2), von, 0, false);
            else if (typ == 0 && p[start + 3] == (byte)BacnetConfirmedServices.SERVICE_CONFIRMED_COV_NOTIFICATION)
                Meldung(new BacnetReader(p, start + 4), von, p[start + 2], true);
            else if (typ >= 2)
                lock (antworten)
                {
                    antworten[p[start + 1]] = p;
                    Monitor.PulseAll(antworten);
                }
        }

        private void Meldung(BacnetReader r, IPEndPoint von, byte invokeId, bool bestaetigen)
        {
            r.IstKontext(0); uint prozess = r.Unsigned();
            r.IstKontext(1); var geraet = r.ObjektId();
            r.IstKontext(2); var objekt = r.ObjektId();
            r.IstKontext(3); uint rest = r.Unsigned();
            var werte = new List<BacnetPropertyValue>();
            r.IstOeffnend(4);
            while (!r.IstSchliessend(4))
            {
                var pv = new BacnetPropertyValue();
                r.IstKontext(0); pv.property.propertyIdentifier = r.Unsigned();
                pv.property.propertyArrayIndex = r.IstKontext(1) ? r.Unsigned() : uint.MaxValue;
                r.IstOeffnend(2);
                pv.value = r.Werte(2);
                if (r.IstKontext(3)) pv.priority = (byte)r.Unsigned();
                werte.Add(pv);
            }
            OnCOVNotification?.Invoke(this, new BacnetAddress(von), invokeId, prozess, geraet, objekt, rest, bestaetigen, werte, BacnetMaxSegments.MAX_SEG0);
        }
    }
}
