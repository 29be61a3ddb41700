using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.IO.BACnet;
using System.Threading;
using BACnetRuntime;
using Xunit;

namespace Libs.CSharp.Tests
{
    // 128_BACnetRuntime against the device stand-in (stubs/BACnet) on loopback: the device at 127.0.0.2, the runtime at 127.0.0.1.
    public class BACnetRuntimeTests
    {
        private static void Warten(Func<bool> bedingung)
        {
            for (int i = 0; i < 100 && !bedingung(); i++) Thread.Sleep(50);
            Assert.True(bedingung());
        }

        [Fact]
        public void Suchen_Lesen_Schreiben_Abonnieren()
        {
            var ai = new BacnetObjectId(BacnetObjectTypes.OBJECT_ANALOG_INPUT, 1);
            using (var geraet = new BacnetDeviceStandIn(1234, "Regler", "127.0.0.2"))
            {
                geraet.Setzen(ai, "Temperatur", 21.5f);
                var rt = claBACnetRuntime.getInstance();
                rt.SetWithDeviceScan(true);
                rt.SetWithProperties(true);
                Assert.True(rt.StartClient("127.0.0.1"));
                try
                {
                    // The scan reads the objects sorted by type, so the device object (its name) comes after the input.
                    Warten(() => rt.GetDeviceNames().Rows.Find(1234u)?["DeviceDescription"] as string == "Regler");
                    var objekt = rt.GetDevicesObjectNames().Rows.Find(new object[] { 1234u, 0u, 1 });
                    Assert.Equal("Temperatur", objekt["ObjectUserDescription"]);
                    Assert.Equal(21.5f, rt.ReadValue(1234, ai, BacnetPropertyIds.PROP_PRESENT_VALUE).Value);

                    Assert.True(rt.WriteValue(1234, ai, BacnetPropertyIds.PROP_PRESENT_VALUE, "23.5", 8));
                    Assert.Equal(23.5f, geraet.Objekte[ai][BacnetPropertyIds.PROP_PRESENT_VALUE][0].Value);

                    var adr = new BacnetAddress(BacnetAddressTypes.IP, "127.0.0.2");
                    Assert.True(rt.Subscribe(adr, 1234, ai));
                    Assert.True(rt.WriteValue(1234, ai, BacnetPropertyIds.PROP_PRESENT_VALUE, "24", 8));
                    Warten(() => (string)rt.GetDevicesObjectPropertyValues().Rows.Find(new object[] { 1234u, 0u, 1, 85 })["PropertyValue"] == "24");
                    // A notification still queued when its subscription ends is dropped; later ones still reach the table.
                    Assert.True(rt.WriteValue(1234, ai, BacnetPropertyIds.PROP_PRESENT_VALUE, "25", 8));
                    Assert.True(rt.UnSubscribe(adr, 1234, ai));
                    Thread.Sleep(300); // the update thread takes up the queue every 100 ms
                    Assert.True(rt.Subscribe(adr, 1234, ai));
                    Warten(() => (string)rt.GetDevicesObjectPropertyValues().Rows.Find(new object[] { 1234u, 0u, 1, 85 })["PropertyValue"] == "25");
                    Assert.False(rt.WriteValue(1234, new BacnetObjectId(BacnetObjectTypes.OBJECT_ANALOG_INPUT, 9), BacnetPropertyIds.PROP_PRESENT_VALUE, "1", 8));
                }
                finally
                {
                    rt.StopClient();
                }
            }
        }

        [Fact]
        public void StopClient_waehrend_des_Scans_beendet_das_Programm_nicht()
        {
            // In a program of its own: the test host lives on past an exception on a worker thread (legacy policy), a program ends there.
            string dir = Path.GetDirectoryName(typeof(claBACnetRuntime).Assembly.Location), skript = Path.GetTempFileName();
            File.WriteAllText(skript, @"using System.IO.BACnet; using System.Threading;
var geraet = new BacnetDeviceStandIn(1236, ""Heizung"", ""127.0.0.4"");
for (uint i = 1; i <= 200; i++) geraet.Setzen(new BacnetObjectId(BacnetObjectTypes.OBJECT_ANALOG_INPUT, i), ""Fuehler"", 20f);
var rt = BACnetRuntime.claBACnetRuntime.getInstance();
rt.SetWithDeviceScan(true); rt.SetWithProperties(true); rt.StartClient(""127.0.0.1"");
for (int n = 0; n < 500 && rt.GetDevicesObjectNames().Select(""DeviceID = 1236"").Length == 0; n++) Thread.Sleep(10);
rt.StopClient();
Thread.Sleep(1500);
print(rt.GetDevicesObjectNames().Select(""DeviceID = 1236"").Length);
geraet.Dispose();");
            try
            {
                var p = Process.Start(new ProcessStartInfo("csharp", "-r:\"" + Path.Combine(dir, "BACnet.dll") + "\" -r:\"" + Path.Combine(dir, "BACnetRuntime.dll") + "\" -r:System.Data \"" + skript + "\"")
                    { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true });
                p.StandardInput.Close();
                string fehler = p.StandardError.ReadToEndAsync().Result, aus = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                Assert.True(p.ExitCode == 0, fehler);
                // StopClient came while the scan of the 201 objects was under way: the scan ended with the client.
                Assert.InRange(int.Parse(aus.Trim().Split('\n').Last()), 1, 200);
            }
            finally
            {
                File.Delete(skript);
            }
        }
    }
}
