// 014_DRANETRA86 (digitalSTROM): a digitalSTROM server stand-in on a loopback HTTPS port. It hands out
// the application and session tokens of the login sequence, the login only for its user and password as
// the decoded query gives them, and answers getOutputValue/setValue on its
// devices' outputs, only for the session token it issued. The certificate is made with openssl.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Drivers.Tests;
using Xunit;

namespace Drivers.CSharp.Tests
{
    public class DigitalStromServer : IDisposable
    {
        /// <summary>
        /// Keyed "dsid/offset", e.g. "D1/0"; the accept thread writes it on setValue while the test
        /// polls it.
        /// </summary>
        public readonly Dictionary<string, int> Ausgaenge = new Dictionary<string, int>();
        /// <summary>
        /// Port 0 lets the system pick a free loopback port, which Port reads back after Start.
        /// </summary>
        readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        readonly X509Certificate2 zertifikat;
        readonly string passwort;
        /// <summary>
        /// Issued by loginApplication and required as the token query value of every device call.
        /// </summary>
        const string Sitzung = "S4711";

        public DigitalStromServer(string ordner, string passwort)
        {
            this.passwort = passwort;
            string pem = Path.Combine(ordner, "ds.pem"), key = Path.Combine(ordner, "ds.key"), pfx = Path.Combine(ordner, "ds.pfx");
            // Self-signed certificate for CN localhost, with an unencrypted key (-nodes), valid
            // for one day.
            Openssl("req -x509 -newkey rsa:2048 -nodes -keyout " + key + " -out " + pem + " -days 1 -subj /CN=localhost");
            // Bundles certificate and key into a PKCS#12 file protected with "ds", the password
            // the next line loads it with.
            Openssl("pkcs12 -export -in " + pem + " -inkey " + key + " -out " + pfx + " -passout pass:ds -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1");
            zertifikat = new X509Certificate2(pfx, "ds");
            listener.Start();
            // A background thread, so a server left running does not keep the test process alive.
            new Thread(Annehmen) { IsBackground = true }.Start();
        }

        public int Port { get { return ((IPEndPoint)listener.LocalEndpoint).Port; } }

        static void Openssl(string args)
        {
            using (var p = Process.Start(new ProcessStartInfo("openssl", args) { UseShellExecute = false, RedirectStandardError = true }))
            {
                // Draining stderr before WaitForExit keeps openssl from blocking on a full pipe.
                p.StandardError.ReadToEnd();
                p.WaitForExit();
            }
        }

        /// <summary>
        /// Serves one connection at a time, one request per connection; any exception, including
        /// the one from listener.Stop in Dispose, ends the loop and the thread.
        /// </summary>
        void Annehmen()
        {
            try
            {
                while (true)
                {
                    using (TcpClient c = listener.AcceptTcpClient())
                    using (var s = new SslStream(c.GetStream()))
                    {
                        // TLS 1.2 only, no client certificate asked for, no revocation check.
                        s.AuthenticateAsServer(zertifikat, false, System.Security.Authentication.SslProtocols.Tls12, false);
                        var r = new StreamReader(s);
                        // Keeps only the request target of the request line, e.g.
                        // "/json/system/login?user=…".
                        string anfrage = r.ReadLine().Split(' ')[1];
                        // Skips the headers up to the blank line; a request body is never read.
                        while (!string.IsNullOrEmpty(r.ReadLine())) { }
                        byte[] b = Encoding.ASCII.GetBytes(Antwort(anfrage));
                        // Content-Length counts the body's ASCII bytes, and Connection: close
                        // matches the one-request-per-connection loop.
                        byte[] h = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK\r\nContent-Type: application/json\r\nContent-Length: " + b.Length + "\r\nConnection: close\r\n\r\n");
                        s.Write(h, 0, h.Length);
                        s.Write(b, 0, b.Length);
                    }
                }
            }
            catch (Exception) { }
        }

