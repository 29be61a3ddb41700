using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Data;
using System.IO.BACnet;

namespace BACnetRuntime
{
    public partial class claBACnetRuntime
    {
        #region IpAdressAndDeviceID Struct

        public struct IpAdressAndDeviceId
        {
            /// <summary>
            /// The Ip adress.
            /// </summary>
            public string IpAdress;
            /// <summary>
            /// The Device ID
            /// </summary>
            public uint DeviceID;
            /// <summary>
            /// If set to true scanning for properties will not apply All
            /// Objects and their properties will be read
            /// </summary>
            public bool IsSingleScan;
        }

        #endregion
        private static claBACnetRuntime instanzVar = null;
        private static BacnetClient lbcComm = null;
        private static bool bIsStarted = false;

        private int AsynchRequestId;
        private static Dictionary<string, uint> ldicBacAdresses = new Dictionary<string, uint>();
        private static Dictionary<uint, BacnetAddress> ldicDevices = new Dictionary<uint, BacnetAddress>();
        private static Queue<IpAdressAndDeviceId> lqScanDevices = new Queue<IpAdressAndDeviceId>();
        private static bool lbRunQueue = true;
        private static Dictionary<uint, IList<BacnetObjectId>> ldicAdressSpace = new Dictionary<uint, IList<BacnetObjectId>>();
        private static int liTimeOut = 1000;
        private static int liRetries = 3;
        private static bool lbWithScan = false;
        private static bool lbScanWithProperties = false;
        private static int liWaitTimeScanLoop = 100;
        private static bool lbDefaultPreferStructuredView = true;
        private static Thread thScanDevices = null;
        private static DataTable ldtDevices = null;
        private static DataTable ldtDevicesObjects = null;
        private static DataTable ldtDevicesObjectsProperty = null;
        private uint li_next_subscription_id = 0;
        private static bool lbDevicesObjectsPropertyHasChanged = false;
        #region SubscriptionData struct

        public struct SubscriptionData
        {
            /// <summary>
            /// The IP Adress.
            /// </summary>
            public string IpAdr;
            /// <summary>
            /// The Port
            /// </summary>
            public int Port;
            /// <summary>
            /// The Device ID
            /// </summary>
            public uint DeviceID;
            /// <summary>
            /// The object ID.
            /// </summary>
            public int ObjectID;
            /// <summary>
            /// The instance.
            /// </summary>
            public uint Instance;
            /// <summary>
            /// The value
            /// </summary>
            public string Value;
            /// <summary>
            /// The time of last update.
            /// </summary>
            public DateTime LastUpdate;
            /// <summary>
            /// The status
            /// </summary>
            public string Status;
            /// <summary>
            /// If set to true the subscription is active
            /// </summary>
            public bool is_active_subscription;
        }

        #endregion

        #region SubscripeData struct

        public struct SubscripeData
        {
            /// <summary>
            /// The Subscription Key, the combination of the devices ipAdress
            /// and the devices object
            /// </summary>
            public string SubKey;
            /// <summary>
            /// A collection of Bacnet Property Values
            /// </summary>
            public ICollection<BacnetPropertyValue> Value;
        }

        #endregion

        #region Delegate Implementations

        public delegate void DelegateCallbackHandler(SubscripeData srSubscriptionData);

        #endregion
        /// <summary>
        /// name of the subscription and the corresponding subscription ID.
        /// </summary>
        private Dictionary<string, uint> ldicSubscriptionName = new Dictionary<string, uint>();
        /// <summary>
        /// The subscription list. it contains information about the subscription like
        /// IP adress, port, device id, object id, instance, the actual value of the
        /// subscription and last update.
        /// </summary>
        private Dictionary<uint, SubscriptionData> ldicSubscriptionList = new Dictionary<uint, SubscriptionData>();

        /// <summary>
        /// Queue implementation to hold the subscripted values because subscription is 
        /// too fast for the runtime to handle all values at once
        /// </summary>
        private static Queue<SubscripeData> lqSubscripeData = new Queue<SubscripeData>();

        /// <summary>
        /// Thread processing the queued subscription data.
        /// </summary>
        private static Thread thUpdateData = null;
        /// <summary>
        /// Callback delegate registered by the caller.
        /// </summary>
        private DelegateCallbackHandler dDelegateCallbackHandler;

        private static bool bWithLog = false;

        #region Initialize Functions

        /// <summary>
        /// This is a static Function which create the instance
        /// of this Class
        /// </summary>
        /// <returns>a new class of this insatnce</returns>
        public static claBACnetRuntime getInstance()
        {
            // The check is not locked, so two threads calling at the same time can each build an
            // instance, and each build clears the static state.
            if (instanzVar == null)
            {
                instanzVar = new claBACnetRuntime();
            }
            return instanzVar;
        }

