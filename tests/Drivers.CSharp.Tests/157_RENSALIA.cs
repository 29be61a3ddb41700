// 157_RENSALIA (ISOM security panel, EXE driver DRANETRA_91.EXE over 143_Honeywell's IsomHelper): initKanäle
// starts the EXE through DRANETRA_Type_EXE; a partition read goes through the shared memory to the driver,
// which asks the ISOM server stand-in (stubs/IsomServer, TLS WebSocket on port 443, the driver's fixed port).
// The stand-in's certificate is made with openssl and trusted by the driver process (ExeTreiber.Zertifikat).
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using Drivers.Tests;
using IsomStandIn;
using Xunit;

namespace Drivers.CSharp.Tests
{
    public class DRANETRA_91_Tests
    {
        [Fact]
        public void LiestPartitionsstatus()
        {
            string home = Path.Combine(Path.GetTempPath(), "DRANETRA_91_HOME");
            ExeTreiber.Zertifikat(home);
            using (var server = new IsomServer(new X509Certificate2(Path.Combine(home, "s.pfx"), "x"), "callaro", "", 443))
            {
                server.Zustaende["/ISOM/AC/Partitions/state"] = "{\"state\":[{\"id\":\"1001\",\"alarmState\":{\"state\":\"off\",\"fire\":\"off\",\"panic\":\"off\",\"intruder\":\"off\",\"tamper\":\"off\",\"technical\":\"off\",\"always\":\"off\"}}]}";
                ExeTreiber.KanalMitHome(14, 91, "localhost", "443\u00ffcallaro\u00ff", home);
                Laufzeit.Auftrag(14, 2, 6, 45, 1, 0, 3, "1001", 0);
                // the partition's first word: one bit for each alarm kind that is "off"
                Assert.Equal(127, Laufzeit.Warte(6, 45, 127));
                Laufzeit.Beenden(14);
            }
        }
    }
}