        string Antwort(string anfrage)
        {
            // Takes the value after ? or & up to the next &, unescaped; a missing name gives "".
            // For example "password=ge%26heim" yields "ge&heim", so a reserved character only
            // matches passwort when percent-encoded.
            string Wert(string name) { Match m = Regex.Match(anfrage, "[?&]" + name + "=([^&]*)"); return m.Success ? Uri.UnescapeDataString(m.Groups[1].Value) : ""; }
            string pfad = anfrage.Split('?')[0];
            if (pfad == "/json/system/requestApplicationToken") return "{\"result\":{\"applicationToken\":\"A1\"},\"ok\":true}";
            // Only user dssadmin with the constructor's password gets token T1.
            if (pfad == "/json/system/login") return Wert("user") == "dssadmin" && Wert("password") == passwort ? "{\"result\":{\"token\":\"T1\"},\"ok\":true}" : "{\"ok\":false,\"message\":\"wrong user or password\"}";
            // ok is true only for the pair A1 and T1 that the two calls above handed out.
            if (pfad == "/json/system/enableToken") return "{\"ok\":" + (Wert("applicationToken") == "A1" && Wert("token") == "T1" ? "true" : "false") + "}";
            if (pfad == "/json/system/loginApplication") return "{\"result\":{\"token\":\"" + Sitzung + "\"},\"ok\":true}";
            // Every path past the four login calls, including unknown ones, needs the session
            // token.
            if (Wert("token") != Sitzung) return "{\"ok\":false,\"message\":\"not logged in\"}";
            // A missing offset counts as 0, so "dsid=D1" addresses "D1/0".
            string ausgang = Wert("dsid") + "/" + (Wert("offset") == "" ? "0" : Wert("offset"));
            if (pfad == "/json/device/getOutputValue")
            {
                int v;
                // An output never set reads as 0, because TryGetValue leaves v at its default.
                Ausgaenge.TryGetValue(ausgang, out v);
                return "{\"result\":{\"offset\":" + Wert("offset") + ",\"value\":" + v + "},\"ok\":true}";
            }
            if (pfad == "/json/device/setValue" || pfad == "/json/device/setOutputValue")
            {
                // Both setter paths store the parsed value under the same key that getOutputValue
                // reads.
                Ausgaenge[ausgang] = int.Parse(Wert("value"));
                return "{\"ok\":true}";
            }
            return "{\"ok\":false,\"message\":\"unknown call\"}";
        }

        public void Dispose() { listener.Stop(); }
    }

    public class DRANETRA_86_Tests
    {
        [Fact]
        public void LiestUndSetztAusgangswertNachAnmeldung() { Anmelden("geheim", 42); }

        // A password with a character that the query reserves ('&') still logs in.
        [Fact]
        public void MeldetSichMitSonderzeichenImPasswortAn() { Anmelden("ge&heim", 43); }

        static void Anmelden(string passwort, short wert)
        {
            // A fresh folder per run keeps each server's certificate files apart.
            string ordner = Path.Combine(Path.GetTempPath(), "ds" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(ordner);
            string ini = Laufzeit.Ordner + "Dranetra_digitalSTROM.INI";
            using (var ds = new DigitalStromServer(ordner, passwort))
            {
                // Seeded under the key that a getOutputValue without offset reads.
                ds.Ausgaenge["D1/0"] = wert;
                // Station 1: the server on this machine, with the user and password of the login.
                File.WriteAllText(ini, "1=##USER=dssadmin####PASS=" + passwort + "##127.0.0.1:" + ds.Port + "\r\n");
                try
                {
                    Laufzeit.Kanal(0, 86);
                    Laufzeit.Auftrag(0, 2, 6, 24, 0, 0, 1, "device/getOutputValue?dsid=D1", 1);
                    Assert.Equal(wert, Laufzeit.Warte(6, 24, wert));
                    Laufzeit.Auftrag(0, 3, 6, 25, 0, 0, 1, "device/getOutputValue?dsid=D1", 1, 77);
                    // Polls until the accept thread has stored the written value.
                    Assert.True(TreiberC.Bis(() => ds.Ausgaenge["D1/0"] == 77));
                    Laufzeit.Beenden(0);
                    // The driver takes the device's certificate for its own requests alone: another HTTPS request of the process still checks it.
                    Assert.Throws<WebException>(() => WebRequest.Create("https://127.0.0.1:" + ds.Port + "/json/system/logout").GetResponse());
                }
                finally
                {
                    // The INI sits in the runtime folder shared by all tests, so it is removed
                    // even when an assertion fails.
                    File.Delete(ini);
                    Directory.Delete(ordner, true);
                }
            }
        }
    }
}
