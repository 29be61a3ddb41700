// Stand-in for the BACnet library (namespace System.IO.BACnet), which is not served here: the types
// and enum members that 120_BeldaLin and 128_BACnetRuntime name, with the numbers of the BACnet
// standard (ASHRAE 135) where they go on the wire.
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace System.IO.BACnet
{
    /// <summary>
    /// Plain data types and enums passed to and from the BACnet calls; enum values that go on the
    /// wire carry the standard's numbers.
    /// </summary>
    public enum BacnetAddressTypes { None, IP }

    public class BacnetAddress
    {
        public BacnetAddressTypes type;
        internal IPEndPoint EndPoint;

        /// <summary>address is "ip" or "ip:port"; the port defaults to 47808 (0xBAC0).</summary>
        public BacnetAddress(BacnetAddressTypes type, string address)
        {
            this.type = type;
            string[] teile = address.Split(':');
            EndPoint = new IPEndPoint(IPAddress.Parse(teile[0]), teile.Length > 1 ? int.Parse(teile[1]) : 0xBAC0);
        }

        internal BacnetAddress(IPEndPoint ep) { type = BacnetAddressTypes.IP; EndPoint = ep; }

        public override string ToString() { return EndPoint.Address + ":" + EndPoint.Port; }
        public override bool Equals(object obj) { return obj is BacnetAddress a && a.ToString() == ToString(); }
        public override int GetHashCode() { return ToString().GetHashCode(); }
    }

    /// <summary>
    /// Only some object types are named here, unlike the library, which names the other types of
    /// the standard too; other numbers still cast to this enum.
    /// </summary>
    public enum BacnetObjectTypes
    {
        OBJECT_ANALOG_INPUT = 0, OBJECT_ANALOG_OUTPUT = 1, OBJECT_ANALOG_VALUE = 2, OBJECT_BINARY_INPUT = 3,
        OBJECT_BINARY_OUTPUT = 4, OBJECT_BINARY_VALUE = 5, OBJECT_CALENDAR = 6, OBJECT_COMMAND = 7, OBJECT_DEVICE = 8,
        OBJECT_EVENT_ENROLLMENT = 9, OBJECT_FILE = 10, OBJECT_GROUP = 11, OBJECT_LOOP = 12, OBJECT_MULTI_STATE_INPUT = 13,
        OBJECT_MULTI_STATE_OUTPUT = 14, OBJECT_NOTIFICATION_CLASS = 15, OBJECT_PROGRAM = 16, OBJECT_SCHEDULE = 17,
        OBJECT_AVERAGING = 18, OBJECT_MULTI_STATE_VALUE = 19, OBJECT_BITSTRING_VALUE = 39, OBJECT_CHARACTERSTRING_VALUE = 40,
        OBJECT_DATE_PATTERN_VALUE = 41, OBJECT_DATE_VALUE = 42, OBJECT_DATETIME_PATTERN_VALUE = 43, OBJECT_DATETIME_VALUE = 44,
        OBJECT_INTEGER_VALUE = 45, OBJECT_LARGE_ANALOG_VALUE = 46, OBJECT_OCTETSTRING_VALUE = 47, OBJECT_POSITIVE_INTEGER_VALUE = 48,
    }

    /// <summary>
    /// As with the object types, only a few property identifiers are named in this stub.
    /// </summary>
    public enum BacnetPropertyIds : uint
    {
        PROP_ALL = 8, PROP_DESCRIPTION = 28, PROP_EVENT_STATE = 36, PROP_HIGH_LIMIT = 45, PROP_LOW_LIMIT = 59,
        PROP_OBJECT_IDENTIFIER = 75, PROP_OBJECT_LIST = 76, PROP_OBJECT_NAME = 77, PROP_OBJECT_TYPE = 79, PROP_OUT_OF_SERVICE = 81,
        PROP_PRESENT_VALUE = 85, PROP_RELIABILITY = 103, PROP_STATUS_FLAGS = 111, PROP_UNITS = 117, PROP_MAXIMUM_VALUE = 135,
        PROP_MINIMUM_VALUE = 136, PROP_STRUCTURED_OBJECT_LIST = 209,
    }

    /// <summary>0 to 12 are the application tags of the standard; the others are decoded forms of this library.</summary>
    public enum BacnetApplicationTags
    {
        BACNET_APPLICATION_TAG_NULL = 0, BACNET_APPLICATION_TAG_BOOLEAN = 1, BACNET_APPLICATION_TAG_UNSIGNED_INT = 2,
        BACNET_APPLICATION_TAG_SIGNED_INT = 3, BACNET_APPLICATION_TAG_REAL = 4, BACNET_APPLICATION_TAG_DOUBLE = 5,
        BACNET_APPLICATION_TAG_OCTET_STRING = 6, BACNET_APPLICATION_TAG_CHARACTER_STRING = 7, BACNET_APPLICATION_TAG_BIT_STRING = 8,
        BACNET_APPLICATION_TAG_ENUMERATED = 9, BACNET_APPLICATION_TAG_DATE = 10, BACNET_APPLICATION_TAG_TIME = 11,
        BACNET_APPLICATION_TAG_OBJECT_ID = 12, BACNET_APPLICATION_TAG_CONTEXT_SPECIFIC_DECODED = 16,
        BACNET_APPLICATION_TAG_READ_ACCESS_SPECIFICATION = 17,
    }

    public enum BacnetSegmentations { SEGMENTATION_BOTH = 0, SEGMENTATION_TRANSMIT = 1, SEGMENTATION_RECEIVE = 2, SEGMENTATION_NONE = 3 }
    public enum BacnetMaxSegments : byte { MAX_SEG0 = 0 }
    public enum BacnetMaxAdpu : byte { }
    public enum BacnetConfirmedServices : byte
    {
        SERVICE_CONFIRMED_COV_NOTIFICATION = 1, SERVICE_CONFIRMED_SUBSCRIBE_COV = 5, SERVICE_CONFIRMED_READ_PROPERTY = 12,
        SERVICE_CONFIRMED_WRITE_PROPERTY = 15,
    }

    /// <summary>Bit i of the status-flags bit string is the value 1 &lt;&lt; i.</summary>
    [Flags]
    public enum BacnetStatusFlags { STATUS_FLAG_IN_ALARM = 1, STATUS_FLAG_FAULT = 2, STATUS_FLAG_OVERRIDDEN = 4, STATUS_FLAG_OUT_OF_SERVICE = 8 }

    /// <summary>
    /// These enums have no members in this stub, unlike the library, which names the standard's
    /// values for them; a cast from a number still works.
    /// </summary>
    public class BacnetEventNotificationData
    {
        public enum BacnetEventEnable { }
        public enum BacnetEventStates { }
        public enum BacnetEventTypes { }
        public enum BacnetLimitEnable { }
        public enum BacnetNotifyTypes { }
    }
    public enum BacnetFileAccessMethod { }
    public enum BacnetPolarity : byte { }
    public enum BacnetProgramChange { }
    public enum BacnetProgramState { }
    public enum BacnetServicesSupported { }
    public enum BacnetReasonForHalt { }
    public enum BacnetReliability : uint { }
    public enum BacnetUnitsId { }
    public enum BacnetNodeTypes { }

    public struct BacnetObjectId : IComparable<BacnetObjectId>
    {
        public BacnetObjectTypes type;
        public uint instance;

        public BacnetObjectId(BacnetObjectTypes type, uint instance) { this.type = type; this.instance = instance; }

        /// <summary>"OBJECT_ANALOG_INPUT:3", the form ToString gives.</summary>
        public static BacnetObjectId Parse(string value)
        {
            string[] teile = value.Split(':');
            return new BacnetObjectId((BacnetObjectTypes)Enum.Parse(typeof(BacnetObjectTypes), teile[0].Trim()), uint.Parse(teile[1]));
        }

        public int CompareTo(BacnetObjectId other)
        {
            return type != other.type ? type.CompareTo(other.type) : instance.CompareTo(other.instance);
        }

        public override string ToString() { return type + ":" + instance; }
    }

    public struct BacnetValue
    {
        public BacnetApplicationTags Tag;
        public object Value;

        public BacnetValue(BacnetApplicationTags tag, object value) { Tag = tag; Value = value; }

        /// <summary>The tag follows the type of value; null is the NULL tag.</summary>
        public BacnetValue(object value)
        {
            Value = value;
            Tag = value == null ? BacnetApplicationTags.BACNET_APPLICATION_TAG_NULL
                : value is bool ? BacnetApplicationTags.BACNET_APPLICATION_TAG_BOOLEAN
                : value is uint ? BacnetApplicationTags.BACNET_APPLICATION_TAG_UNSIGNED_INT
                : value is int ? BacnetApplicationTags.BACNET_APPLICATION_TAG_SIGNED_INT
                : value is float ? BacnetApplicationTags.BACNET_APPLICATION_TAG_REAL
                : value is double ? BacnetApplicationTags.BACNET_APPLICATION_TAG_DOUBLE
                : value is byte[] ? BacnetApplicationTags.BACNET_APPLICATION_TAG_OCTET_STRING
                : value is BacnetBitString ? BacnetApplicationTags.BACNET_APPLICATION_TAG_BIT_STRING
                : value is Enum ? BacnetApplicationTags.BACNET_APPLICATION_TAG_ENUMERATED
                : value is BacnetObjectId ? BacnetApplicationTags.BACNET_APPLICATION_TAG_OBJECT_ID
                : BacnetApplicationTags.BACNET_APPLICATION_TAG_CHARACTER_STRING;
        }

        public override string ToString() { return Value == null ? "" : Value.ToString(); }
    }

    public struct BacnetPropertyReference
    {
        public uint propertyIdentifier;
        public uint propertyArrayIndex;

        public BacnetPropertyReference(uint id, uint arrayIndex) { propertyIdentifier = id; propertyArrayIndex = arrayIndex; }
    }

    public struct BacnetPropertyValue
    {
        public BacnetPropertyReference property;
        public IList<BacnetValue> value;
        public byte priority;
    }

    /// <summary>A bit string; ToString and Parse write it as '0'/'1' characters, bit 0 first.</summary>
    public class BacnetBitString
    {
        public List<bool> Bits = new List<bool>();

        public static BacnetBitString Parse(string value)
        {
            return new BacnetBitString { Bits = value.Trim().Select(c => c == '1').ToList() };
        }

        public uint ConvertToInt()
        {
            uint ergebnis = 0;
            for (int i = 0; i < Bits.Count && i < 32; i++)
                if (Bits[i]) ergebnis |= 1u << i;
            return ergebnis;
        }

        public override string ToString() { return string.Concat(Bits.Select(b => b ? '1' : '0')); }
    }

    /// <summary>An object and the properties to read from it: "OBJECT_DEVICE:5:77,85" (property numbers after the second colon).</summary>
    public class BacnetReadAccessSpecification
    {
        public BacnetObjectId objectIdentifier;
        public IList<BacnetPropertyReference> propertyReferences = new List<BacnetPropertyReference>();

        public static BacnetReadAccessSpecification Parse(string value)
        {
            string[] teile = value.Split(':');
            var spec = new BacnetReadAccessSpecification { objectIdentifier = BacnetObjectId.Parse(teile[0] + ":" + teile[1]) };
            if (teile.Length > 2)
                foreach (string p in teile[2].Split(','))
                    spec.propertyReferences.Add(new BacnetPropertyReference(uint.Parse(p), uint.MaxValue));
            return spec;
        }
    }
}
