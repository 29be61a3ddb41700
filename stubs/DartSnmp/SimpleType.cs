// Stand-in for the Dart.Snmp.SimpleType namespace (not served): the SNMP value types that
// 087_CALROZO c_SNMP_Server creates. Each holds its value; ToString gives it as text.
using System;
using System.Globalization;

namespace Dart.Snmp
{
    /// <summary>
    /// Holds SNMP values as typed objects, each fixing its BER tag in its constructor; Ber reads
    /// Tag and Value to encode them. ToString formats Data with the invariant culture, so Null
    /// gives an empty string. A plain UInteger carries the same tag as Gauge.
    /// </summary>
    public abstract class SnmpType
    {
        protected SnmpType(byte tag) { Tag = tag; }
        public byte Tag { get; private set; }
        public abstract object Data { get; }
        public override string ToString() { return Convert.ToString(Data, CultureInfo.InvariantCulture); }
    }
}

namespace Dart.Snmp.SimpleType
{
    public class Integer : SnmpType
    {
        public Integer(int value) : base(0x02) { Value = value; }
        public int Value { get; set; }
        public override object Data { get { return Value; } }
    }

    public class OctetString : SnmpType
    {
        public OctetString(string value) : base(0x04) { Value = value ?? string.Empty; }
        public string Value { get; set; }
        public override object Data { get { return Value; } }
    }

    public class Null : SnmpType
    {
        public Null() : base(0x05) { }
        public override object Data { get { return string.Empty; } }
    }

    public class ObjectIdentifier : SnmpType
    {
        public ObjectIdentifier(string value) : base(0x06) { Value = value ?? string.Empty; }
        public string Value { get; set; }
        public override object Data { get { return Value; } }
    }

    public class UInteger : SnmpType
    {
        public UInteger(uint value) : this(0x42, value) { }
        protected UInteger(byte tag, uint value) : base(tag) { Value = value; }
        public uint Value { get; set; }
        public override object Data { get { return Value; } }
    }

    public class Counter : UInteger
    {
        public Counter(uint value) : base(0x41, value) { }
    }

    public class Gauge : UInteger
    {
        public Gauge(uint value) : base(0x42, value) { }
    }

    public class TimeTicks : UInteger
    {
        public TimeTicks(uint value) : base(0x43, value) { }
    }

    public class Counter64 : SnmpType
    {
        public Counter64(ulong value) : base(0x46) { Value = value; }
        public ulong Value { get; set; }
        public override object Data { get { return Value; } }
    }
}
