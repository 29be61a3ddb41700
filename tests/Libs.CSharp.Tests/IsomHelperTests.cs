/*
 * Runs the client through a failed login, a successful login, a time query, two state queries and
 * logout against a local TLS server. Zertifikat makes a self-signed certificate with openssl and
 * adds its public part to Mono's process-wide TLS trust anchors, so the client accepts the
 * server's certificate. It has to run before the client connects. The server answers state queries
 * from its Zustaende table, keyed by path.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using Honeywell.Isom.ThirdParty.IsomHelperLib;
using IsomStandIn;
using Xunit;

namespace Libs.CSharp.Tests
{
    // 143_Honeywell's ISOM client as 157 uses it, against the loopback server stand-in (stubs/IsomServer).
    public class IsomHelperTests
    {
        // A certificate for "localhost", made with openssl and trusted by this process only (Mono's TLS trust anchors).
        private static X509Certificate2 Zertifikat()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(dir);
            try
            {
                // -nodes leaves the key unencrypted, so the export step can read it without a
                // passphrase; CN=localhost matches the host name passed to Connect.
                Openssl(dir, "req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 2 -subj /CN=localhost");
                Openssl(dir, "pkcs12 -export -in c.pem -inkey k.pem -out s.pfx -passout pass:x -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1");
                // The certificate is loaded from bytes, so it stays usable after the folder is
                // deleted in finally.
                var cert = new X509Certificate2(File.ReadAllBytes(Path.Combine(dir, "s.pfx")), "x");
                var settings = Type.GetType("Mono.Security.Interface.MonoTlsSettings, Mono.Security").GetProperty("DefaultSettings").GetValue(null);
                // Only the public part is trusted, because RawData carries no private key.
                settings.GetType().GetProperty("TrustAnchors").SetValue(settings, new X509CertificateCollection { new X509Certificate2(cert.RawData) });
                return cert;
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        private static void Openssl(string dir, string args)
        {
            var p = Process.Start(new ProcessStartInfo("openssl", args) { WorkingDirectory = dir, UseShellExecute = false, RedirectStandardError = true });
            // Reading stderr to the end before WaitForExit keeps a full pipe from blocking
            // openssl.
            p.StandardError.ReadToEnd();
            p.WaitForExit();
            Assert.Equal(0, p.ExitCode);
        }

        [Fact]
        public void Anmelden_Zeit_Zustand_Abmelden()
        {
            using (var server = new IsomServer(Zertifikat(), "callaro", "geheim"))
            {
                server.Zustaende["/ISOM/AC/Partitions/state"] = "{\"partitionState\":[{\"id\":\"1\",\"state\":\"armed\"}]}";
                var isom = new IsomHelper();
                Assert.False(isom.Connect("localhost", (ushort)server.Port, "callaro", "falsch"));

                Assert.True(isom.Connect("localhost", (ushort)server.Port, "callaro", "geheim"));
                Assert.True(isom.IsWebSocketActive);
                Assert.Contains("systemTime", isom.GetTime());
                string typ;
                byte[] inhalt;
                // The request carries the query "?q=1", yet the entry stored without it answers.
                Assert.True(isom.ExecSimple(ReqCmd.GET, "Get partition states", "/ISOM/AC/Partitions/state?q=1", null, out typ, out inhalt, true));
                Assert.Contains("armed", Encoding.ASCII.GetString(inhalt));
                // No state is stored for this path, so the request fails.
                Assert.False(isom.ExecSimple(ReqCmd.GET, "Get group states", "/ISOM/AC/PMs/state?q=1", null, out typ, out inhalt, true));
                Assert.True(isom.Logout());
                Assert.False(isom.IsWebSocketActive);
            }
        }
    }
}
