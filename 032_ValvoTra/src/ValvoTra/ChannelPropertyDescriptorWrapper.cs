/*
 * Builds the property-grid view of a Channel object. The view lists only the properties that
 * belong to the channel's dranetraNr. The constructor calls filterProperties, which walks every
 * property of the channel and keeps those whose names are on the list chosen by a switch on
 * dranetraNr. Some cases narrow that list further by SaiaSBusÜbertragung or KNXAdressierung.
 * filterProperties then appends ExtendedSettings when GlobalFile.ChannelNames gives the driver a
 * settings file. The constructor orders the result by PropertyOrderAttribute and drops
 * ExtendedSettings if HideExtendedSettings is set. Both GetProperties overloads return that stored
 * collection, and the remaining descriptor members report null or empty values.
 */
#pragma warning disable 1591
using System;
using System.Collections;
using System.ComponentModel;

namespace ValvoTra
{
    /// <summary>
    /// Property-grid view of a channel that exposes only the settings listed for its driver number
    /// (dranetraNr), in the order set by PropertyOrderAttribute. The list is built once in the
    /// constructor, so a later change to dranetraNr, SaiaSBusÜbertragung, KNXAdressierung or
    /// HideExtendedSettings is not reflected until a new wrapper is created.
    /// </summary>
    public class ChannelPropertyDescriptorWrapper : ICustomTypeDescriptor
    {
        // Fields
        private object _obj;
        /// <summary>
        /// Holds the collection that both GetProperties overloads return. The constructor first
        /// fills it from filterProperties, may then remove ExtendedSettings from it in place, and
        /// finally replaces it with the sorted copy from Sort.
        /// </summary>
        private PropertyDescriptorCollection _propsCollection;

        // Methods
        public ChannelPropertyDescriptorWrapper(object obj)
        {
            // _obj has to be set before filterProperties runs, because every case in that method
            // reads the channel through this field rather than through the parameter.
            _obj = obj;
            PropertyDescriptorCollection propertyDescriptorCollection = TypeDescriptor.GetProperties(obj, true);
            // obj must be a non-null Channel. Any other type makes this cast throw
            // InvalidCastException, and null makes the dranetraNr read throw
            // NullReferenceException, so in either case no wrapper is built.
            _propsCollection = filterProperties(((Channel) _obj).dranetraNr);
            // propOrder collects one PropertyOrderPair per kept property. ArrayList.Sort below
            // orders the pairs with the pair type's own comparison, so that type must be
            // comparable or the sort throws InvalidOperationException.
            ArrayList propOrder = new ArrayList();
            // The loop walks the ChannelPropertyDescriptor wrappers built by filterProperties, so
            // the attributes read here are whatever those wrappers report for each property.
            foreach (PropertyDescriptor descriptor in _propsCollection)
            {
                // The AttributeCollection indexer by type returns null only when the property
                // carries no such attribute and the attribute type offers no default instance.
                // Otherwise it hands back the attribute, or that default.
                Attribute attribute = descriptor.Attributes[typeof (ValvoTra.CustomPropertyGrid.PropertyOrderAttribute)];
                if (attribute != null)
                {
                    // The cast cannot fail here because the indexer returned an instance of
                    // exactly the requested attribute type.
                    ValvoTra.CustomPropertyGrid.PropertyOrderAttribute orderAttribute =
                        (ValvoTra.CustomPropertyGrid.PropertyOrderAttribute) attribute;
                    propOrder.Add(new ValvoTra.CustomPropertyGrid.PropertyOrderPair(descriptor.Name,
                        orderAttribute.Order));
                }
                else
                {
                    // A property without an order attribute gets order 0, so it sorts among any
                    // properties explicitly marked 0. ArrayList.Sort is not stable, so the
                    // relative order of equal orders is not guaranteed from one run to the next.
                    propOrder.Add(new ValvoTra.CustomPropertyGrid.PropertyOrderPair(descriptor.Name, 0));
                }
            }
            // After sorting, the position of each pair decides where its property appears in the
            // grid. The Order values themselves are not used again.
            propOrder.Sort();
            // namedPropertyOrder turns the sorted pairs into a plain list of names, the form
            // PropertyDescriptorCollection.Sort expects.
            ArrayList namedPropertyOrder = new ArrayList();
            foreach (ValvoTra.CustomPropertyGrid.PropertyOrderPair pair in propOrder)
            {
                // Every name here comes from the filtered collection itself, so each one matches
                // exactly one kept property at the time it is added.
                namedPropertyOrder.Add(pair.Name);
            }


            // The cast above has already required a Channel, so this test only guards the
            // HideExtendedSettings read that follows.
            if (obj is Channel)
            {
                // ExtendedSettings may have been appended by filterProperties. This flag removes
                // it again after the fact, so a hidden channel shows the same list as one whose
                // driver has no settings file.
                if (((Channel) obj).HideExtendedSettings)
                {
                    // remove 'ExtendedSettings'
                    PropertyDescriptor extendedDescriptor = _propsCollection["ExtendedSettings"];
                    // The name indexer returns null when no ExtendedSettings entry is present.
                    // That happens whenever filterProperties skipped it, so the null test avoids
                    // passing null to Remove.
                    if (extendedDescriptor != null) _propsCollection.Remove(extendedDescriptor);
                    extendedDescriptor = null;

                }
            }
            // Sort(string[]) returns a new collection with the named properties first, in the
            // order given. A name with no matching entry, such as ExtendedSettings after its
            // removal, is passed over. Any unnamed entries would follow in alphabetical order, but
            // every kept property is in the list.
            _propsCollection = _propsCollection.Sort((string[]) namedPropertyOrder.ToArray(typeof (string)));
        }