        /// <summary>
        /// Constructor for the Runtime
        /// Creates all datatables for later use in my application
        /// and starts the threads for
        /// scanning new devices and for the queue holding the new data
        /// sended from given devices for object subscriptions
        /// </summary>
        public claBACnetRuntime()
        {
            // The tables are static but are rebuilt for each new instance. Every instance also
            // starts its own two worker threads on the same static state.
            ldtDevices = new DataTable();
            ldtDevices.Columns.Add(new DataColumn("DeviceID", typeof(uint)));
            ldtDevices.Columns.Add(new DataColumn("DeviceDescription", typeof(string)));
            ldtDevices.Columns.Add(new DataColumn("Ip-Address", typeof(string)));
            ldtDevices.Columns.Add(new DataColumn("Port", typeof(Int32)));
            ldtDevices.PrimaryKey = new DataColumn[] { ldtDevices.Columns["DeviceID"] };

            ldtDevicesObjects = new DataTable();
            ldtDevicesObjects.Columns.Add(new DataColumn("DeviceID", typeof(uint)));
            ldtDevicesObjects.Columns.Add(new DataColumn("ObjectType", typeof(uint)));
            ldtDevicesObjects.Columns.Add(new DataColumn("ObjectTypeDescription", typeof(string)));
            ldtDevicesObjects.Columns.Add(new DataColumn("ObjectInstance", typeof(Int32)));
            ldtDevicesObjects.Columns.Add(new DataColumn("ObjectUserDescription", typeof(string)));
            ldtDevicesObjects.PrimaryKey = new DataColumn[] {
            ldtDevicesObjects.Columns["DeviceID"],
            ldtDevicesObjects.Columns["ObjectType"],
            ldtDevicesObjects.Columns["ObjectInstance"]
        };

            ldtDevicesObjectsProperty = new DataTable();
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("DeviceID", typeof(uint)));
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("ObjectType", typeof(uint)));
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("ObjectTypeDescription", typeof(string)));
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("ObjectInstance", typeof(Int32)));
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("PropertyID", typeof(Int32)));
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("PropertyName", typeof(string)));
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("PropertyValue", typeof(string)));
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("PropertyType", typeof(Int32)));
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("PropertyTypeName", typeof(string)));
            ldtDevicesObjectsProperty.Columns.Add(new DataColumn("PropertyEnumValue", typeof(string)));
            ldtDevicesObjectsProperty.PrimaryKey = new DataColumn[] {
            ldtDevicesObjectsProperty.Columns["DeviceID"],
            ldtDevicesObjectsProperty.Columns["ObjectType"],
            ldtDevicesObjectsProperty.Columns["ObjectInstance"],
            ldtDevicesObjectsProperty.Columns["PropertyID"]
        };

            // Clear Dictionaries we want to start identically every time we instantiate the BACnetRuntime
            ldicBacAdresses.Clear();
            ldicDevices.Clear();
            ldicAdressSpace.Clear();
            lqScanDevices.Clear();

            // Clear the SubscriptionArrays
            ldicSubscriptionName.Clear();
            ldicSubscriptionList.Clear();
            lqSubscripeData.Clear();

            // This is set to true before the threads start. Otherwise a loop that starts after a
            // previous StopClient would exit at once.
            lbRunQueue = true;

            // Start the Scanning Thread
            thScanDevices = new Thread(ScanDevices);
            thScanDevices.Start();

            // start the updating thread
            thUpdateData = new Thread(UpdateDevicesData);
            thUpdateData.Start();
        }

        /// <summary>
        /// This is the destructor of this class and
        /// kill the Threads if they are still running.
        /// </summary>
        ~claBACnetRuntime()
        {
            // Clear Dictionaries to free memory
            ldicBacAdresses.Clear();
            ldicDevices.Clear();
            ldicAdressSpace.Clear();
            lqScanDevices.Clear();

            // Cleanup the Subscription
            ldicSubscriptionName.Clear();
            ldicSubscriptionList.Clear();
            lqSubscripeData.Clear();

            //Stop the Threads
            thScanDevices.Abort();
            thUpdateData.Abort();
        }

        /// <summary>
        /// Sets the time out for the wait for an answer of a request
        /// This should be set before the start Client function
        /// </summary>
        /// <param name="NewTimeOut">an integer value for the timespan in milliseconds</param>
        public void SetTimeOut(int NewTimeOut)
        {
            liTimeOut = NewTimeOut;
        }

        /// <summary>
        /// Sets the delegate for the callback
        /// </summary>
        /// <param name="NewCallBackDelegate"></param>
        public void SetCallBack(DelegateCallbackHandler NewCallBackDelegate)
        {
            dDelegateCallbackHandler = NewCallBackDelegate;
        }

        /// <summary>
        /// Sets the tries for a given request after wich the request will be
        /// thrown away
        /// </summary>
        /// <param name="NewRetries">an integer value for the trys</param>
        public void SetRetries(int NewRetries)
        {
            liRetries = NewRetries;
        }

        /// <summary>
        /// Sets the with Scan functionality, where the Devices are scanned for
        /// there object and properties.
        /// </summary>
        /// <param name="WithScan">true if withscan shoud be used</param>
        public void SetWithDeviceScan(bool WithScan)
        {
            lbWithScan = WithScan;
        }

        /// <summary>
        /// Sets the with properties functionality, where the Object properties will
        /// be scanned but work only if the with scan funktionality is set.
        /// </summary>
        /// <param name="WithProperties">true if with properties shoud be used</param>
        public void SetWithProperties(bool WithProperties)
        {
            lbScanWithProperties = WithProperties;
        }

        /// <summary>
        /// returns wether the with properties functionality is set
        /// </summary>
        /// <returns>true if with properties is set</returns>
        public bool IsWithProperties()
        {
            return lbScanWithProperties;
        }

        /// <summary>
        /// Set the prefer structured view functionality on default
        /// </summary>
        /// <param name="DefaultPreferStructuredView">true if prefer structured view should be used</param>
        public void SetDefaultPreferStructuredView(bool DefaultPreferStructuredView)
        {
            // Unused!
            lbDefaultPreferStructuredView = DefaultPreferStructuredView;
        }

        #endregion
        #region BACnet Runtime Calls

        private void ScanDevices()
        {
            // lbRunQueue is static, and both StopClient and the constructor change it. A new
            // instance resets it to true, and StartClient sets it again.
            while (lbRunQueue)
            {
                // Count is read without the lock. A stale value only delays the work by one sleep
                // interval.
                if (lqScanDevices.Count > 0)
                {
                    try
                    {
                        HandleQueue();
                    }
                    catch (Exception)
                    {
                        // StopClient stops the client without waiting for a running scan: the scan's
                        // next read fails, and the scan ends with the client.
                    }
                }
                Thread.Sleep(liWaitTimeScanLoop);
            }
        }

        /// <summary>
        /// Works off the devices queued by I-Am or ScanDeviceProperties: reads each device's object
        /// list (the structured view first where preferred), keeps it in ldicAdressSpace and
        /// ldtDevicesObjects with the object names (the device's name also in ldtDevices), and, with
        /// properties or for a single scan, the object name, present value and status flags of each
        /// object in ldtDevicesObjectsProperty.
        /// </summary>
        private void HandleQueue()
        {
            while (lbcComm != null)
            {
                IpAdressAndDeviceId item;
                lock (lqScanDevices)
                {
                    if (lqScanDevices.Count == 0) return;
                    item = lqScanDevices.Dequeue();
                }
                BacnetAddress adr;
                lock (ldicDevices)
                {
                    if (!ldicDevices.TryGetValue(item.DeviceID, out adr)) adr = new BacnetAddress(BacnetAddressTypes.IP, item.IpAdress);
                }
                IList<BacnetValue> values = lbDefaultPreferStructuredView ? FetchStructuredObjects(lbcComm, adr, item.DeviceID) : null;
                if (values == null && !lbcComm.ReadPropertyRequest(adr, new BacnetObjectId(BacnetObjectTypes.OBJECT_DEVICE, item.DeviceID), BacnetPropertyIds.PROP_OBJECT_LIST, out values))
                {
                    continue;
                }
                List<BacnetObjectId> objects = SortBacnetObjects(values);
                lock (ldicAdressSpace)
                {
                    ldicAdressSpace[item.DeviceID] = objects;
                }
                foreach (BacnetObjectId obj in objects)
                {
                    string name = "";
                    if (lbcComm.ReadPropertyRequest(adr, obj, BacnetPropertyIds.PROP_OBJECT_NAME, out values)) name = ConvertToText(values);
                    if (obj.type == BacnetObjectTypes.OBJECT_DEVICE)
                    {
                        lock (ldtDevices)
                        {
                            DataRow device = ldtDevices.Rows.Find(obj.instance);
                            if (device != null) device["DeviceDescription"] = name;
                        }
                    }
                    lock (ldtDevicesObjects)
                    {
                        ldtDevicesObjects.LoadDataRow(new object[] { item.DeviceID, (uint)obj.type, GetNiceName(obj.type.ToString()), (int)obj.instance, name }, true);
                    }
                    if (!lbScanWithProperties && !item.IsSingleScan) continue;
                    foreach (BacnetPropertyIds prop in new[] { BacnetPropertyIds.PROP_OBJECT_NAME, BacnetPropertyIds.PROP_PRESENT_VALUE, BacnetPropertyIds.PROP_STATUS_FLAGS })
                    {
                        if (!lbcComm.ReadPropertyRequest(adr, obj, prop, out values) || values.Count == 0) continue;
                        BacnetApplicationTags tag = values[0].Tag;
                        string enumText = tag == BacnetApplicationTags.BACNET_APPLICATION_TAG_ENUMERATED ? GetEnumerationsValueString((int)prop, Convert.ToInt32(values[0].Value)) : "";
                        lock (ldtDevicesObjectsProperty)
                        {
                            ldtDevicesObjectsProperty.LoadDataRow(new object[] { item.DeviceID, (uint)obj.type, GetNiceName(obj.type.ToString()), (int)obj.instance, (int)prop, GetNiceName(prop.ToString()), ConvertToText(values), (int)tag, GetNiceName(tag.ToString()), enumText }, true);
                        }
                        lbDevicesObjectsPropertyHasChanged = true;
                    }
                }
            }
        }

        /// <summary>
        /// Returns null for a failed read, an empty list, or any exception. Retries are lowered to
        /// 1 for this probe and then restored in finally, even when the read throws.
        /// </summary>
        private IList<BacnetValue> FetchStructuredObjects(BacnetClient comm, BacnetAddress adr, uint device_id)
        {
            IList<BacnetValue> values;
            int oldTries = comm.Retries;
            try
            {
                comm.Retries = 1;

                if (!comm.ReadPropertyRequest(adr, new BacnetObjectId(BacnetObjectTypes.OBJECT_DEVICE, device_id), BacnetPropertyIds.PROP_STRUCTURED_OBJECT_LIST, out values))
                {
                    return null;
                }
                return values == null || values.Count == 0 ? null : values;
            }
            catch (Exception)
            {
                return null;
            }
            finally
            {
                comm.Retries = oldTries;
            }
        }

        /// <summary>
        /// Each value must hold a BacnetObjectId, or the cast throws. The objects are sorted by
        /// BacnetObjectId's own ordering.
        /// </summary>
        private List<BacnetObjectId> SortBacnetObjects(IList<BacnetValue> RawList)
        {
            List<BacnetObjectId> SortedBOList = new List<BacnetObjectId>();
            foreach (BacnetValue val in RawList)
            {
                SortedBOList.Add((BacnetObjectId)val.Value);
            }
            SortedBOList.Sort();
            return SortedBOList;
        }
        public string GetNiceName(string name)
        {
            if (name == null)
                return "";
            // Each Substring length equals the length of the prefix it removes. For example,
            // "UNITS_DEGREES_CELSIUS" becomes "DEGREES_CELSIUS" and then "Degrees Celsius".
            if (name.StartsWith("EVENT_STATE_"))
                name = name.Substring(12);
            else if (name.StartsWith("POLARITY_"))
                name = name.Substring(9);
            else if (name.StartsWith("RELIABILITY_"))
                name = name.Substring(12);
            else if (name.StartsWith("SEGMENTATION_"))
                name = name.Substring(13);
            else if (name.StartsWith("STATUS_"))
                name = name.Substring(7);
            else if (name.StartsWith("NOTIFY_"))
                name = name.Substring(7);
            else if (name.StartsWith("UNITS_"))
                name = name.Substring(6);
            else if (name.StartsWith("BACNET_APPLICATION_TAG_"))
                name = name.Substring(23);
            else if (name.StartsWith("PROP_"))
                name = name.Substring(5);
            else if (name.StartsWith("OBJECT_"))
                name = name.Substring(7);
            name = name.Replace('_', ' ');
            // The name is lowercased first, because ToTitleCase leaves words that are all upper
            // case unchanged.
            name = Thread.CurrentThread.CurrentCulture.TextInfo.ToTitleCase(name.ToLower());
            return name;
        }

        /// <summary>
        /// In opposite of the default transport, this call will also work if there are more than 1 datalink which listen on the same port.
        /// But the driver cannot guarantee if there is any other program listening on it to.
        /// 
        /// If the transport is port-exclusive and another program is listening, it will throw an exception.
        /// 
        /// If the transport is multi-instance and another program is listening, incoming messages may fall into either one of those applications.
        /// All instances will be able to send and receive messages.
        /// </summary>
        /// <param name="localIPEndpoint">
        /// When the BACnetClient has multiple network adapters, the stack must be bound to specific endpoint.
        /// If not specified the BACnetClient will be bound to the default adapter.
        /// If specified the BACnetClient will be bound to the specified endpoint.
        /// </param>
        /// <param name="usePortExclusive">
        /// When true Bacnet protocol is bound to port number 47808 in exclusive mode.
        /// When false multiple BACnet applications can bound to the port 47808.
        /// </param>
        /// <returns>True if the BACnetClient is started succesfuly un false if not.</returns>
        public bool StartClient(string localIPEndpoint = "", bool usePortExclusive = false)
        {
            bool bRet = true;

            try
            {
                // In exclusive mode, if binding fails the code falls back to a shared binding on
                // the same port, so exclusive binding is only tried once. 47808 is the standard
                // BACnet/IP UDP port.
                if (usePortExclusive)
                {
                    try
                    {
                        // The timeout and retry count are read at the time the client is built.
                        // SetTimeOut and SetRetries only take effect on the next StartClient.
                        lbcComm = new BacnetClient(new BacnetIpUdpProtocolTransport(47808, true, false, 1472, localIPEndpoint), liTimeOut, liRetries);
                        lbcComm.Start();
                    }
                    catch
                    {
                        lbcComm = new BacnetClient(new BacnetIpUdpProtocolTransport(47808, false, false, 1472, localIPEndpoint), liTimeOut, liRetries);
                        lbcComm.Start();
                    }
                }
                else
                {
                    lbcComm = new BacnetClient(new BacnetIpUdpProtocolTransport(47808, false, false, 1472, localIPEndpoint), liTimeOut, liRetries);
                    lbcComm.Start();
                }

                //register for ChangeOfValue here!
                lbcComm.OnCOVNotification += OnCOVNotification;
                lbcComm.OnIam += new BacnetClient.IamHandler(handler_OnIam);
                // WhoIs is only sent here when scanning is enabled. SendWhoIs can trigger it
                // later.
                if (lbWithScan)
                {
                    //send broadcast to establish all devices in our network
                    lbcComm.WhoIs();
                }
                lbRunQueue = true;
                bIsStarted = true;
            }
            catch (Exception)
            {
                bRet = false;
                bIsStarted = false;
            }

            return bRet;
        }

        /// <summary>
        /// This runs for every I-Am, including repeated ones. Each dictionary entry is added only
        /// once, so the first address seen for a device id is the one kept.
        /// </summary>
        static void handler_OnIam(BacnetClient sender, BacnetAddress adr, uint device_id, uint max_apdu, BacnetSegmentations segmentation, ushort vendor_id)
        {
            lock (ldicBacAdresses)
            {
                if (!ldicBacAdresses.ContainsKey(adr.ToString()))
                {
                    ldicBacAdresses.Add(adr.ToString(), device_id);
                }
            }
            lock (ldicDevices)
            {
                if (!ldicDevices.ContainsKey(device_id))
                {
                    ldicDevices.Add(device_id, adr);
                    DataRow newRow = ldtDevices.NewRow();
                    newRow["DeviceID"] = device_id;
                    newRow["DeviceDescription"] = "";
                    // The address text is assumed to be "ip:port". The row is added under the
                    // ldicDevices lock and the table's own lock (the one its readers take), and the
                    // DataTable primary key on DeviceID rejects a second row for the same id.
                    int ipEnd = adr.ToString().IndexOf(":");
                    newRow["Ip-Address"] = adr.ToString().Substring(0, ipEnd);
                    newRow["Port"] = Convert.ToInt32(adr.ToString().Substring(ipEnd + 1));
                    lock (ldtDevices) ldtDevices.Rows.Add(newRow);
                }
            }
            // Enqueueing depends on the scan flag at the time the I-Am arrives, not at the time
            // the client started.
            if (lbWithScan)
            {
                //put in threadsave queue
                IpAdressAndDeviceId laddevid;
                laddevid.IpAdress = adr.ToString();
                laddevid.DeviceID = device_id;
                laddevid.IsSingleScan = false;
                lock (lqScanDevices)
                {
                    lqScanDevices.Enqueue(laddevid);
                }
            }

        }
        /// <summary>
        /// ScanDeviceProperties is used when only one device should be scanned so if there is 
        /// an emmergency in a given device like an alarm the start client function should be 
        /// used without properties and intervall to get a fast answer and than rescan the Device
        /// from wich the alarm is given.
        /// </summary>
        /// <param name="strucIDs">needs to be a struct of IpAdressAndDeviceId 
        /// which is housed in a container for the given device wich is requested in the 
        /// address field and the device ID of the device for the DeviceID field to scan 
        /// the given device for subobjects and so forth</param>
        public void ScanDeviceProperties(IpAdressAndDeviceId strucIDs)
        {
            lock (lqScanDevices)
            {
                lqScanDevices.Enqueue(strucIDs);// put the given device info in the queue so the scan is triggerd
            }
        }

        /// <summary>
        /// Stopps the BACnet Client for kommunication over the Network.
        /// </summary>
        /// <returns>True if the communication could be stopped and false if not.</returns>
        public bool StopClient()
        {
            bool bRet = true;

            try
            {
                lbRunQueue = false;
                lbcComm.Stop();
                lbcComm = null;
                bIsStarted = false;
            }
            catch (Exception)
            {
                bRet = false;
                bIsStarted = false;
            }

            return bRet;
        }

        /// <summary>
        /// Is used to read properties via the given deviceID when nothing else helps.
        /// </summary>
        /// <param name="DeviceID">The device id of a BACnet device.</param>
        /// <param name="object_id">The object instance id of the BACnet objec.</param>
        /// <param name="property_id">The instance id of the BACnet property.</param>
        /// <param name="InOutBuffer">A copy of the buffer with the request result.</param>
        /// <returns>True if communication channel is found and false if not.</returns>
        public bool RawEncodedDecodedPropertyConfirmedRequest(uint DeviceID, BacnetObjectId object_id, BacnetPropertyIds property_id, BacnetConfirmedServices service_id, ref byte[] InOutBuffer)
        {
            BacnetAddress adr = null;

            lock (ldicDevices)
            {
                if (ldicDevices.ContainsKey(DeviceID))
                {
                    adr = ldicDevices[DeviceID];
                    // The request runs while holding the ldicDevices lock, so I-Am handling waits
                    // until the device answers or times out.
                    if (lbcComm.RawEncodedDecodedPropertyConfirmedRequest(adr, object_id, property_id, service_id, ref InOutBuffer))
                    {
                        return true;
                    }
                }
            }

            // Nothing found 
            InOutBuffer = null;
            return false;
        }

        /// <summary>
        /// Returns the latest value and status to the caller
        /// for the given device.
        /// </summary>
        /// <param name="DeviceID"></param>
        /// <param name="BacnetObject"></param>
        /// <param name="PropertyID"></param>
        /// <returns></returns>
        public BacnetValue ReadValue(uint DeviceID, BacnetObjectId BacnetObject, BacnetPropertyIds PropertyID)
        {
            BacnetValue resultValue = new BacnetValue(null);
            BacnetAddress adr = null;
            lock (ldicDevices)
            {
                if (ldicDevices.ContainsKey(DeviceID))
                {
                    adr = ldicDevices[DeviceID];
                }
            }
            // Unknown devices and non-IP addresses return a BacnetValue holding null, not an
            // exception.
            if (adr == null) return resultValue;
            if (adr.type == BacnetAddressTypes.IP)
            {
                IList<BacnetValue> values;
                if (lbcComm.ReadPropertyRequest(adr, BacnetObject, PropertyID, out values))
                {
                    if (values != null && values.Count > 0)
                    {
                        resultValue = values[0];
                    }
                }
            }
            return resultValue;
        }


        /// <summary>
        /// Reads a BACnet value of a given device
        /// </summary>
        /// <param name="IpAdress">The Ip Adress of the desired device.</param>
        /// <param name="BacnetObject">The BACnet Object.</param>
        /// <param name="PropertyID">The BACnet Property ID.</param>
        /// <returns>The value of the given property and device.</returns>
        public BacnetValue ReadValue(string IpAdress, BacnetObjectId BacnetObject, BacnetPropertyIds PropertyID)
        {
            BacnetValue resultValue = new BacnetValue(null);
            BacnetAddress adr = new BacnetAddress(BacnetAddressTypes.IP, IpAdress);

            IList<BacnetValue> values;
            if (lbcComm.ReadPropertyRequest(adr, BacnetObject, PropertyID, out values))
            {
                // This overload indexes values[0] without checking, so a successful read with an
                // empty list throws.
                resultValue = values[0];
            }
            return resultValue;
        }

        /// <summary>
        /// Reads the given value of the device and object from the synchronosed Tables
        /// </summary>
        /// <param name="DeviceDescription">Device description from the DeviceTable</param>
        /// <param name="ObjectName">Object Description from the Object Table</param>
        /// <param name="PropertyID">The Bacnet Property ID</param>
        /// <returns></returns>
        public BacnetValue ReadValue(string DeviceDescription, string ObjectName, BacnetPropertyIds PropertyID)
        {
            BacnetValue resultValue = new BacnetValue(null);
            BacnetAddress adr = null;

            // Get the device
            DataRow[] result = ldtDevices.Select("DeviceDescription='" + (DeviceDescription ?? "").Replace("'", "''") + "'");
            if (result.Length != 1)
            {
                return resultValue;
            }
            DataRow[] resulOBI = ldtDevicesObjects.Select("DeviceID=" + result[0]["DeviceID"].ToString() + " AND ObjectUserDescription='" + (ObjectName ?? "").Replace("'", "''") + "'");
            if (resulOBI.Length != 1)
            {
                return resultValue;
            }
            if (ldicDevices.ContainsKey(Convert.ToUInt32(result[0]["DeviceID"].ToString())))
            {
                adr = ldicDevices[Convert.ToUInt32(result[0]["DeviceID"].ToString())];
            }
            else
            {
                return resultValue;
            }
            BacnetObjectId BacnetObject = new BacnetObjectId();
            // Enum.Parse accepts the numeric text stored in ObjectType, because Parse maps digits
            // to the enum value.
            BacnetObject.type = (BacnetObjectTypes)Enum.Parse(typeof(BacnetObjectTypes), resulOBI[0]["ObjectType"].ToString());
            BacnetObject.instance = UInt32.Parse(resulOBI[0]["ObjectInstance"].ToString());
            IList<BacnetValue> values;
            if (lbcComm.ReadPropertyRequest(adr, BacnetObject, PropertyID, out values))
            {
                resultValue = values[0];
            }
            return resultValue;
        }

        /// <summary>
        /// Reads a value with the given objects instance and property and returns it in an array.
        /// </summary>
        /// <param name="IPAdress"></param>
        /// <param name="DeviceID"></param>
        /// <param name="BacnetObject"></param>
        /// <param name="PropertyID"></param>
        /// <returns></returns>
        public BacnetValue ReadValue(string IPAdress, string Port, uint DeviceID, BacnetObjectId BacnetObject, BacnetPropertyIds PropertyID)
        {
            BacnetValue resultValue = new BacnetValue(null);
            BacnetAddress adr = null;

            if (IPAdress.Trim().Length == 0 || Port.Trim().Length == 0)
            {
                return resultValue;
            }
            // The address is passed as "ip:port". The null check below never fires, because a
            // constructor result is never null.
            adr = new BacnetAddress(BacnetAddressTypes.IP, IPAdress.Trim() + ":" + Port.Trim());

            if (adr == null)
            {
                return resultValue;
            }

            IList<BacnetValue> values;
            if (lbcComm.ReadPropertyRequest(adr, BacnetObject, PropertyID, out values))
            {
                resultValue = values[0];
            }

            return resultValue;
        }

        /// <summary>
        /// Writes to the selected datapoint of the runtime.
        /// </summary>
        /// <param name="IpAdress"></param>
        /// <param name="DeviceID"></param>
        /// <param name="BacnetObject"></param>
        /// <param name="PropertyID"></param>
        /// <param name="NewValue"></param>
        /// <param name="BacnetWritePriority"></param>
        /// <returns></returns>
        public bool WriteValue(string IpAdress, uint DeviceID, BacnetObjectId BacnetObject, BacnetPropertyIds PropertyID, string NewValue, uint BacnetWritePriority)
        {
            bool result = true;
            BacnetAddress adr = null;

            adr = new BacnetAddress(BacnetAddressTypes.IP, IpAdress);

            try
            {
                BacnetValue[] Values = new BacnetValue[1];
                DataRow[] rows;
                BacnetApplicationTags ltag = BacnetApplicationTags.BACNET_APPLICATION_TAG_NULL;

                lock (ldtDevicesObjectsProperty)
                {
                    rows = ldtDevicesObjectsProperty.Select("DeviceID=" + DeviceID.ToString() + " AND ObjectType=" + ((int)BacnetObject.type).ToString() + " AND ObjectInstance=" + BacnetObject.instance.ToString() + " AND PropertyID=" + ((int)PropertyID).ToString());
                }

                // The type recorded by the scan is used when it is known. Otherwise the current
                // value is read from the device and its tag is reused.
                if (rows.Length != 0)
                {
                    ltag = (BacnetApplicationTags)rows[0]["PropertyType"];
                }

                if (ltag != BacnetApplicationTags.BACNET_APPLICATION_TAG_NULL)
                {
                    Values[0] = DeserializeValue(NewValue, ltag);
                }
                else
                {
                    // This read goes through ldicDevices by DeviceID, not through the address
                    // given in IpAdress.
                    BacnetValue tempData = ReadValue(DeviceID, BacnetObject, PropertyID);
                    Values[0] = DeserializeValue(NewValue, tempData.Tag);
                }

                // The priority is set on the shared client just before the write, so concurrent
                // writes can pick up each other's priority.
                lbcComm.WritePriority = BacnetWritePriority;

                if (!lbcComm.WritePropertyRequest(adr, BacnetObject, PropertyID, Values))
                {
                    result = false;
                }
            }
            catch (Exception)
            {
                result = false;
            }

            return result;
        }

        /// <summary>
        /// Writes a value to the selected datapoint in the runtime.
        /// </summary>
        /// <param name="DeviceID"></param>
        /// <param name="BacnetObject"></param>
        /// <param name="PropertyID"></param>
        /// <param name="NewValue"></param>
        /// <returns></returns>
        public bool WriteValue(uint DeviceID, BacnetObjectId BacnetObject, BacnetPropertyIds PropertyID, string NewValue, uint BacnetWritePriority)
        {
            bool result = true;
            BacnetAddress adr = null;

            lock (ldicDevices)
            {
                if (ldicDevices.ContainsKey(DeviceID))
                {
                    adr = ldicDevices[DeviceID];
                }
            }
            // An unknown device returns true here, unlike WriteBACValue, which returns false.
            if (adr == null) return result;
            try
            {
                BacnetValue[] Values = new BacnetValue[1];
                DataRow[] rows;
                BacnetApplicationTags ltag = BacnetApplicationTags.BACNET_APPLICATION_TAG_NULL;

                lock (ldtDevicesObjectsProperty)
                {
                    rows = ldtDevicesObjectsProperty.Select("DeviceID=" + DeviceID.ToString() + " AND ObjectType=" + ((int)BacnetObject.type).ToString() + " AND ObjectInstance=" + BacnetObject.instance.ToString() + " AND PropertyID=" + ((int)PropertyID).ToString());
                }

                if (rows.Length != 0)
                {
                    ltag = (BacnetApplicationTags)rows[0]["PropertyType"];
                }

                if (ltag != BacnetApplicationTags.BACNET_APPLICATION_TAG_NULL)
                {
                    Values[0] = DeserializeValue(NewValue, ltag);
                }
                else
                {
                    BacnetValue tempData = ReadValue(DeviceID, BacnetObject, PropertyID);
                    Values[0] = DeserializeValue(NewValue, tempData.Tag);
                }

                lbcComm.WritePriority = BacnetWritePriority;

                if (!lbcComm.WritePropertyRequest(adr, BacnetObject, PropertyID, Values))
                {
                    result = false;
                }
            }
            catch (Exception)
            {
                result = false;
            }

            return result;
        }

        /// <summary>
        /// Writes a value to the selected datapoint in the runtime
        /// </summary>
        /// <param name="DeviceID">The BACnet Device ID.</param>
        /// <param name="BacnetObject">The BACnet Object.</param>
        /// <param name="PropertyID">The BACnet Property ID.</param>
        /// <param name="NewValue">The new value for the Object.</param>
        /// <returns>True if successfull and false if not.</returns>
        public bool WriteBACValue(uint DeviceID, BacnetObjectId BacnetObject, BacnetPropertyIds PropertyID, BacnetValue[] NewValue, uint BacnetWritePriority)
        {
            bool result = true;
            BacnetAddress adr = null;

            lock (ldicDevices)
            {
                if (ldicDevices.ContainsKey(DeviceID))
                {
                    adr = ldicDevices[DeviceID];
                }
            }
            if (adr == null) return false;
            try
            {
                BacnetValue[] Values = NewValue;

                lbcComm.WritePriority = BacnetWritePriority;

                if (!lbcComm.WritePropertyRequest(adr, BacnetObject, PropertyID, Values))
                {
                    result = false;
                }
            }
            catch (Exception)
            {
                result = false;
            }
            return result;
        }
        /// <summary>
        /// Underlying function to convert given casting in strings to casting of bacnet type to write it to
        /// a given device successfull
        /// </summary>
        /// <param name="value">string buffer for castings</param>
        /// <param name="type">the casting needed for bacnet type</param>
        /// <returns>converted string value to the according type</returns>
        private BacnetValue DeserializeValue(string value, BacnetApplicationTags type)
        {
            switch (type)
            {
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_NULL:
                    // A NULL tag with text that is not empty falls back to BacnetValue(string),
                    // which chooses its own tag from the value's type.
                    if (value == "")
                    {
                        return new BacnetValue(type, null);
                    }
                    else
                    {
                        return new BacnetValue(value);
                    }
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_BOOLEAN:
                    int tmpInt;
                    // Integers are accepted for booleans, and any value other than zero means
                    // true. Otherwise bool.Parse expects "True" or "False".
                    if (int.TryParse(value, out tmpInt))
                        return new BacnetValue(type, tmpInt != 0);
                    else
                        return new BacnetValue(type, bool.Parse(value));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_UNSIGNED_INT:
                    return new BacnetValue(type, UInt32.Parse(value));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_SIGNED_INT:
                    return new BacnetValue(type, Int32.Parse(value));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_REAL:
                    // The invariant culture is used so that '.' is always the decimal separator,
                    // whatever the culture of the thread.
                    return new BacnetValue(type, Single.Parse(value, System.Globalization.CultureInfo.InvariantCulture));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_DOUBLE:
                    return new BacnetValue(type, Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_OCTET_STRING:
                    // Base64 text is decoded to bytes. Any other text is passed on as a string.
                    try
                    {
                        return new BacnetValue(type, Convert.FromBase64String(value));
                    }
                    catch
                    {
                        return new BacnetValue(type, value);
                    }
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_CONTEXT_SPECIFIC_DECODED:
                    try
                    {
                        return new BacnetValue(type, Convert.FromBase64String(value));
                    }
                    catch
                    {
                        return new BacnetValue(type, value);
                    }
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_CHARACTER_STRING:
                    return new BacnetValue(type, value);
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_BIT_STRING:
                    return new BacnetValue(type, BacnetBitString.Parse(value));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_ENUMERATED:
                    return new BacnetValue(type, UInt32.Parse(value));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_DATE:
                    // The date and time are parsed with the culture of the current thread.
                    return new BacnetValue(type, DateTime.Parse(value));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_TIME:
                    return new BacnetValue(type, DateTime.Parse(value));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_OBJECT_ID:
                    return new BacnetValue(type, BacnetObjectId.Parse(value));
                case BacnetApplicationTags.BACNET_APPLICATION_TAG_READ_ACCESS_SPECIFICATION:
                    return new BacnetValue(type, BacnetReadAccessSpecification.Parse(value));
                default:
                    return new BacnetValue(type, null);
            }
        }

        #endregion

        /// <summary>
        /// Returns the dictionary with the property names.
        /// </summary>
        /// <returns>The properties of the dictionary wich contains the
        /// BACnet properties.</returns>
        public Dictionary<int, string> GetPropertyDictionary()
        {
            Dictionary<int, string> ldictProperties = new Dictionary<int, string>();

            // Only ids that have an enum name are kept. An undefined value's ToString() equals its
            // number, so the comparison filters those out.
            for (int i = 0; i <= 434; i++)
            {
                BacnetPropertyIds lbpiProperty = (BacnetPropertyIds)i;
                if (i.ToString() != lbpiProperty.ToString())
                {
                    ldictProperties.Add(i, lbpiProperty.ToString());
                }
            }

            // 4194303 is added on its own because it falls outside the 0 to 434 loop.
            ldictProperties.Add(4194303, "MAX_BACNET_PROPERTY_ID");

            return ldictProperties;
        }

        /// <summary>
        /// Returns a DataTable with all devices.
        /// </summary>
        /// <returns>A DataTable with the columns
        /// DeviceID and IP.</returns>
        public DataTable GetDevices()
        {
            DataTable ldtRet = new DataTable();

            ldtRet.Columns.Add(new DataColumn("DeviceID", typeof(uint)));
            ldtRet.Columns.Add(new DataColumn("IP", typeof(string)));
            DataRow ldrRow;
            lock (ldicDevices)
            {
                foreach (uint ui in ldicDevices.Keys)
                {
                    ldrRow = ldtRet.NewRow();
                    ldrRow["DeviceID"] = ui;
                    ldrRow["IP"] = ldicDevices[ui].ToString();

                    lock (ldtRet)
                    {
                        ldtRet.Rows.Add(ldrRow);
                    }
                }
            }

            return ldtRet;
        }

        /// <summary>
        /// Returns the Device Dictionary
        /// </summary>
        /// <returns></returns>
        public Dictionary<uint, BacnetAddress> GetDicDevices()
        {
            // The live dictionary is returned. Callers that iterate it must lock on it, as the
            // internal code does.
            return ldicDevices;
        }

        public DataTable GetDeviceNames()
        {
            lock (ldtDevices)
            {
                // A copy is returned, so callers cannot change the table or race with the threads
                // that update it.
                return ldtDevices.Copy();
            }
        }

        /// <summary>
        /// returns a copy of the device objects table
        /// </summary>
        /// <returns>A copy of the device object table.</returns>
        public DataTable GetDevicesObjectNames()
        {
            lock (ldtDevicesObjects)
            {
                return ldtDevicesObjects.Copy();
            }
        }

        public DataTable GetDevicesObjectPropertyValues()
        {
            lock (ldtDevicesObjectsProperty)
            {
                return ldtDevicesObjectsProperty.Copy();
            }
        }

        /// <summary>
        /// This function retruns wether there are changes
        /// until the last read from the last read out with
        /// the SetPropertyHasChangeToFalse Function.
        /// </summary>
        /// <returns></returns>
        public bool DevicesObjectsPropertyHasChanged()
        {
            // The flag is set by the update thread whenever a matching property row changes. It
            // stays set until the caller clears it.
            return lbDevicesObjectsPropertyHasChanged;
        }

        /// <summary>
        /// This function has to be called from the user to
        /// reset the flag.
        /// </summary>
        public void SetDevicesObjectsPropertyHasChangedToFalse()
        {
            lbDevicesObjectsPropertyHasChanged = false;
        }

        /// <summary>
        /// Summary: Gets the enumerations property value string.
        /// </summary>
        /// <param name="PropertyID">Parameter: The property ID.</param>
        /// <param name="Value">Parameter: The value.</param>
        /// <returns>Return: The property value strings in a string.</returns>
        private string GetEnumerationsValueString(int PropertyID, int Value)
        {
            string lsResult = "";
            if (PropertyID == 35)
            {
                lsResult = ((BacnetEventNotificationData.BacnetEventEnable)Value).ToString();
            }
            else if (PropertyID == 36)
            {
                lsResult = ((BacnetEventNotificationData.BacnetEventStates)Value).ToString();
            }
            else if (PropertyID == 37)
            {
                lsResult = ((BacnetEventNotificationData.BacnetEventTypes)Value).ToString();
            }
            else if (PropertyID == 41)
            {
                lsResult = ((BacnetFileAccessMethod)Value).ToString();
            }
            else if (PropertyID == 52)
            {
                lsResult = ((BacnetEventNotificationData.BacnetLimitEnable)Value).ToString();
            }
            else if (PropertyID == 62)
            {
                // The values for MaxApdu, Polarity and MaxSegments are first cast to byte, so only
                // the low 8 bits are kept.
                lsResult = ((BacnetMaxAdpu)(byte)Value).ToString();
            }
            else if (PropertyID == 72)
            {
                lsResult = ((BacnetEventNotificationData.BacnetNotifyTypes)Value).ToString();
            }
            else if (PropertyID == 79)
            {
                lsResult = ((BacnetObjectTypes)Value).ToString();
            }
            else if (PropertyID == 84)
            {
                lsResult = ((BacnetPolarity)(byte)Value).ToString();
            }
            else if (PropertyID == 90)
            {
                lsResult = ((BacnetProgramChange)Value).ToString();
            }
            else if (PropertyID == 92)
            {
                lsResult = ((BacnetProgramState)Value).ToString();
            }
            else if (PropertyID == 97)
            {
                lsResult = ((BacnetServicesSupported)Value).ToString();
            }
            else if (PropertyID == 100)
            {
                lsResult = ((BacnetReasonForHalt)Value).ToString();
            }
            else if (PropertyID == 103)
            {
                lsResult = ((BacnetReliability)(uint)Value).ToString();
            }
            else if (PropertyID == 107)
            {
                lsResult = ((BacnetSegmentations)Value).ToString();
            }
            else if (PropertyID == 111)
            {
                lsResult = ((BacnetStatusFlags)Value).ToString();
            }
            else if (PropertyID == 117)
            {
                lsResult = ((BacnetUnitsId)Value).ToString();
            }
            else if (PropertyID == 167)
            {
                lsResult = ((BacnetMaxSegments)(byte)Value).ToString();
            }
            else if (PropertyID == 208)
            {
                lsResult = ((BacnetNodeTypes)Value).ToString();
            }

            // Only recognised property ids produce text. Any other id returns "".
            if (lsResult.Length > 0)
            {
                lsResult = GetNiceName(lsResult);
            }

            return lsResult;
        }

        /// <summary>
        /// This function is used to trigger an AsynchBroadcast
        /// process that looks for BACnet devices on the given
        /// network.
        /// The Scan is not done synchronised.
        /// The function terminates after the call is completed.
        /// </summary>
        public void SendWhoIs()
        {
            if (bIsStarted)
            {
                lbcComm.WhoIs();
            }
        }
        /// <summary>
        /// returns wether the client is running or not
        /// </summary>
        /// <returns>true if client is running false if not</returns>
        public bool IsStarted()
        {
            return bIsStarted;
        }

        /// <summary>
        /// Returns the actual number of saved devices in the dictionary.
        /// </summary>
        /// <returns>Returns the number of saved devices in the device
        /// dictionary.
        /// </returns>
        public int GetDicDevicesCount()
        {
            return ldicDevices.Count;
        }

        /// <summary>
        /// Returns the number of rows of the Devices table.
        /// </summary>
        /// <returns>Returns the number of rows in the Devices table.</returns>
        public int GetDevicesCount()
        {
            if (ldtDevices != null)
            {
                return ldtDevices.Rows.Count;
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Returns the number of rows of the DevicesObjects table.
        /// </summary>
        /// <returns>Returns the number of rows of the DevicesObjects table.</returns>
        public int GetDevicesObjectsCount()
        {
            if (ldtDevicesObjects != null)
            {
                return ldtDevicesObjects.Rows.Count;
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Returns the number of rows of the DevicesObjectsPropertys table.
        /// </summary>
        /// <returns>Returns the number of rows of the DevicesObjectsPropertys table.</returns>
        public int GetDevicesObjectsPropertyCount()
        {
            if (ldtDevicesObjectsProperty != null)
            {
                return ldtDevicesObjectsProperty.Rows.Count;
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Subscribes for change of value notifications of the given object.
        /// If the device id is not valid it is read from the device first.
        /// </summary>
        /// <returns>True if successful and false if ther are problems with the subscription</returns>
        public bool Subscribe(BacnetAddress adr, uint device_id, BacnetObjectId ObjID)
        {
            try
            {
                // 4194303 is the largest device instance number, so any id at or above it is
                // treated as unknown and read from the device. If that read fails, FetchDeviceId
                // returns UInt32.MaxValue and the subscription goes on with that id.
                if (device_id >= 4194303)
                {
                    device_id = FetchDeviceId(adr);
                }
                
                string DictName = adr.ToString() + " - " + device_id.ToString() + " - " + ObjID.type.ToString() + " - " + ObjID.instance.ToString();
                
                if (!ldicSubscriptionName.ContainsKey(DictName))
                {
                    SubscriptionData lsdSubData;
                    // The address text is assumed to be "ip:port". Without a ':' IndexOf returns
                    // -1, Substring throws, and the catch block returns false.
                    lsdSubData.IpAdr = adr.ToString().Substring(0, adr.ToString().IndexOf(":"));
                    lsdSubData.Port = System.Convert.ToInt32(adr.ToString().Substring(adr.ToString().IndexOf(":") + 1));
                    lsdSubData.DeviceID = device_id;
                    lsdSubData.ObjectID = (int)ObjID.type;
                    lsdSubData.Instance = ObjID.instance;
                    lsdSubData.Value = "";
                    lsdSubData.LastUpdate = System.DateTime.MinValue;
                    lsdSubData.Status = "Not started";
                    lsdSubData.is_active_subscription = true;

                    // The subscription ids start at 1 and only ever increase. An id is never
                    // reused, even after UnSubscribe.
                    ++li_next_subscription_id;

                    lock (ldicSubscriptionList)
                    {
                        ldicSubscriptionName.Add(DictName, li_next_subscription_id);
                        ldicSubscriptionList.Add(li_next_subscription_id, lsdSubData);
                    }

                    // The lifetime is int.MaxValue seconds, with issueConfirmedNotifications set
                    // to false. The entry stays in both dictionaries even if the request fails,
                    // and the change to is_active_subscription below affects only the local copy.
                    // A later Subscribe with the same key therefore returns true without sending
                    // anything.
                    if (!lbcComm.SubscribeCOVRequest(adr, ObjID, li_next_subscription_id, false, false, 2147483647))
                    {
                        lsdSubData.is_active_subscription = false;
                        return false;
                    }
                }
            }
            catch
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// UnSubscribe is used to terminate the subscriptions given in the
        /// subscribe call of the function
        /// </summary>
        /// <param name="adr">the BacnetAdress object woch holds the given devices ipadress</param>
        /// <param name="device_id">the device to terminate</param>
        /// <param name="ObjID">the object to terminate</param>
        /// <returns>if true the subscription is successfull terminated if not the subscription is hanging</returns>
        public bool UnSubscribe(BacnetAddress adr, uint device_id, BacnetObjectId ObjID)
        {
            string DictName = adr.ToString() + " - " + device_id.ToString() + " - " + ObjID.type.ToString() + " - " + ObjID.instance.ToString();

            if (ldicSubscriptionName.ContainsKey(DictName))
            {
                // Get the Subscriptionid form the Dictionary
                uint SubId = ldicSubscriptionName[DictName];

                SubscriptionData lsdSubData = ldicSubscriptionList[SubId];
                // The cancellation request is sent with the same subscriber process id used when
                // subscribing. The local entries are removed only if the device accepts it, so a
                // failed cancellation leaves them in place.
                if (lbcComm.SubscribeCOVRequest(adr, ObjID, SubId, true, false, 0))
                {
                    ldicSubscriptionList.Remove(SubId);
                    ldicSubscriptionName.Remove(DictName);

                    return true;
                }

            }

            return false;
        }
        private uint FetchDeviceId(BacnetAddress adr)
        {
            IList<BacnetValue> values;
            // 4194303 used as the instance is the wildcard device instance, so the device answers
            // with its own identifier.
            if (lbcComm.ReadPropertyRequest(adr, new BacnetObjectId(BacnetObjectTypes.OBJECT_DEVICE, 4194303), BacnetPropertyIds.PROP_OBJECT_IDENTIFIER, out values))
            {
                if (values != null && values.Count > 0 && values[0].Value is BacnetObjectId)
                {
                    BacnetObjectId devId = (BacnetObjectId)values[0].Value;

                    return devId.instance;
                }

                return UInt32.MaxValue;
            }

            return UInt32.MaxValue;
        }

        /// <summary>
        /// Returns the number of subscribtions.
        /// </summary>
        /// <returns>The number of subscribtions.</returns>
        public int GetSubscriptionCount()
        {
            return ldicSubscriptionList.Count;
        }

        /// <summary>
        /// This function handle subscribtion events.
        /// It puts the subscription data into a queue so it is
        /// handled in the background thread, and calls the callback.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="adr"></param>
        /// <param name="invoke_id"></param>
        /// <param name="subscriberProcessIdentifier"></param>
        /// <param name="initiatingDeviceIdentifier"></param>
        /// <param name="monitoredObjectIdentifier"></param>
        /// <param name="timeRemaining"></param>
        /// <param name="need_confirm"></param>
        /// <param name="values"></param>
        private void OnCOVNotification(BacnetClient sender, BacnetAddress adr, byte invoke_id, uint subscriberProcessIdentifier, BacnetObjectId initiatingDeviceIdentifier, BacnetObjectId monitoredObjectIdentifier, uint timeRemaining, bool need_confirm, ICollection<BacnetPropertyValue> values, BacnetMaxSegments max_segments)
        {
            // This key must be built exactly like DictName in Subscribe and UnSubscribe: address,
            // device instance, object type name and instance, joined by " - ". Otherwise
            // notifications are not matched to their subscription.
            string DictName = adr.ToString() +  " - " + initiatingDeviceIdentifier.instance.ToString() + " - " + monitoredObjectIdentifier.type.ToString() + " - " + monitoredObjectIdentifier.instance.ToString() ;
            
            if (ldicSubscriptionName.ContainsKey(DictName))
            {
                SubscripeData lsrSubData;
                lsrSubData.SubKey = DictName;
                lsrSubData.Value = values;
                lock (lqSubscripeData)
                {
                    lqSubscripeData.Enqueue(lsrSubData);
                }

                // The callback runs on the client's receive path, before the queued copy is
                // processed by the update thread. The caller's handler therefore sees values
                // before the tables do.
                if (dDelegateCallbackHandler != null)
                {
                    dDelegateCallbackHandler(lsrSubData);
                }
            }
            // The acknowledgement is sent for every confirmed notification, even one that matches
            // no known subscription. This keeps the device from retrying it.
            if (need_confirm)
            {
                //confirmation of COV
                sender.SimpleAckResponse(adr, BacnetConfirmedServices.SERVICE_CONFIRMED_COV_NOTIFICATION, invoke_id);
            }
        }

        /// <summary>
        /// The text forms are: null gives "[null]", no values gives "", one value gives its
        /// ToString(), and several values give "{a,b,c}".
        /// </summary>
        private static string ConvertToText(IList<BacnetValue> values)
        {
            if (values == null)
                return "[null]";
            if (values.Count == 0)
                return "";
            // A single element whose Value is null throws NullReferenceException here.
            if (values.Count == 1) 
                return values[0].Value.ToString();

            string result = "{";
            foreach (BacnetValue value in values)
            {
                result = result + value.Value.ToString() + ",";
            }
            // The loop adds a comma after every element, so the last one is dropped. The method
            // only reaches this point when there are two or more values.
            result = result.Substring(0, result.Length - 1); //remove last ,
            result = result + "}";
            return result;
        }

        private void UpdateDevicesData()
        {
            while (lbRunQueue)
            {
                if (lqSubscripeData.Count > 0)
                {
                    HandleUpdateData();
                }
                // The sleep sets the polling interval, so notifications are applied to the tables
                // up to liWaitTimeScanLoop ms after they arrive.
                Thread.Sleep(liWaitTimeScanLoop);
            }
        }

        private void HandleUpdateData()
        {
            // The queue is drained until it is empty. Dequeue takes the lock that
            // OnCOVNotification uses for Enqueue.
            while (lqSubscripeData.Count > 0)
            {
                SubscripeData lsrSubData;
                lock (lqSubscripeData) lsrSubData = lqSubscripeData.Dequeue();
                string DictName = lsrSubData.SubKey;
                ICollection<BacnetPropertyValue> values = lsrSubData.Value;
                // The key is looked up in both dictionaries without a lock. A notification whose
                // subscription was removed by UnSubscribe after it was queued is skipped.
                uint SubId;
                SubscriptionData lsdSubData;
                if (!ldicSubscriptionName.TryGetValue(DictName, out SubId) || !ldicSubscriptionList.TryGetValue(SubId, out lsdSubData)) continue;
                string[] lstrAdrParts;
                DataRow[] rows;

                foreach (BacnetPropertyValue value in values)
                {
                    BacnetPropertyValue x = value;
                    switch ((BacnetPropertyIds)x.property.propertyIdentifier)
                    {
                        // The value is written into a local copy of a struct. lsdSubData is never
                        // stored back into ldicSubscriptionList, so the change reaches only the
                        // table row below.
                        case BacnetPropertyIds.PROP_PRESENT_VALUE:
                            lsdSubData.Value = ConvertToText(x.value);
                            lsdSubData.LastUpdate = System.DateTime.Now;

                            if (lsdSubData.Status == "Not started")
                            {
                                lsdSubData.Status = "OK";
                            }

                            lstrAdrParts = DictName.Replace(" - ", "-").Split('-');
                            // The type name from the key is parsed back to its enum and cast to
                            // int, because the table stores ObjectType as a uint number and not as
                            // a name.
                            rows = ldtDevicesObjectsProperty.Select("DeviceID=" + lstrAdrParts[1] + " AND ObjectType=" + ((int)System.Enum.Parse(typeof(BacnetObjectTypes), lstrAdrParts[2])).ToString() + " AND ObjectInstance= " + lstrAdrParts[3] + " AND PropertyID=" + x.property.propertyIdentifier.ToString());

                            if (rows.Length != 0)
                            {
                                lbDevicesObjectsPropertyHasChanged = true;
                                rows[0]["PropertyValue"] = lsdSubData.Value;
                            }
                            break;
                        case BacnetPropertyIds.PROP_STATUS_FLAGS:
                            if (x.value != null && x.value.Count > 0)
                            {
                                // Only the first element is read, and it is assumed to be a
                                // BacnetBitString. Any other value type throws
                                // InvalidCastException here.
                                BacnetStatusFlags status = (BacnetStatusFlags)((BacnetBitString)x.value[0].Value).ConvertToInt();
                                string strStatus = "";

                                // The else-if chain keeps only the first matching flag, in the
                                // order FAULT, ALARM, OOS, OR. So the status holds at most one
                                // name, even when several flags are set.
                                if ((status & BacnetStatusFlags.STATUS_FLAG_FAULT) == BacnetStatusFlags.STATUS_FLAG_FAULT)
                                {
                                    strStatus = strStatus + "FAULT,";
                                }
                                else if ((status & BacnetStatusFlags.STATUS_FLAG_IN_ALARM) == BacnetStatusFlags.STATUS_FLAG_IN_ALARM)
                                {
                                    strStatus = strStatus + "ALARM,";
                                }
                                else if ((status & BacnetStatusFlags.STATUS_FLAG_OUT_OF_SERVICE) == BacnetStatusFlags.STATUS_FLAG_OUT_OF_SERVICE)
                                {
                                    strStatus = strStatus + "OOS,";
                                }
                                else if ((status & BacnetStatusFlags.STATUS_FLAG_OVERRIDDEN) == BacnetStatusFlags.STATUS_FLAG_OVERRIDDEN)
                                {
                                    strStatus = strStatus + "OR,";
                                }
                                // The trailing comma is stripped from the status text. When no
                                // flag is set, the status becomes "OK".
                                if (strStatus != "")
                                {
                                    //remove last ,
                                    strStatus = strStatus.Substring(0, strStatus.Length - 1);
                                    lsdSubData.Status = strStatus;
                                }
                                else
                                {
                                    lsdSubData.Status = "OK";
                                }

                                lstrAdrParts = DictName.Replace(" - ", "-").Split('-');
                                
                                rows = ldtDevicesObjectsProperty.Select("DeviceID=" + lstrAdrParts[1] + " AND ObjectType=" + ((int)System.Enum.Parse(typeof(BacnetObjectTypes), lstrAdrParts[2])).ToString() + " AND ObjectInstance= " + lstrAdrParts[3] + " AND PropertyID=" + x.property.propertyIdentifier.ToString());
                                
                                if (rows.Length != 0)
                                {
                                    lbDevicesObjectsPropertyHasChanged = true;
                                    rows[0]["PropertyValue"] = lsdSubData.Status;
                                }
                            }
                            break;
                            }
                        }
            }
        }


        /// <summary>
        /// Enables or disables logging.
        /// </summary>
        /// <param name="WithLog">true if logging should be used.</param>
        public void SetWithLog(bool WithLog)
        {
            bWithLog = WithLog;
        }
    }
}
