// Stand-in for a BACnet/IP device (a device can't be had here), to run 128_BACnetRuntime and
// 120_BeldaLin against on loopback: it answers Who-Is, ReadProperty (with the object list),
// WriteProperty and SubscribeCOV for the objects in Objekte, and sends COV notifications when a
// present value is written.
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace System.IO.BACnet
{
    /// <summary>
    /// Stands in for a BACnet/IP device on loopback. One transport bound to the given address
    /// answers requests, while a second on all addresses passes on only broadcast packets, and
    /// every reply leaves through the first. Requests are served under a lock on Objekte. A
    /// subscription gets a COV notification at once and again after each write of its object's
    /// present value.
    /// </summary>
    public class BacnetDeviceStandIn : IDisposable
    {
        public readonly BacnetObjectId Geraet;
        public readonly Dictionary<BacnetObjectId, Dictionary<BacnetPropertyIds, IList<BacnetValue>>> Objekte = new Dictionary<BacnetObjectId, Dictionary<BacnetPropertyIds, IList<BacnetValue>>>();
        private readonly BacnetIpUdpProtocolTransport transport, rundruf;
        private readonly List<Tuple<IPEndPoint, uint, BacnetObjectId>> abos = new List<Tuple<IPEndPoint, uint, BacnetObjectId>>();

        /// <summary>Listens on ip:port, and for broadcasts on all addresses of the port.</summary>
        public BacnetDeviceStandIn(uint deviceId, string name, string ip, int port = 0xBAC0)
        {
            Geraet = new BacnetObjectId(BacnetObjectTypes.OBJECT_DEVICE, deviceId);
            Setzen(Geraet, name, null);
            transport = new BacnetIpUdpProtocolTransport(port, false, false, 1472, ip);
            transport.Empfangen = Empfangen;
            transport.Start();
            rundruf = new BacnetIpUdpProtocolTransport(port);
            rundruf.Empfangen = (p, von) => { if (BacnetIpUdpProtocolTransport.ApduStart(p) > 0 && p[1] == 0x0B) Empfangen(p, von); };
            rundruf.Start();
        }

        /// <summary>Adds or changes an object with its name and, unless null, its present value and status flags.</summary>
        public void Setzen(BacnetObjectId id, string name, object presentValue)
        {
            lock (Objekte)
            {
                if (!Objekte.ContainsKey(id))
                    Objekte[id] = new Dictionary<BacnetPropertyIds, IList<BacnetValue>>
                    {
                        [BacnetPropertyIds.PROP_OBJECT_IDENTIFIER] = new[] { new BacnetValue(id) },
                        [BacnetPropertyIds.PROP_OBJECT_TYPE] = new[] { new BacnetValue(BacnetApplicationTags.BACNET_APPLICATION_TAG_ENUMERATED, (uint)id.type) },
                    };
                Objekte[id][BacnetPropertyIds.PROP_OBJECT_NAME] = new[] { new BacnetValue(name) };
                if (presentValue != null)
                {
                    Objekte[id][BacnetPropertyIds.PROP_PRESENT_VALUE] = new[] { new BacnetValue(presentValue) };
                    Objekte[id][BacnetPropertyIds.PROP_STATUS_FLAGS] = new[] { new BacnetValue(BacnetBitString.Parse("0000")) };
                }
            }
        }

        public void Dispose() { transport.Dispose(); rundruf.Dispose(); }

        private void Empfangen(byte[] p, IPEndPoint von)
        {
            int start = BacnetIpUdpProtocolTransport.ApduStart(p);
            if (start < 0) return;
            if (p[start] >> 4 == 1 && p[start + 1] == 0x08)
            {
                var iam = new BacnetWriter().Bytes(0x10, 0x00).Wert(new BacnetValue(Geraet))
                    .Wert(new BacnetValue(BacnetApplicationTags.BACNET_APPLICATION_TAG_UNSIGNED_INT, 1476u))
                    .Wert(new BacnetValue(BacnetApplicationTags.BACNET_APPLICATION_TAG_ENUMERATED, (uint)BacnetSegmentations.SEGMENTATION_NONE))
                    .Wert(new BacnetValue(BacnetApplicationTags.BACNET_APPLICATION_TAG_UNSIGNED_INT, 260u));
                transport.Send(iam.Paket(false), von);
                return;
            }
            if (p[start] >> 4 != 0) return;
            byte id = p[start + 2], dienst = p[start + 3];
            var r = new BacnetReader(p, start + 4);
            BacnetWriter antwort;
            lock (Objekte)
                antwort = dienst == (byte)BacnetConfirmedServices.SERVICE_CONFIRMED_READ_PROPERTY ? Lesen(r, id)
                    : dienst == (byte)BacnetConfirmedServices.SERVICE_CONFIRMED_WRITE_PROPERTY ? Schreiben(r, id)
                    : dienst == (byte)BacnetConfirmedServices.SERVICE_CONFIRMED_SUBSCRIBE_COV ? Abonnieren(r, id, von)
                    : new BacnetWriter().Bytes(0x60, id, 0x09);
            transport.Send(antwort.Paket(false), von);
        }

        private bool Finden(ref BacnetObjectId obj)
        {
            if (obj.type == BacnetObjectTypes.OBJECT_DEVICE && obj.instance == 4194303) obj = Geraet;
            return Objekte.ContainsKey(obj);
        }

        private static BacnetWriter Fehler(byte id, byte dienst, uint klasse, uint code)
        {
            return new BacnetWriter().Bytes(0x50, id, dienst)
                .Wert(new BacnetValue(BacnetApplicationTags.BACNET_APPLICATION_TAG_ENUMERATED, klasse))
                .Wert(new BacnetValue(BacnetApplicationTags.BACNET_APPLICATION_TAG_ENUMERATED, code));
        }

        /// <summary>
        /// The optional array index, and in Schreiben the priority, are never read: the whole value
        /// list is returned or replaced. A device following the standard answers an array index
        /// with that element, or with the element count for index 0.
        /// </summary>
        private BacnetWriter Lesen(BacnetReader r, byte id)
        {
            r.IstKontext(0); var obj = r.ObjektId();
            r.IstKontext(1); var prop = (BacnetPropertyIds)r.Unsigned();
            if (!Finden(ref obj)) return Fehler(id, 12, 1, 31);
            IList<BacnetValue> werte;
            if (obj.Equals(Geraet) && prop == BacnetPropertyIds.PROP_OBJECT_LIST)
                werte = Objekte.Keys.Select(k => new BacnetValue(k)).ToList();
            else if (!Objekte[obj].TryGetValue(prop, out werte))
                return Fehler(id, 12, 2, 32);
            var w = new BacnetWriter().Bytes(0x30, id, 12).CtxObjectId(0, obj).CtxUnsigned(1, (uint)prop).Open(3);
            foreach (var v in werte) w.Wert(v);
            return w.Close(3);
        }

        private BacnetWriter Schreiben(BacnetReader r, byte id)
        {
            r.IstKontext(0); var obj = r.ObjektId();
            r.IstKontext(1); var prop = (BacnetPropertyIds)r.Unsigned();
            r.IstOeffnend(3);
            var werte = r.Werte(3);
            if (!Finden(ref obj)) return Fehler(id, 15, 1, 31);
            if (!Objekte[obj].ContainsKey(prop)) return Fehler(id, 15, 2, 32);
            Objekte[obj][prop] = werte;
            if (prop == BacnetPropertyIds.PROP_PRESENT_VALUE)
                foreach (var abo in abos.Where(a => a.Item3.Equals(obj)))
                    Melden(abo);
            return new BacnetWriter().Bytes(0x20, id, 15);
        }

        private BacnetWriter Abonnieren(BacnetReader r, byte id, IPEndPoint von)
        {
            r.IstKontext(0); uint prozess = r.Unsigned();
            r.IstKontext(1); var obj = r.ObjektId();
            bool kuendigen = !r.IstKontext(2);
            if (!Finden(ref obj)) return Fehler(id, 5, 1, 31);
            abos.RemoveAll(a => a.Item1.Equals(von) && a.Item2 == prozess && a.Item3.Equals(obj));
            if (!kuendigen)
            {
                var abo = Tuple.Create(von, prozess, obj);
                abos.Add(abo);
                Melden(abo);
            }
            return new BacnetWriter().Bytes(0x20, id, 5);
        }

        /// <summary>Unconfirmed COV notification with the present value and status flags.</summary>
        private void Melden(Tuple<IPEndPoint, uint, BacnetObjectId> abo)
        {
            var w = new BacnetWriter().Bytes(0x10, 0x02).CtxUnsigned(0, abo.Item2).CtxObjectId(1, Geraet).CtxObjectId(2, abo.Item3).CtxUnsigned(3, 0).Open(4);
            foreach (var prop in new[] { BacnetPropertyIds.PROP_PRESENT_VALUE, BacnetPropertyIds.PROP_STATUS_FLAGS })
                if (Objekte[abo.Item3].TryGetValue(prop, out var werte))
                {
                    w.CtxUnsigned(0, (uint)prop).Open(2);
                    foreach (var v in werte) w.Wert(v);
                    w.Close(2);
                }
            transport.Send(w.Close(4).Paket(false), abo.Item1);
        }
    }
}