        /// <summary>
        /// Picks the properties of _obj to show for the driver number dranetraNr and wraps each one in a
        /// ChannelPropertyDescriptor. Matching is by exact, case-sensitive property name, including
        /// umlauts, so renaming a Channel property silently hides it from the grid.
        /// </summary>
        private PropertyDescriptorCollection filterProperties(int dranetraNr)
        {
            // Passing null creates an empty, writable collection, so the Add calls below and the
            // Remove in the constructor both work on it.
            PropertyDescriptorCollection collection = new PropertyDescriptorCollection(null);
            // The offset maps dranetraNr 1 to case 0. A dranetraNr of 0, a negative value or any value above
            // 114 matches no case and leaves the list empty. The extended-settings check below
            // also skips dranetraNr values of 0 or less.
            switch ((dranetraNr - 1))
            {
                // dranetraNr 1 shows ten names: Channel_Alias_Name, Fehlertoleranz,
                // SchnittstellenNr, Baudrate, Datenformat, StopBit, Parität, Checksumme,
                // ProtokollFormat and the lowercase ip, which no other case lists.
                case 0:
                    // Each case re-reads the full property list of _obj with noCustomTypeDesc set
                    // to true, so the channel's own ICustomTypeDescriptor, if it has one, is
                    // bypassed. Matches are kept in the order that list yields; the constructor
                    // reorders them afterwards.
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        // The == operator on strings compares ordinally and case-sensitively, so
                        // ip matches only a property spelled in lowercase. A listed name that
                        // Channel does not have simply adds nothing, without any error.
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität") || (propertyName == "Checksumme") ||
                            (propertyName == "ProtokollFormat") || (propertyName == "ip"))
                        {
                            // Each kept descriptor is wrapped in a new ChannelPropertyDescriptor,
                            // and the wrapper, not the raw descriptor, is what ends up in the
                            // grid's collection.
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 2 shows Channel_Alias_Name, Fehlertoleranz, SchnittstellenNr, FXTyp
                // and Baudrate. It is the only case that lists FXTyp.
                case 1:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "FXTyp") || (propertyName == "Baudrate"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 3 shows no properties at all; this case adds nothing, so at most
                // ExtendedSettings is added further down.
                case 2:
                    break;

                // dranetraNr 4 shows the same eight names as dranetraNr 10, written in a different
                // order. The written order has no effect because the constructor sorts by
                // PropertyOrderAttribute.
                case 3:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "StopBit") ||
                            (propertyName == "Parität") || (propertyName == "Checksumme") || (propertyName == "Datenformat"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 5 shows only Channel_Alias_Name, Fehlertoleranz and SchnittstellenNr,
                // the same three as dranetraNr 14, 24, 33, 53, 58 and 74.
                case 4:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 6 adds SchnittstellenNr, Baudrate, MPIAdresse and LastMPIAdresse to
                // the two common names. dranetraNr 71 uses the same six.
                case 5:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "MPIAdresse") ||
                            (propertyName == "LastMPIAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 7 shows Channel_Alias_Name, Fehlertoleranz and SPSTyp, with no
                // interface number. It is the only case listing SPSTyp.
                case 6:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") || (propertyName == "SPSTyp"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 8 shows PortAdresse, SpeicherAdresse and IRQAdresse besides the two
                // common names, the same list as dranetraNr 40.
                case 7:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "PortAdresse") || (propertyName == "SpeicherAdresse") || (propertyName == "IRQAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 9 shows only Channel_Alias_Name and Fehlertoleranz. dranetraNr 17,
                // 19, 22, 23, 27, 34, 36, 52, 54, 63, 67, 80, 83, 86 and 88 use this same two-name
                // list.
                case 8:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 10 shows eight names: Channel_Alias_Name, Fehlertoleranz,
                // SchnittstellenNr, Baudrate, Datenformat, StopBit, Parität and Checksumme. The
                // same eight are used by dranetraNr 4, 18, 31 and 43.
                case 9:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität") || (propertyName == "Checksumme"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 11 takes the seven names of dranetraNr 20 and adds AdressierungsArt,
                // which dranetraNr 25 also lists.
                case 10:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität") || (propertyName == "AdressierungsArt"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 12 shows ServerName and AuffrischIntervall besides the two common
                // names. Both appear in no other case.
                case 11:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "ServerName") || (propertyName == "AuffrischIntervall"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 13 picks one of two lists from SaiaSBusÜbertragung, the same two
                // lists as dranetraNr 76. The value is read once per descriptor, but all reads
                // within one call see the same channel.
                case 12:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        // The constructor has already cast _obj to Channel, so this test passes on
                        // every iteration. If it ever failed, the descriptor would simply be
                        // skipped.
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            // A value of 0 shows SchnittstellenNr and Baudrate, while any other
                            // value, negative ones included, shows RemoteName instead.
                            // SaiaSBusÜbertragung is in both lists, so the switch itself stays
                            // editable either way.
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") ||
                                    (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            else
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SaiaSBusÜbertragung") || (propertyName == "RemoteName"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                        }
                    }
                    break;

                case 13:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 15 ends up with Channel_Alias_Name, RemoteName, Port and
                // Fehlertoleranz. The first test catches three of them and the else branch adds
                // Fehlertoleranz, so each descriptor is added at most once.
                case 14:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                        else
                        {
                            // Only Fehlertoleranz can reach a match here, because
                            // Channel_Alias_Name was already taken by the first test.
                            if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                            {
                                collection.Add(new ChannelPropertyDescriptor(descriptor));
                            }
                        }
                    }
                    break;

                // dranetraNr 16 adds PhoenixProjektPfad to the two common names. No other case
                // lists it.
                case 15:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "PhoenixProjektPfad"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 17 shows only the two common names.
                case 16:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 18 shows the eight names of dranetraNr 10, Checksumme included.
                case 17:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität") || (propertyName == "Checksumme"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 19 shows Channel_Alias_Name and Fehlertoleranz. Channel_Alias_Name
                // appears twice in the test, which still adds it once because each descriptor is
                // tested once.
                case 18:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Channel_Alias_Name") ||
                            (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 20 shows seven names: Channel_Alias_Name, Fehlertoleranz,
                // SchnittstellenNr, Baudrate, Datenformat, StopBit and Parität. dranetraNr 28, 29,
                // 35, 44, 47, 48, 49, 62, 68, 69, 73, 75 and 82 use the same seven.
                case 19:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 21 adds only SpeicherAdresse to the two common names, without the
                // port and IRQ entries of dranetraNr 8.
                case 20:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SpeicherAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 22 shows only the two common names.
                case 21:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 23 shows only the two common names.
                case 22:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 24 shows the two common names plus SchnittstellenNr.
                case 23:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 25 shows RemoteName, Port and AdressierungsArt besides the two common
                // names.
                case 24:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port") || (propertyName == "AdressierungsArt"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 26 shows RemoteName, Port and MTCPTyp besides the two common names.
                // MTCPTyp is listed nowhere else.
                case 25:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port") || (propertyName == "MTCPTyp"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 27 shows only the two common names.
                case 26:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 28 shows the seven names of dranetraNr 20.
                case 27:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 29 shows the seven names of dranetraNr 20.
                case 28:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 30 shows RemoteName, LokalRemotePort and ÜbertragungsProtokoll
                // besides the two common names. It is the only case using LokalRemotePort rather
                // than ReadWritePort.
                case 29:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "LokalRemotePort") ||
                            (propertyName == "ÜbertragungsProtokoll"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 31 shows the eight names of dranetraNr 10.
                case 30:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität") || (propertyName == "Checksumme"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 32 shows RemoteName and Port besides the two common names. dranetraNr
                // 41, 42, 57, 70, 78, 79, 98, 103, 106 and 107 use the same four.
                case 31:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 33 shows the two common names plus SchnittstellenNr.
                case 32:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 34 shows only the two common names.
                case 33:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 35 shows the seven names of dranetraNr 20.
                case 34:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 36 shows only the two common names.
                case 35:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 37 shows SchnittstellenNr, MPIAdresse, LastMPIAdresse and RemoteName
                // besides the two common names. Unlike dranetraNr 6, it has no Baudrate.
                case 36:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "MPIAdresse") ||
                            (propertyName == "LastMPIAdresse") || (propertyName == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 38 shows Kanal1Rate, Kanal2Rate, TimeOut and Wiederanlauf besides the
                // two common names. TimeOut also appears for dranetraNr 66.
                case 37:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "Kanal1Rate") || (propertyName == "Kanal2Rate") || (propertyName == "TimeOut") ||
                            (propertyName == "Wiederanlauf"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 39 shows no properties of its own.
                case 38:
                    break;

                // dranetraNr 40 uses the same list as dranetraNr 8: PortAdresse, SpeicherAdresse
                // and IRQAdresse plus the two common names.
                case 39:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "PortAdresse") || (propertyName == "SpeicherAdresse") || (propertyName == "IRQAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 41 shows the four names of dranetraNr 32.
                case 40:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 42 shows the four names of dranetraNr 32.
                case 41:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 43 shows the eight names of dranetraNr 10.
                case 42:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität") || (propertyName == "Checksumme"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 44 shows the seven names of dranetraNr 20.
                case 43:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 45 shows MPIAdresseCard, SpeicherAdresse, IRQAdresse and
                // LastMPIAdresse besides the two common names. MPIAdresseCard is a different
                // property from MPIAdresse and is listed only here.
                case 44:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "MPIAdresseCard") || (propertyName == "SpeicherAdresse") ||
                            (propertyName == "IRQAdresse") || (propertyName == "LastMPIAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 46 is switched by SaiaSBusÜbertragung, like dranetraNr 13. Its zero
                // list is larger: it carries all seven names of dranetraNr 20 plus
                // SaiaSBusÜbertragung. dranetraNr 112 uses the same pair of lists.
                case 45:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            // A value of 0 gives eight entries. Any other value gives
                            // Channel_Alias_Name, Fehlertoleranz, SaiaSBusÜbertragung and
                            // RemoteName.
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") ||
                                    (propertyName == "Datenformat") || (propertyName == "StopBit") || (propertyName == "Parität") ||
                                    (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            else
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SaiaSBusÜbertragung") || (propertyName == "RemoteName"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            // Setting the local to null affects only this loop variable. The
                            // channel and its properties are left unchanged.
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                // dranetraNr 47 shows the seven names of dranetraNr 20.
                case 46:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 48 shows the seven names of dranetraNr 20.
                case 47:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 49 shows the seven names of dranetraNr 20.
                case 48:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 50 takes the seven names of dranetraNr 20 and adds ProtokollFormat,
                // which otherwise appears only for dranetraNr 1.
                case 49:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität") || (propertyName == "ProtokollFormat"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 51 shows DeviceName and S7Typ besides the two common names.
                case 50:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "DeviceName") || (propertyName == "S7Typ"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 52 shows only the two common names.
                case 51:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 53 shows the two common names plus SchnittstellenNr.
                case 52:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 54 shows only the two common names.
                case 53:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 55 shows SchnittstellenNr and Baudrate besides the two common names,
                // the same as dranetraNr 84.
                case 54:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 56 shows VerbindungsNr besides the two common names. No other case
                // lists it.
                case 55:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "VerbindungsNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 57 shows the four names of dranetraNr 32.
                case 56:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 58 shows the two common names plus SchnittstellenNr.
                case 57:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 59 shows RemoteName, ReadWritePort and ÜbertragungsProtokoll besides
                // the two common names. dranetraNr 60 and 64 use the same list.
                case 58:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "ReadWritePort") ||
                            (propertyName == "ÜbertragungsProtokoll"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 60 uses the list of dranetraNr 59.
                case 59:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "ReadWritePort") ||
                            (propertyName == "ÜbertragungsProtokoll"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 61 takes the seven names of dranetraNr 20 and adds Signal and
                // Handshake, for nine in all. Both extras are listed only here.
                case 60:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität") || (propertyName == "Signal") ||
                            (propertyName == "Handshake"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 62 shows the seven names of dranetraNr 20.
                case 61:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 63 shows only the two common names.
                case 62:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 64 uses the list of dranetraNr 59.
                case 63:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "ReadWritePort") ||
                            (propertyName == "ÜbertragungsProtokoll"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 65 shows RemoteName and TSAP besides the two common names.
                case 64:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "TSAP"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 66 shows nine names: the seven of dranetraNr 20 plus StationsNr and
                // TimeOut.
                case 65:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "StationsNr") || (propertyName == "TimeOut") || (propertyName == "SchnittstellenNr") ||
                            (propertyName == "Baudrate") || (propertyName == "Datenformat") || (propertyName == "StopBit") ||
                            (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 67 shows only the two common names.
                case 66:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 68 shows the seven names of dranetraNr 20.
                case 67:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 69 shows the seven names of dranetraNr 20.
                case 68:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 70 shows the four names of dranetraNr 32.
                case 69:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 71 uses the six names of dranetraNr 6, including MPIAdresse and
                // LastMPIAdresse.
                case 70:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "MPIAdresse") ||
                            (propertyName == "LastMPIAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 72 shows SchnittstellenNr, Baudrate and PPIAdresse besides the two
                // common names. PPIAdresse is listed only here.
                case 71:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "PPIAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 73 shows the seven names of dranetraNr 20.
                case 72:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 74 shows the two common names plus SchnittstellenNr.
                case 73:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 75 shows the seven names of dranetraNr 20.
                case 74:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 76 repeats both SaiaSBusÜbertragung lists of dranetraNr 13:
                // SchnittstellenNr and Baudrate when the value is 0, RemoteName otherwise.
                case 75:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") ||
                                    (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            else
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SaiaSBusÜbertragung") || (propertyName == "RemoteName"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                // dranetraNr 77 shows RemoteName besides the two common names. dranetraNr 95, 97
                // and 105 use the same three.
                case 76:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 78 shows the four names of dranetraNr 32.
                case 77:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 79 shows the four names of dranetraNr 32.
                case 78:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 80 shows only the two common names.
                case 79:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 81 chooses its list from KNXAdressierung. This is the only case keyed
                // on that property.
                case 80:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        // Unlike the SaiaSBusÜbertragung cases, this cast has no type or null
                        // test. It relies on the constructor having cast the same object already.
                        var kanalDRANETRAParameter = (Channel) _obj;
                        // A value of 0 shows only the two common names and KNXAdressierung. Any
                        // other value also shows RemoteName and LokalIPAdresse, so there are five
                        // entries then. KNXAdressierung stays in both lists.
                        if (kanalDRANETRAParameter.KNXAdressierung == 0)
                        {
                            string propertyName = descriptor.Name;
                            if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                (propertyName == "KNXAdressierung"))
                            {
                                collection.Add(new ChannelPropertyDescriptor(descriptor));
                            }
                        }
                        else
                        {
                            string propertyName = descriptor.Name;
                            if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                (propertyName == "RemoteName") || (propertyName == "LokalIPAdresse") ||
                                (propertyName == "KNXAdressierung"))
                            {
                                collection.Add(new ChannelPropertyDescriptor(descriptor));
                            }
                        }
                        kanalDRANETRAParameter = null;
                    }
                    break;

                // dranetraNr 82 shows the seven names of dranetraNr 20.
                case 81:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") || (propertyName == "Datenformat") ||
                            (propertyName == "StopBit") || (propertyName == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 83 shows only the two common names.
                case 82:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 84 shows SchnittstellenNr and Baudrate besides the two common names.
                case 83:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 85 is switched by SaiaSBusÜbertragung. Its non-zero list adds Port
                // next to RemoteName, which the lists of dranetraNr 13 and 76 do not.
                case 84:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            // A value of 0 gives SchnittstellenNr, Baudrate and
                            // SaiaSBusÜbertragung with the common names. Any other value gives
                            // RemoteName, Port and SaiaSBusÜbertragung with them.
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") ||
                                    (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            else
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "RemoteName") || (propertyName == "Port") ||
                                    (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                // dranetraNr 86 shows only the two common names.
                case 85:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 87 shows RemoteName and Community besides the two common names.
                case 86:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Community"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 88 shows only the two common names.
                case 87:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 89 shows RemoteName, ClientID, UserName and Password besides the two
                // common names, six in all.
                case 88:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "ClientID") || (propertyName == "UserName") ||
                            (propertyName == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 90 shows RemoteName and OPC_ExtendedSettings. OPC_ExtendedSettings is
                // a separate property: HideExtendedSettings removes only the exact name
                // ExtendedSettings, so it does not hide this entry.
                case 89:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "OPC_ExtendedSettings"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 91 shows RemoteName, UserName and Password besides the two common
                // names. dranetraNr 113 and 114 use the same five.
                case 90:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "UserName") || (propertyName == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 92 takes the five names of dranetraNr 91 and adds SAPID, the same
                // list as dranetraNr 104.
                case 91:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "UserName") || (propertyName == "Password") ||
                            (propertyName == "SAPID"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 93 takes the five names of dranetraNr 91 and adds SpecialParameter.
                case 92:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "UserName") || (propertyName == "Password") ||
                            (propertyName == "SpecialParameter"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 94 shows RemoteName, Token and ApiConsumer besides the two common
                // names.
                case 93:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Token") || (propertyName == "ApiConsumer"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 95 shows RemoteName besides the two common names.
                case 94:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 96 is switched by SaiaSBusÜbertragung. A value of 0 gives
                // SchnittstellenNr without Baudrate; any other value gives RemoteName and Port.
                // SaiaSBusÜbertragung is in both lists.
                case 95:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SchnittstellenNr") || (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            else
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "RemoteName") || (propertyName == "Port") ||
                                    (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                // dranetraNr 97 shows RemoteName besides the two common names.
                case 96:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 98 shows the four names of dranetraNr 32.
                case 97:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 99 shows DDEServer and DDETopic besides the two common names.
                case 98:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "DDEServer") || (propertyName == "DDETopic"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 100, 101 and 111 fall into empty cases and show no properties of their
                // own.
                case 99:
                    break;

                case 100:
                    break;

                // dranetraNr 102 shows ReportName besides the two common names.
                case 101:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "ReportName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 103 shows the four names of dranetraNr 32.
                case 102:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 104 uses the six names of dranetraNr 92, SAPID included.
                case 103:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "UserName") || (propertyName == "Password") ||
                            (propertyName == "SAPID"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 105 shows RemoteName besides the two common names.
                case 104:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 106 shows the four names of dranetraNr 32.
                case 105:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 107 shows the four names of dranetraNr 32.
                case 106:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 108 shows Port, UserName and Password but no RemoteName, unlike the
                // other cases that list Port.
                case 107:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "Port") || (propertyName == "UserName") || (propertyName == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 109 is switched by SaiaSBusÜbertragung. A value of 0 gives
                // SchnittstellenNr; any other value gives RemoteName. SaiaSBusÜbertragung is
                // present in both lists, four names each way.
                case 108:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SchnittstellenNr") || (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            else
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "RemoteName") || (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                // dranetraNr 110 shows RemoteName, Port, UserName and Password besides the two
                // common names.
                case 109:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "Port") || (propertyName == "UserName") ||
                            (propertyName == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }

                    }
                    break;

                case 110:
                    break;

                // dranetraNr 112 uses both SaiaSBusÜbertragung lists of dranetraNr 46, with the
                // seven names of dranetraNr 20 in the zero branch.
                case 111:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SchnittstellenNr") || (propertyName == "Baudrate") ||
                                    (propertyName == "Datenformat") || (propertyName == "StopBit") ||
                                    (propertyName == "Parität") || (propertyName == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            else
                            {
                                string propertyName = descriptor.Name;
                                if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                                    (propertyName == "SaiaSBusÜbertragung") || (propertyName == "RemoteName"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                // dranetraNr 113 shows the five names of dranetraNr 91.
                case 112:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "UserName") || (propertyName == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                // dranetraNr 114 shows the five names of dranetraNr 91. It is the highest value
                // the switch handles.
                case 113:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string propertyName = descriptor.Name;
                        if ((propertyName == "Channel_Alias_Name") || (propertyName == "Fehlertoleranz") ||
                            (propertyName == "RemoteName") || (propertyName == "UserName") || (propertyName == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;
            }

            // extended properties for 'Channel', only when the driver has a settings file
            if (_obj is Channel)
            {
                // dranetraNr is read again rather than taken from the parameter. The constructor
                // passes the same field, so both values agree.
                int channelNr = (_obj as Channel).dranetraNr;
                // The bounds test keeps the index inside ChannelNames; index 0 is never used. A
                // null or empty IniFileName means there is no settings file, so no entry is added.
                // For example, with a ChannelNames length of 115, dranetraNr 114 is checked and dranetraNr
                // 115 is skipped.
                if (channelNr > 0 && channelNr < GlobalFile.ChannelNames.Length && GlobalFile.ChannelNames[channelNr].IniFileName != null && !string.Equals(GlobalFile.ChannelNames[channelNr].IniFileName, string.Empty, StringComparison.Ordinal))
                {
                    // ExtendedSettings goes to the end of the list. The constructor's sort then
                    // decides where it appears in the grid.
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                        if (string.Equals(descriptor.Name, "ExtendedSettings", StringComparison.Ordinal))
                        {
                            // The break ends the scan after the first descriptor named
                            // ExtendedSettings, so at most one such entry is added per call.
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                            break;
                        }
                }
            }
            // The collection comes back in match order, with ExtendedSettings last if it was
            // added. Ordering by PropertyOrderAttribute happens in the constructor.
            return collection;
        }


        /// <summary>
        /// Returns the exact object passed to the constructor, so code holding only this wrapper
        /// can reach the channel and its current values.
        /// </summary>
        public object Unwrap
        {
            get { return _obj; }
        }

        /// <summary>
        /// No class-level attributes are reported, so none of Channel's own class attributes pass
        /// through to the grid.
        /// </summary>
        public AttributeCollection GetAttributes()
        {
            return new AttributeCollection(null);
        }


        /// <summary>
        /// Returning null gives the grid no class name to show for the wrapped channel.
        /// </summary>
        public string GetClassName()
        {
            return null;
        }


        /// <summary>
        /// No component name is reported for the wrapper.
        /// </summary>
        public string GetComponentName()
        {
            return null;
        }


        /// <summary>
        /// No type converter is offered at the object level. Converters of the individual
        /// properties come from their descriptors, not from here.
        /// </summary>
        public TypeConverter GetConverter()
        {
            return null;
        }


        /// <summary>
        /// No events are exposed, so there is no default event either.
        /// </summary>
        public EventDescriptor GetDefaultEvent()
        {
            return null;
        }


        /// <summary>
        /// No default property is named, so the grid gets no property from here to select first.
        /// </summary>
        public PropertyDescriptor GetDefaultProperty()
        {
            return null;
        }


        /// <summary>
        /// No object-level editor is returned for any editorBaseType.
        /// </summary>
        public object GetEditor(Type editorBaseType)
        {
            return null;
        }


        /// <summary>
        /// An empty event collection keeps the grid's events view empty for this object.
        /// </summary>
        public EventDescriptorCollection GetEvents()
        {
            return new EventDescriptorCollection(null);
        }


        /// <summary>
        /// The attribute filter is not looked at, because the collection it would filter is empty
        /// anyway.
        /// </summary>
        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return new EventDescriptorCollection(null);
        }


        /// <summary>
        /// Returns the collection built in the constructor without rebuilding it. Changes to the
        /// channel after construction therefore do not change which properties appear.
        /// </summary>
        public PropertyDescriptorCollection GetProperties()
        {
            return _propsCollection;
        }


        /// <summary>
        /// The attributes argument is not applied: the same stored collection comes back whatever
        /// filter the caller passes.
        /// </summary>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            return _propsCollection;
        }


        /// <summary>
        /// The owner reported for every property is this wrapper, not the Channel. Code that gets a
        /// property's owner and needs the channel itself can use Unwrap.
        /// </summary>
        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            return this;
        }

    }
}
