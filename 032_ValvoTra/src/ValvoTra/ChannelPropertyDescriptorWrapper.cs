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
        /// The filtered and sorted descriptors handed to the grid. Every entry is a
        /// ChannelPropertyDescriptor created by filterProperties.
        /// </summary>
        private PropertyDescriptorCollection _propsCollection;

        // Methods
        public ChannelPropertyDescriptorWrapper(object obj)
        {
            // This must be assigned before filterProperties runs, because that method reads every
            // property through _obj.
            _obj = obj;
            PropertyDescriptorCollection propertyDescriptorCollection = TypeDescriptor.GetProperties(obj, true);
            // The cast throws InvalidCastException when obj is not a Channel, so this constructor
            // accepts only channels even though its parameter is typed object.
            _propsCollection = filterProperties(((Channel) _obj).dranetraNr);
            ArrayList propOrder = new ArrayList();
            // Builds the display order from the filtered set only, so names that were filtered out
            // never reach the sort below.
            foreach (PropertyDescriptor descriptor in _propsCollection)
            {
                Attribute attribute = descriptor.Attributes[typeof (ValvoTra.CustomPropertyGrid.PropertyOrderAttribute)];
                if (attribute != null)
                {
                    ValvoTra.CustomPropertyGrid.PropertyOrderAttribute attribute2 =
                        (ValvoTra.CustomPropertyGrid.PropertyOrderAttribute) attribute;
                    propOrder.Add(new ValvoTra.CustomPropertyGrid.PropertyOrderPair(descriptor.Name,
                        attribute2.Order));
                }
                else
                {
                    // A property without PropertyOrderAttribute gets order 0, so where it lands
                    // relative to attributed properties depends on how PropertyOrderPair compares.
                    propOrder.Add(new ValvoTra.CustomPropertyGrid.PropertyOrderPair(descriptor.Name, 0));
                }
            }
            // ArrayList.Sort uses PropertyOrderPair's own comparison, which fixes the final order
            // of the names.
            propOrder.Sort();
            ArrayList namedPropertyOrder = new ArrayList();
            foreach (ValvoTra.CustomPropertyGrid.PropertyOrderPair pair in propOrder)
            {
                namedPropertyOrder.Add(pair.Name);
            }


            // Always true here, because the cast above would already have thrown for any other
            // type.
            if (obj is Channel)
            {
                if (((Channel) obj).HideExtendedSettings)
                {
                    // remove 'ExtendedSettings'
                    PropertyDescriptor extendedDescriptor = _propsCollection["ExtendedSettings"];
                    // Remove works only because filterProperties returns a collection it created
                    // itself, which is not read-only. A read-only collection straight from
                    // TypeDescriptor would throw here. The indexer returns null when the driver
                    // has no settings file, hence the null check.
                    if (extendedDescriptor != null) _propsCollection.Remove(extendedDescriptor);
                    extendedDescriptor = null;

                }
            }
            // Sort(string[]) puts the named properties first in the given order and sorts any rest
            // by name. ExtendedSettings may still be in namedPropertyOrder after it was removed
            // above; the sort ignores names that are not in the collection. Sort returns a new
            // collection, so the result must be assigned.
            _propsCollection = _propsCollection.Sort((string[]) namedPropertyOrder.ToArray(typeof (string)));
        }


        /// <summary>
        /// Picks the properties of _obj to show for the driver number dranetraNr and wraps each one in a
        /// ChannelPropertyDescriptor. Matching is by exact, case-sensitive property name, including
        /// umlauts, so renaming a Channel property silently hides it from the grid.
        /// </summary>
        private PropertyDescriptorCollection filterProperties(int dranetraNr)
        {
            PropertyDescriptorCollection collection = new PropertyDescriptorCollection(null);
            // The offset maps dranetraNr 1 to case 0. A dranetraNr of 0, a negative value or any value above
            // 114 matches no case and leaves the list empty. The extended-settings check below
            // also skips dranetraNr values of 0 or less.
            switch ((dranetraNr - 1))
            {
                // Each case walks all of the object's properties in TypeDescriptor order and keeps
                // the listed names. The order in which they are added does not matter, because the
                // constructor re-sorts them.
                case 0:
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str = descriptor.Name;
                        if ((str == "Channel_Alias_Name") || (str == "Fehlertoleranz") ||
                            (str == "SchnittstellenNr") || (str == "Baudrate") || (str == "Datenformat") ||
                            (str == "StopBit") || (str == "Parität") || (str == "Checksumme") ||
                            (str == "ProtokollFormat") || (str == "ip"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                        }
                    }
                    break;

                case 1:
                    foreach (PropertyDescriptor descriptor2 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str2 = descriptor2.Name;
                        if ((str2 == "Channel_Alias_Name") || (str2 == "Fehlertoleranz") ||
                            (str2 == "SchnittstellenNr") || (str2 == "FXTyp") || (str2 == "Baudrate"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor2));
                        }
                    }
                    break;

                // dranetraNr 3 shows no properties at all; this case adds nothing, so at most
                // ExtendedSettings is added further down.
                case 2:
                    break;

                case 3:
                    foreach (PropertyDescriptor descriptor4 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str4 = descriptor4.Name;
                        if ((str4 == "Channel_Alias_Name") || (str4 == "Fehlertoleranz") ||
                            (str4 == "SchnittstellenNr") || (str4 == "Baudrate") || (str4 == "StopBit") ||
                            (str4 == "Parität") || (str4 == "Checksumme") || (str4 == "Datenformat"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor4));
                        }
                    }
                    break;

                case 4:
                    foreach (PropertyDescriptor descriptor5 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str5 = descriptor5.Name;
                        if ((str5 == "Channel_Alias_Name") || (str5 == "Fehlertoleranz") ||
                            (str5 == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor5));
                        }
                    }
                    break;

                case 5:
                    foreach (PropertyDescriptor descriptor6 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str6 = descriptor6.Name;
                        if ((str6 == "Channel_Alias_Name") || (str6 == "Fehlertoleranz") ||
                            (str6 == "SchnittstellenNr") || (str6 == "Baudrate") || (str6 == "MPIAdresse") ||
                            (str6 == "LastMPIAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor6));
                        }
                    }
                    break;

                case 6:
                    foreach (PropertyDescriptor descriptor7 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str7 = descriptor7.Name;
                        if ((str7 == "Channel_Alias_Name") || (str7 == "Fehlertoleranz") || (str7 == "SPSTyp"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor7));
                        }
                    }
                    break;

                case 7:
                    foreach (PropertyDescriptor descriptor8 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str8 = descriptor8.Name;
                        if ((str8 == "Channel_Alias_Name") || (str8 == "Fehlertoleranz") ||
                            (str8 == "PortAdresse") || (str8 == "SpeicherAdresse") || (str8 == "IRQAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor8));
                        }
                    }
                    break;

                case 8:
                    foreach (PropertyDescriptor descriptor9 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str9 = descriptor9.Name;
                        if ((str9 == "Channel_Alias_Name") || (str9 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor9));
                        }
                    }
                    break;

                case 9:
                    foreach (PropertyDescriptor descriptor10 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str10 = descriptor10.Name;
                        if ((str10 == "Channel_Alias_Name") || (str10 == "Fehlertoleranz") ||
                            (str10 == "SchnittstellenNr") || (str10 == "Baudrate") || (str10 == "Datenformat") ||
                            (str10 == "StopBit") || (str10 == "Parität") || (str10 == "Checksumme"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor10));
                        }
                    }
                    break;

                case 10:
                    foreach (PropertyDescriptor descriptor11 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str11 = descriptor11.Name;
                        if ((str11 == "Channel_Alias_Name") || (str11 == "Fehlertoleranz") ||
                            (str11 == "SchnittstellenNr") || (str11 == "Baudrate") || (str11 == "Datenformat") ||
                            (str11 == "StopBit") || (str11 == "Parität") || (str11 == "AdressierungsArt"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor11));
                        }
                    }
                    break;

                case 11:
                    foreach (PropertyDescriptor descriptor12 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str12 = descriptor12.Name;
                        if ((str12 == "Channel_Alias_Name") || (str12 == "Fehlertoleranz") ||
                            (str12 == "ServerName") || (str12 == "AuffrischIntervall"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor12));
                        }
                    }
                    break;

                case 12:
                    foreach (PropertyDescriptor descriptor13 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        // Selects the field set by transfer mode. When SaiaSBusÜbertragung is 0,
                        // the interface and baud-rate fields are shown; any other value shows
                        // RemoteName instead. SaiaSBusÜbertragung itself is kept in both branches
                        // so the mode stays editable.
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string str13 = descriptor13.Name;
                                if ((str13 == "Channel_Alias_Name") || (str13 == "Fehlertoleranz") ||
                                    (str13 == "SchnittstellenNr") || (str13 == "Baudrate") ||
                                    (str13 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor13));
                                }
                            }
                            else
                            {
                                string str14 = descriptor13.Name;
                                if ((str14 == "Channel_Alias_Name") || (str14 == "Fehlertoleranz") ||
                                    (str14 == "SaiaSBusÜbertragung") || (str14 == "RemoteName"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor13));
                                }
                            }
                        }
                    }
                    break;

                case 13:
                    foreach (PropertyDescriptor descriptor14 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str15 = descriptor14.Name;
                        if ((str15 == "Channel_Alias_Name") || (str15 == "Fehlertoleranz") ||
                            (str15 == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor14));
                        }
                    }
                    break;

                case 14:
                    foreach (PropertyDescriptor descriptor15 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str16 = descriptor15.Name;
                        if ((str16 == "Channel_Alias_Name") || (str16 == "RemoteName") || (str16 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor15));
                        }
                        else
                        {
                            if ((str16 == "Channel_Alias_Name") || (str16 == "Fehlertoleranz"))
                            {
                                collection.Add(new ChannelPropertyDescriptor(descriptor15));
                            }
                        }
                    }
                    break;

                case 15:
                    foreach (PropertyDescriptor descriptor16 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str17 = descriptor16.Name;
                        if ((str17 == "Channel_Alias_Name") || (str17 == "Fehlertoleranz") ||
                            (str17 == "PhoenixProjektPfad"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor16));
                        }
                    }
                    break;

                case 16:
                    foreach (PropertyDescriptor descriptor17 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str18 = descriptor17.Name;
                        if ((str18 == "Channel_Alias_Name") || (str18 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor17));
                        }
                    }
                    break;

                case 17:
                    foreach (PropertyDescriptor descriptor18 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str19 = descriptor18.Name;
                        if ((str19 == "Channel_Alias_Name") || (str19 == "Fehlertoleranz") ||
                            (str19 == "SchnittstellenNr") || (str19 == "Baudrate") || (str19 == "Datenformat") ||
                            (str19 == "StopBit") || (str19 == "Parität") || (str19 == "Checksumme"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor18));
                        }
                    }
                    break;

                case 18:
                    foreach (PropertyDescriptor descriptor19 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str20 = descriptor19.Name;
                        if ((str20 == "Channel_Alias_Name") || (str20 == "Channel_Alias_Name") ||
                            (str20 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor19));
                        }
                    }
                    break;

                case 19:
                    foreach (PropertyDescriptor descriptor20 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str21 = descriptor20.Name;
                        if ((str21 == "Channel_Alias_Name") || (str21 == "Fehlertoleranz") ||
                            (str21 == "SchnittstellenNr") || (str21 == "Baudrate") || (str21 == "Datenformat") ||
                            (str21 == "StopBit") || (str21 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor20));
                        }
                    }
                    break;

                case 20:
                    foreach (PropertyDescriptor descriptor21 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str22 = descriptor21.Name;
                        if ((str22 == "Channel_Alias_Name") || (str22 == "Fehlertoleranz") ||
                            (str22 == "SpeicherAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor21));
                        }
                    }
                    break;

                case 21:
                    foreach (PropertyDescriptor descriptor22 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str23 = descriptor22.Name;
                        if ((str23 == "Channel_Alias_Name") || (str23 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor22));
                        }
                    }
                    break;

                case 22:
                    foreach (PropertyDescriptor descriptor23 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str24 = descriptor23.Name;
                        if ((str24 == "Channel_Alias_Name") || (str24 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor23));
                        }
                    }
                    break;

                case 23:
                    foreach (PropertyDescriptor descriptor24 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str25 = descriptor24.Name;
                        if ((str25 == "Channel_Alias_Name") || (str25 == "Fehlertoleranz") ||
                            (str25 == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor24));
                        }
                    }
                    break;

                case 24:
                    foreach (PropertyDescriptor descriptor25 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str26 = descriptor25.Name;
                        if ((str26 == "Channel_Alias_Name") || (str26 == "Fehlertoleranz") ||
                            (str26 == "RemoteName") || (str26 == "Port") || (str26 == "AdressierungsArt"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor25));
                        }
                    }
                    break;

                case 25:
                    foreach (PropertyDescriptor descriptor26 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str27 = descriptor26.Name;
                        if ((str27 == "Channel_Alias_Name") || (str27 == "Fehlertoleranz") ||
                            (str27 == "RemoteName") || (str27 == "Port") || (str27 == "MTCPTyp"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor26));
                        }
                    }
                    break;

                case 26:
                    foreach (PropertyDescriptor descriptor27 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str28 = descriptor27.Name;
                        if ((str28 == "Channel_Alias_Name") || (str28 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor27));
                        }
                    }
                    break;

                case 27:
                    foreach (PropertyDescriptor descriptor28 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str29 = descriptor28.Name;
                        if ((str29 == "Channel_Alias_Name") || (str29 == "Fehlertoleranz") ||
                            (str29 == "SchnittstellenNr") || (str29 == "Baudrate") || (str29 == "Datenformat") ||
                            (str29 == "StopBit") || (str29 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor28));
                        }
                    }
                    break;

                case 28:
                    foreach (PropertyDescriptor descriptor29 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str30 = descriptor29.Name;
                        if ((str30 == "Channel_Alias_Name") || (str30 == "Fehlertoleranz") ||
                            (str30 == "SchnittstellenNr") || (str30 == "Baudrate") || (str30 == "Datenformat") ||
                            (str30 == "StopBit") || (str30 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor29));
                        }
                    }
                    break;

                case 29:
                    foreach (PropertyDescriptor descriptor30 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str31 = descriptor30.Name;
                        if ((str31 == "Channel_Alias_Name") || (str31 == "Fehlertoleranz") ||
                            (str31 == "RemoteName") || (str31 == "LokalRemotePort") ||
                            (str31 == "ÜbertragungsProtokoll"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor30));
                        }
                    }
                    break;

                case 30:
                    foreach (PropertyDescriptor descriptor31 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str32 = descriptor31.Name;
                        if ((str32 == "Channel_Alias_Name") || (str32 == "Fehlertoleranz") ||
                            (str32 == "SchnittstellenNr") || (str32 == "Baudrate") || (str32 == "Datenformat") ||
                            (str32 == "StopBit") || (str32 == "Parität") || (str32 == "Checksumme"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor31));
                        }
                    }
                    break;

                case 31:
                    foreach (PropertyDescriptor descriptor32 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str33 = descriptor32.Name;
                        if ((str33 == "Channel_Alias_Name") || (str33 == "Fehlertoleranz") ||
                            (str33 == "RemoteName") || (str33 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor32));
                        }
                    }
                    break;

                case 32:
                    foreach (PropertyDescriptor descriptor33 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str34 = descriptor33.Name;
                        if ((str34 == "Channel_Alias_Name") || (str34 == "Fehlertoleranz") ||
                            (str34 == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor33));
                        }
                    }
                    break;

                case 33:
                    foreach (PropertyDescriptor descriptor34 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str35 = descriptor34.Name;
                        if ((str35 == "Channel_Alias_Name") || (str35 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor34));
                        }
                    }
                    break;

                case 34:
                    foreach (PropertyDescriptor descriptor35 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str36 = descriptor35.Name;
                        if ((str36 == "Channel_Alias_Name") || (str36 == "Fehlertoleranz") ||
                            (str36 == "SchnittstellenNr") || (str36 == "Baudrate") || (str36 == "Datenformat") ||
                            (str36 == "StopBit") || (str36 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor35));
                        }
                    }
                    break;

                case 35:
                    foreach (PropertyDescriptor descriptor36 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str37 = descriptor36.Name;
                        if ((str37 == "Channel_Alias_Name") || (str37 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor36));
                        }
                    }
                    break;

                case 36:
                    foreach (PropertyDescriptor descriptor37 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str38 = descriptor37.Name;
                        if ((str38 == "Channel_Alias_Name") || (str38 == "Fehlertoleranz") ||
                            (str38 == "SchnittstellenNr") || (str38 == "MPIAdresse") ||
                            (str38 == "LastMPIAdresse") || (str38 == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor37));
                        }
                    }
                    break;

                case 37:
                    foreach (PropertyDescriptor descriptor38 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str39 = descriptor38.Name;
                        if ((str39 == "Channel_Alias_Name") || (str39 == "Fehlertoleranz") ||
                            (str39 == "Kanal1Rate") || (str39 == "Kanal2Rate") || (str39 == "TimeOut") ||
                            (str39 == "Wiederanlauf"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor38));
                        }
                    }
                    break;

                // dranetraNr 39 shows no properties of its own.
                case 38:
                    break;

                case 39:
                    foreach (PropertyDescriptor descriptor39 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str40 = descriptor39.Name;
                        if ((str40 == "Channel_Alias_Name") || (str40 == "Fehlertoleranz") ||
                            (str40 == "PortAdresse") || (str40 == "SpeicherAdresse") || (str40 == "IRQAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor39));
                        }
                    }
                    break;

                case 40:
                    foreach (PropertyDescriptor descriptor40 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str41 = descriptor40.Name;
                        if ((str41 == "Channel_Alias_Name") || (str41 == "Fehlertoleranz") ||
                            (str41 == "RemoteName") || (str41 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor40));
                        }
                    }
                    break;

                case 41:
                    foreach (PropertyDescriptor descriptor41 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str42 = descriptor41.Name;
                        if ((str42 == "Channel_Alias_Name") || (str42 == "Fehlertoleranz") ||
                            (str42 == "RemoteName") || (str42 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor41));
                        }
                    }
                    break;

                case 42:
                    foreach (PropertyDescriptor descriptor42 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str43 = descriptor42.Name;
                        if ((str43 == "Channel_Alias_Name") || (str43 == "Fehlertoleranz") ||
                            (str43 == "SchnittstellenNr") || (str43 == "Baudrate") || (str43 == "Datenformat") ||
                            (str43 == "StopBit") || (str43 == "Parität") || (str43 == "Checksumme"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor42));
                        }
                    }
                    break;

                case 43:
                    foreach (PropertyDescriptor descriptor43 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str44 = descriptor43.Name;
                        if ((str44 == "Channel_Alias_Name") || (str44 == "Fehlertoleranz") ||
                            (str44 == "SchnittstellenNr") || (str44 == "Baudrate") || (str44 == "Datenformat") ||
                            (str44 == "StopBit") || (str44 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor43));
                        }
                    }
                    break;

                case 44:
                    foreach (PropertyDescriptor descriptor44 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str45 = descriptor44.Name;
                        if ((str45 == "Channel_Alias_Name") || (str45 == "Fehlertoleranz") ||
                            (str45 == "MPIAdresseCard") || (str45 == "SpeicherAdresse") ||
                            (str45 == "IRQAdresse") || (str45 == "LastMPIAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor44));
                        }
                    }
                    break;

                case 45:
                    foreach (PropertyDescriptor descriptor45 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        // Same transfer-mode switch as above. The serial branch here also lists
                        // Datenformat, StopBit and Parität.
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string str46 = descriptor45.Name;
                                if ((str46 == "Channel_Alias_Name") || (str46 == "Fehlertoleranz") ||
                                    (str46 == "SchnittstellenNr") || (str46 == "Baudrate") ||
                                    (str46 == "Datenformat") || (str46 == "StopBit") || (str46 == "Parität") ||
                                    (str46 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor45));
                                }
                            }
                            else
                            {
                                string str47 = descriptor45.Name;
                                if ((str47 == "Channel_Alias_Name") || (str47 == "Fehlertoleranz") ||
                                    (str47 == "SaiaSBusÜbertragung") || (str47 == "RemoteName"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor45));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                case 46:
                    foreach (PropertyDescriptor descriptor46 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str48 = descriptor46.Name;
                        if ((str48 == "Channel_Alias_Name") || (str48 == "Fehlertoleranz") ||
                            (str48 == "SchnittstellenNr") || (str48 == "Baudrate") || (str48 == "Datenformat") ||
                            (str48 == "StopBit") || (str48 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor46));
                        }
                    }
                    break;

                case 47:
                    foreach (PropertyDescriptor descriptor47 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str49 = descriptor47.Name;
                        if ((str49 == "Channel_Alias_Name") || (str49 == "Fehlertoleranz") ||
                            (str49 == "SchnittstellenNr") || (str49 == "Baudrate") || (str49 == "Datenformat") ||
                            (str49 == "StopBit") || (str49 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor47));
                        }
                    }
                    break;

                case 48:
                    foreach (PropertyDescriptor descriptor48 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str50 = descriptor48.Name;
                        if ((str50 == "Channel_Alias_Name") || (str50 == "Fehlertoleranz") ||
                            (str50 == "SchnittstellenNr") || (str50 == "Baudrate") || (str50 == "Datenformat") ||
                            (str50 == "StopBit") || (str50 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor48));
                        }
                    }
                    break;

                case 49:
                    foreach (PropertyDescriptor descriptor49 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str51 = descriptor49.Name;
                        if ((str51 == "Channel_Alias_Name") || (str51 == "Fehlertoleranz") ||
                            (str51 == "SchnittstellenNr") || (str51 == "Baudrate") || (str51 == "Datenformat") ||
                            (str51 == "StopBit") || (str51 == "Parität") || (str51 == "ProtokollFormat"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor49));
                        }
                    }
                    break;

                case 50:
                    foreach (PropertyDescriptor descriptor50 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str52 = descriptor50.Name;
                        if ((str52 == "Channel_Alias_Name") || (str52 == "Fehlertoleranz") ||
                            (str52 == "DeviceName") || (str52 == "S7Typ"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor50));
                        }
                    }
                    break;

                case 51:
                    foreach (PropertyDescriptor descriptor51 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str53 = descriptor51.Name;
                        if ((str53 == "Channel_Alias_Name") || (str53 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor51));
                        }
                    }
                    break;

                case 52:
                    foreach (PropertyDescriptor descriptor52 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str54 = descriptor52.Name;
                        if ((str54 == "Channel_Alias_Name") || (str54 == "Fehlertoleranz") ||
                            (str54 == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor52));
                        }
                    }
                    break;

                case 53:
                    foreach (PropertyDescriptor descriptor53 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str55 = descriptor53.Name;
                        if ((str55 == "Channel_Alias_Name") || (str55 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor53));
                        }
                    }
                    break;

                case 54:
                    foreach (PropertyDescriptor descriptor54 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str56 = descriptor54.Name;
                        if ((str56 == "Channel_Alias_Name") || (str56 == "Fehlertoleranz") ||
                            (str56 == "SchnittstellenNr") || (str56 == "Baudrate"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor54));
                        }
                    }
                    break;

                case 55:
                    foreach (PropertyDescriptor descriptor55 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str57 = descriptor55.Name;
                        if ((str57 == "Channel_Alias_Name") || (str57 == "Fehlertoleranz") ||
                            (str57 == "VerbindungsNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor55));
                        }
                    }
                    break;

                case 56:
                    foreach (PropertyDescriptor descriptor56 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str58 = descriptor56.Name;
                        if ((str58 == "Channel_Alias_Name") || (str58 == "Fehlertoleranz") ||
                            (str58 == "RemoteName") || (str58 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor56));
                        }
                    }
                    break;

                case 57:
                    foreach (PropertyDescriptor descriptor57 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str59 = descriptor57.Name;
                        if ((str59 == "Channel_Alias_Name") || (str59 == "Fehlertoleranz") ||
                            (str59 == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor57));
                        }
                    }
                    break;

                case 58:
                    foreach (PropertyDescriptor descriptor58 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str60 = descriptor58.Name;
                        if ((str60 == "Channel_Alias_Name") || (str60 == "Fehlertoleranz") ||
                            (str60 == "RemoteName") || (str60 == "ReadWritePort") ||
                            (str60 == "ÜbertragungsProtokoll"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor58));
                        }
                    }
                    break;

                case 59:
                    foreach (PropertyDescriptor descriptor59 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str61 = descriptor59.Name;
                        if ((str61 == "Channel_Alias_Name") || (str61 == "Fehlertoleranz") ||
                            (str61 == "RemoteName") || (str61 == "ReadWritePort") ||
                            (str61 == "ÜbertragungsProtokoll"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor59));
                        }
                    }
                    break;

                case 60:
                    foreach (PropertyDescriptor descriptor60 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str62 = descriptor60.Name;
                        if ((str62 == "Channel_Alias_Name") || (str62 == "Fehlertoleranz") ||
                            (str62 == "SchnittstellenNr") || (str62 == "Baudrate") || (str62 == "Datenformat") ||
                            (str62 == "StopBit") || (str62 == "Parität") || (str62 == "Signal") ||
                            (str62 == "Handshake"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor60));
                        }
                    }
                    break;

                case 61:
                    foreach (PropertyDescriptor descriptor61 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str63 = descriptor61.Name;
                        if ((str63 == "Channel_Alias_Name") || (str63 == "Fehlertoleranz") ||
                            (str63 == "SchnittstellenNr") || (str63 == "Baudrate") || (str63 == "Datenformat") ||
                            (str63 == "StopBit") || (str63 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor61));
                        }
                    }
                    break;

                case 62:
                    foreach (PropertyDescriptor descriptor62 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str64 = descriptor62.Name;
                        if ((str64 == "Channel_Alias_Name") || (str64 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor62));
                        }
                    }
                    break;

                case 63:
                    foreach (PropertyDescriptor descriptor63 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str65 = descriptor63.Name;
                        if ((str65 == "Channel_Alias_Name") || (str65 == "Fehlertoleranz") ||
                            (str65 == "RemoteName") || (str65 == "ReadWritePort") ||
                            (str65 == "ÜbertragungsProtokoll"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor63));
                        }
                    }
                    break;

                case 64:
                    foreach (PropertyDescriptor descriptor64 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str66 = descriptor64.Name;
                        if ((str66 == "Channel_Alias_Name") || (str66 == "Fehlertoleranz") ||
                            (str66 == "RemoteName") || (str66 == "TSAP"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor64));
                        }
                    }
                    break;

                case 65:
                    foreach (PropertyDescriptor descriptor65 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str67 = descriptor65.Name;
                        if ((str67 == "Channel_Alias_Name") || (str67 == "Fehlertoleranz") ||
                            (str67 == "StationsNr") || (str67 == "TimeOut") || (str67 == "SchnittstellenNr") ||
                            (str67 == "Baudrate") || (str67 == "Datenformat") || (str67 == "StopBit") ||
                            (str67 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor65));
                        }
                    }
                    break;

                case 66:
                    foreach (PropertyDescriptor descriptor66 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str68 = descriptor66.Name;
                        if ((str68 == "Channel_Alias_Name") || (str68 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor66));
                        }
                    }
                    break;

                case 67:
                    foreach (PropertyDescriptor descriptor67 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str69 = descriptor67.Name;
                        if ((str69 == "Channel_Alias_Name") || (str69 == "Fehlertoleranz") ||
                            (str69 == "SchnittstellenNr") || (str69 == "Baudrate") || (str69 == "Datenformat") ||
                            (str69 == "StopBit") || (str69 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor67));
                        }
                    }
                    break;

                case 68:
                    foreach (PropertyDescriptor descriptor68 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str70 = descriptor68.Name;
                        if ((str70 == "Channel_Alias_Name") || (str70 == "Fehlertoleranz") ||
                            (str70 == "SchnittstellenNr") || (str70 == "Baudrate") || (str70 == "Datenformat") ||
                            (str70 == "StopBit") || (str70 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor68));
                        }
                    }
                    break;

                case 69:
                    foreach (PropertyDescriptor descriptor69 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str71 = descriptor69.Name;
                        if ((str71 == "Channel_Alias_Name") || (str71 == "Fehlertoleranz") ||
                            (str71 == "RemoteName") || (str71 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor69));
                        }
                    }
                    break;

                case 70:
                    foreach (PropertyDescriptor descriptor70 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str72 = descriptor70.Name;
                        if ((str72 == "Channel_Alias_Name") || (str72 == "Fehlertoleranz") ||
                            (str72 == "SchnittstellenNr") || (str72 == "Baudrate") || (str72 == "MPIAdresse") ||
                            (str72 == "LastMPIAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor70));
                        }
                    }
                    break;

                case 71:
                    foreach (PropertyDescriptor descriptor71 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str73 = descriptor71.Name;
                        if ((str73 == "Channel_Alias_Name") || (str73 == "Fehlertoleranz") ||
                            (str73 == "SchnittstellenNr") || (str73 == "Baudrate") || (str73 == "PPIAdresse"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor71));
                        }
                    }
                    break;

                case 72:
                    foreach (PropertyDescriptor descriptor72 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str74 = descriptor72.Name;
                        if ((str74 == "Channel_Alias_Name") || (str74 == "Fehlertoleranz") ||
                            (str74 == "SchnittstellenNr") || (str74 == "Baudrate") || (str74 == "Datenformat") ||
                            (str74 == "StopBit") || (str74 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor72));
                        }
                    }
                    break;

                case 73:
                    foreach (PropertyDescriptor descriptor73 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str75 = descriptor73.Name;
                        if ((str75 == "Channel_Alias_Name") || (str75 == "Fehlertoleranz") ||
                            (str75 == "SchnittstellenNr"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor73));
                        }
                    }
                    break;

                case 74:
                    foreach (PropertyDescriptor descriptor74 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str76 = descriptor74.Name;
                        if ((str76 == "Channel_Alias_Name") || (str76 == "Fehlertoleranz") ||
                            (str76 == "SchnittstellenNr") || (str76 == "Baudrate") || (str76 == "Datenformat") ||
                            (str76 == "StopBit") || (str76 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor74));
                        }
                    }
                    break;

                case 75:
                    foreach (PropertyDescriptor descriptor75 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string str77 = descriptor75.Name;
                                if ((str77 == "Channel_Alias_Name") || (str77 == "Fehlertoleranz") ||
                                    (str77 == "SchnittstellenNr") || (str77 == "Baudrate") ||
                                    (str77 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor75));
                                }
                            }
                            else
                            {
                                string str78 = descriptor75.Name;
                                if ((str78 == "Channel_Alias_Name") || (str78 == "Fehlertoleranz") ||
                                    (str78 == "SaiaSBusÜbertragung") || (str78 == "RemoteName"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor75));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                case 76:
                    foreach (PropertyDescriptor descriptor76 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str79 = descriptor76.Name;
                        if ((str79 == "Channel_Alias_Name") || (str79 == "Fehlertoleranz") ||
                            (str79 == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor76));
                        }
                    }
                    break;

                case 77:
                    foreach (PropertyDescriptor descriptor77 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str80 = descriptor77.Name;
                        if ((str80 == "Channel_Alias_Name") || (str80 == "Fehlertoleranz") ||
                            (str80 == "RemoteName") || (str80 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor77));
                        }
                    }
                    break;

                case 78:
                    foreach (PropertyDescriptor descriptor78 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str81 = descriptor78.Name;
                        if ((str81 == "Channel_Alias_Name") || (str81 == "Fehlertoleranz") ||
                            (str81 == "RemoteName") || (str81 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor78));
                        }
                    }
                    break;

                case 79:
                    foreach (PropertyDescriptor descriptor79 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str82 = descriptor79.Name;
                        if ((str82 == "Channel_Alias_Name") || (str82 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor79));
                        }
                    }
                    break;

                case 80:
                    foreach (PropertyDescriptor descriptor80 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        // Unlike the SaiaSBusÜbertragung cases, this cast has no type check, so it
                        // throws InvalidCastException if _obj is not a Channel.
                        var kanalDRANETRAParameter = (Channel) _obj;
                        // When KNXAdressierung is 0, only the mode itself is listed. Any other
                        // value adds RemoteName and LokalIPAdresse. KNXAdressierung is kept in
                        // both branches so it can be switched back.
                        if (kanalDRANETRAParameter.KNXAdressierung == 0)
                        {
                            string str83 = descriptor80.Name;
                            if ((str83 == "Channel_Alias_Name") || (str83 == "Fehlertoleranz") ||
                                (str83 == "KNXAdressierung"))
                            {
                                collection.Add(new ChannelPropertyDescriptor(descriptor80));
                            }
                        }
                        else
                        {
                            string str84 = descriptor80.Name;
                            if ((str84 == "Channel_Alias_Name") || (str84 == "Fehlertoleranz") ||
                                (str84 == "RemoteName") || (str84 == "LokalIPAdresse") ||
                                (str84 == "KNXAdressierung"))
                            {
                                collection.Add(new ChannelPropertyDescriptor(descriptor80));
                            }
                        }
                        kanalDRANETRAParameter = null;
                    }
                    break;

                case 81:
                    foreach (PropertyDescriptor descriptor81 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str85 = descriptor81.Name;
                        if ((str85 == "Channel_Alias_Name") || (str85 == "Fehlertoleranz") ||
                            (str85 == "SchnittstellenNr") || (str85 == "Baudrate") || (str85 == "Datenformat") ||
                            (str85 == "StopBit") || (str85 == "Parität"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor81));
                        }
                    }
                    break;

                case 82:
                    foreach (PropertyDescriptor descriptor82 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str86 = descriptor82.Name;
                        if ((str86 == "Channel_Alias_Name") || (str86 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor82));
                        }
                    }
                    break;

                case 83:
                    foreach (PropertyDescriptor descriptor83 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str87 = descriptor83.Name;
                        if ((str87 == "Channel_Alias_Name") || (str87 == "Fehlertoleranz") ||
                            (str87 == "SchnittstellenNr") || (str87 == "Baudrate"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor83));
                        }
                    }
                    break;

                case 84:
                    foreach (PropertyDescriptor descriptor84 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            // In the non-zero transfer mode this driver also shows Port, next to
                            // RemoteName.
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string str88 = descriptor84.Name;
                                if ((str88 == "Channel_Alias_Name") || (str88 == "Fehlertoleranz") ||
                                    (str88 == "SchnittstellenNr") || (str88 == "Baudrate") ||
                                    (str88 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor84));
                                }
                            }
                            else
                            {
                                string str89 = descriptor84.Name;
                                if ((str89 == "Channel_Alias_Name") || (str89 == "Fehlertoleranz") ||
                                    (str89 == "RemoteName") || (str89 == "Port") ||
                                    (str89 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor84));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                case 85:
                    foreach (PropertyDescriptor descriptor85 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str90 = descriptor85.Name;
                        if ((str90 == "Channel_Alias_Name") || (str90 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor85));
                        }
                    }
                    break;

                case 86:
                    foreach (PropertyDescriptor descriptor86 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str91 = descriptor86.Name;
                        if ((str91 == "Channel_Alias_Name") || (str91 == "Fehlertoleranz") ||
                            (str91 == "RemoteName") || (str91 == "Community"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor86));
                        }
                    }
                    break;

                case 87:
                    foreach (PropertyDescriptor descriptor87 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str92 = descriptor87.Name;
                        if ((str92 == "Channel_Alias_Name") || (str92 == "Fehlertoleranz"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor87));
                        }
                    }
                    break;

                case 88:
                    foreach (PropertyDescriptor descriptor88 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str93 = descriptor88.Name;
                        if ((str93 == "Channel_Alias_Name") || (str93 == "Fehlertoleranz") ||
                            (str93 == "RemoteName") || (str93 == "ClientID") || (str93 == "UserName") ||
                            (str93 == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor88));
                        }
                    }
                    break;

                case 89:
                    foreach (PropertyDescriptor descriptor89 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str94 = descriptor89.Name;
                        if ((str94 == "Channel_Alias_Name") || (str94 == "Fehlertoleranz") ||
                            (str94 == "RemoteName") || (str94 == "OPC_ExtendedSettings"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor89));
                        }
                    }
                    break;

                case 90:
                    foreach (PropertyDescriptor descriptor90 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str95 = descriptor90.Name;
                        if ((str95 == "Channel_Alias_Name") || (str95 == "Fehlertoleranz") ||
                            (str95 == "RemoteName") || (str95 == "UserName") || (str95 == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor90));
                        }
                    }
                    break;

                case 91:
                    foreach (PropertyDescriptor descriptor91 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str96 = descriptor91.Name;
                        if ((str96 == "Channel_Alias_Name") || (str96 == "Fehlertoleranz") ||
                            (str96 == "RemoteName") || (str96 == "UserName") || (str96 == "Password") ||
                            (str96 == "SAPID"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor91));
                        }
                    }
                    break;

                case 92:
                    foreach (PropertyDescriptor descriptor92 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str97 = descriptor92.Name;
                        if ((str97 == "Channel_Alias_Name") || (str97 == "Fehlertoleranz") ||
                            (str97 == "RemoteName") || (str97 == "UserName") || (str97 == "Password") ||
                            (str97 == "SpecialParameter"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor92));
                        }
                    }
                    break;

                case 93:
                    foreach (PropertyDescriptor descriptor93 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str98 = descriptor93.Name;
                        if ((str98 == "Channel_Alias_Name") || (str98 == "Fehlertoleranz") ||
                            (str98 == "RemoteName") || (str98 == "Token") || (str98 == "ApiConsumer"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor93));
                        }
                    }
                    break;

                case 94:
                    foreach (PropertyDescriptor descriptor94 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str99 = descriptor94.Name;
                        if ((str99 == "Channel_Alias_Name") || (str99 == "Fehlertoleranz") ||
                            (str99 == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor94));
                        }
                    }
                    break;

                case 95:
                    foreach (PropertyDescriptor descriptor95 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            // The serial branch of this driver lists SchnittstellenNr without
                            // Baudrate.
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string str100 = descriptor95.Name;
                                if ((str100 == "Channel_Alias_Name") || (str100 == "Fehlertoleranz") ||
                                    (str100 == "SchnittstellenNr") || (str100 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor95));
                                }
                            }
                            else
                            {
                                string str101 = descriptor95.Name;
                                if ((str101 == "Channel_Alias_Name") || (str101 == "Fehlertoleranz") ||
                                    (str101 == "RemoteName") || (str101 == "Port") ||
                                    (str101 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor95));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                case 96:
                    foreach (PropertyDescriptor descriptor96 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str102 = descriptor96.Name;
                        if ((str102 == "Channel_Alias_Name") || (str102 == "Fehlertoleranz") ||
                            (str102 == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor96));
                        }
                    }
                    break;

                case 97:
                    foreach (PropertyDescriptor descriptor97 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str103 = descriptor97.Name;
                        if ((str103 == "Channel_Alias_Name") || (str103 == "Fehlertoleranz") ||
                            (str103 == "RemoteName") || (str103 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor97));
                        }
                    }
                    break;

                case 98:
                    foreach (PropertyDescriptor descriptor98 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str104 = descriptor98.Name;
                        if ((str104 == "Channel_Alias_Name") || (str104 == "Fehlertoleranz") ||
                            (str104 == "DDEServer") || (str104 == "DDETopic"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor98));
                        }
                    }
                    break;

                // dranetraNr 100, 101 and 111 fall into empty cases and show no properties of their
                // own.
                case 99:
                    break;

                case 100:
                    break;

                case 101:
                    foreach (PropertyDescriptor descriptor99 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str105 = descriptor99.Name;
                        if ((str105 == "Channel_Alias_Name") || (str105 == "Fehlertoleranz") ||
                            (str105 == "ReportName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor99));
                        }
                    }
                    break;

                case 102:
                    foreach (PropertyDescriptor descriptor100 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str106 = descriptor100.Name;
                        if ((str106 == "Channel_Alias_Name") || (str106 == "Fehlertoleranz") ||
                            (str106 == "RemoteName") || (str106 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor100));
                        }
                    }
                    break;

                case 103:
                    foreach (PropertyDescriptor descriptor101 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str107 = descriptor101.Name;
                        if ((str107 == "Channel_Alias_Name") || (str107 == "Fehlertoleranz") ||
                            (str107 == "RemoteName") || (str107 == "UserName") || (str107 == "Password") ||
                            (str107 == "SAPID"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor101));
                        }
                    }
                    break;

                case 104:
                    foreach (PropertyDescriptor descriptor102 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str108 = descriptor102.Name;
                        if ((str108 == "Channel_Alias_Name") || (str108 == "Fehlertoleranz") ||
                            (str108 == "RemoteName"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor102));
                        }
                    }
                    break;

                case 105:
                    foreach (PropertyDescriptor descriptor103 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str109 = descriptor103.Name;
                        if ((str109 == "Channel_Alias_Name") || (str109 == "Fehlertoleranz") ||
                            (str109 == "RemoteName") || (str109 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor103));
                        }
                    }
                    break;

                case 106:
                    foreach (PropertyDescriptor descriptor104 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str110 = descriptor104.Name;
                        if ((str110 == "Channel_Alias_Name") || (str110 == "Fehlertoleranz") ||
                            (str110 == "RemoteName") || (str110 == "Port"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor104));
                        }
                    }
                    break;

                case 107:
                    foreach (PropertyDescriptor descriptor105 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str111 = descriptor105.Name;
                        if ((str111 == "Channel_Alias_Name") || (str111 == "Fehlertoleranz") ||
                            (str111 == "Port") || (str111 == "UserName") || (str111 == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor105));
                        }
                    }
                    break;

                case 108:
                    foreach (PropertyDescriptor descriptor106 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string str112 = descriptor106.Name;
                                if ((str112 == "Channel_Alias_Name") || (str112 == "Fehlertoleranz") ||
                                    (str112 == "SchnittstellenNr") || (str112 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor106));
                                }
                            }
                            else
                            {
                                string str113 = descriptor106.Name;
                                if ((str113 == "Channel_Alias_Name") || (str113 == "Fehlertoleranz") ||
                                    (str113 == "RemoteName") || (str113 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor106));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                case 109:
                    foreach (PropertyDescriptor descriptor107 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str114 = descriptor107.Name;
                        if ((str114 == "Channel_Alias_Name") || (str114 == "Fehlertoleranz") ||
                            (str114 == "RemoteName") || (str114 == "Port") || (str114 == "UserName") ||
                            (str114 == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor107));
                        }

                    }
                    break;

                case 110:
                    break;

                case 111:
                    foreach (PropertyDescriptor descriptor108 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        if ((_obj != null) && (_obj is Channel))
                        {
                            var kanalDRANETRAParameter = _obj as Channel;
                            if (kanalDRANETRAParameter.SaiaSBusÜbertragung == 0)
                            {
                                string str115 = descriptor108.Name;
                                if ((str115 == "Channel_Alias_Name") || (str115 == "Fehlertoleranz") ||
                                    (str115 == "SchnittstellenNr") || (str115 == "Baudrate") ||
                                    (str115 == "Datenformat") || (str115 == "StopBit") ||
                                    (str115 == "Parität") || (str115 == "SaiaSBusÜbertragung"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor108));
                                }
                            }
                            else
                            {
                                string str116 = descriptor108.Name;
                                if ((str116 == "Channel_Alias_Name") || (str116 == "Fehlertoleranz") ||
                                    (str116 == "SaiaSBusÜbertragung") || (str116 == "RemoteName"))
                                {
                                    collection.Add(new ChannelPropertyDescriptor(descriptor108));
                                }
                            }
                            kanalDRANETRAParameter = null;
                        }
                    }
                    break;

                case 112:
                    foreach (PropertyDescriptor descriptor109 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str117 = descriptor109.Name;
                        if ((str117 == "Channel_Alias_Name") || (str117 == "Fehlertoleranz") ||
                            (str117 == "RemoteName") || (str117 == "UserName") || (str117 == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor109));
                        }
                    }
                    break;

                case 113:
                    foreach (PropertyDescriptor descriptor110 in TypeDescriptor.GetProperties(_obj, true))
                    {
                        string str118 = descriptor110.Name;
                        if ((str118 == "Channel_Alias_Name") || (str118 == "Fehlertoleranz") ||
                            (str118 == "RemoteName") || (str118 == "UserName") || (str118 == "Password"))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor110));
                        }
                    }
                    break;
            }

            // extended properties for 'Channel', only when the driver has a settings file
            if (_obj is Channel)
            {
                // The extended-settings entry is added for any driver number whose ChannelNames
                // entry names a settings file, including the drivers whose case above is empty.
                int channelNr = (_obj as Channel).dranetraNr;
                // The bounds test keeps the index inside ChannelNames; index 0 is never used. A
                // null or empty IniFileName means there is no settings file, so no entry is added.
                // For example, with a ChannelNames length of 115, dranetraNr 114 is checked and dranetraNr
                // 115 is skipped.
                if (channelNr > 0 && channelNr < GlobalFile.ChannelNames.Length && GlobalFile.ChannelNames[channelNr].IniFileName != null && !string.Equals(GlobalFile.ChannelNames[channelNr].IniFileName, string.Empty, StringComparison.Ordinal))
                {
                    foreach (PropertyDescriptor descriptor in TypeDescriptor.GetProperties(_obj, true))
                        if (string.Equals(descriptor.Name, "ExtendedSettings", StringComparison.Ordinal))
                        {
                            collection.Add(new ChannelPropertyDescriptor(descriptor));
                            // Stops after the first match, so ExtendedSettings is added at most
                            // once.
                            break;
                        }
                }
            }
            return collection;
        }


        /// <summary>
        /// Gives callers the wrapped channel, since the grid sees only this wrapper.
        /// </summary>
        public object Unwrap
        {
            get { return _obj; }
        }

        public AttributeCollection GetAttributes()
        {
            // An empty collection, so the grid shows no class-level attributes for the wrapper.
            return new AttributeCollection(null);
        }


        public string GetClassName()
        {
            // Returning null here, and in the members below, leaves the grid without a class name,
            // component name, converter, default event, default property or editor for the wrapper
            // itself.
            return null;
        }


        public string GetComponentName()
        {
            return null;
        }


        public TypeConverter GetConverter()
        {
            return null;
        }


        public EventDescriptor GetDefaultEvent()
        {
            return null;
        }


        public PropertyDescriptor GetDefaultProperty()
        {
            return null;
        }


        public object GetEditor(Type editorBaseType)
        {
            return null;
        }


        /// <summary>
        /// The wrapper exposes no events to the grid.
        /// </summary>
        public EventDescriptorCollection GetEvents()
        {
            return new EventDescriptorCollection(null);
        }


        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return new EventDescriptorCollection(null);
        }


        /// <summary>
        /// Always returns the same filtered collection. No new descriptors are built on each call.
        /// </summary>
        public PropertyDescriptorCollection GetProperties()
        {
            return _propsCollection;
        }


        /// <summary>
        /// The attribute filter the grid passes in is ignored, so every filtered property is shown
        /// whatever attributes are requested.
        /// </summary>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            return _propsCollection;
        }


        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            // Reports the wrapper, not _obj, as the owner, so the descriptors receive the wrapper
            // as their component. Code that needs the channel itself has to go through Unwrap.
            return this;
        }

    }
}
