// Stand-in for the ISOM server of a security panel, which can't be had here: a loopback WebSocket
// server over TLS (subprotocol "honeywell.isom.http") that takes the HTTP requests IsomHelper (143)
// sends in binary frames. Login is Basic "client:md5(password)" and hands out a session cookie;
// it answers GET /ISOM/System/time, DELETE /ISOM/System/session/ and GET on the paths in Zustaende
// (the panel's state documents, e.g. "/ISOM/AC/Partitions/state"); everything else is 404.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Authentication;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;

namespace IsomStandIn
{
    public class IsomServer : IDisposable
    {
        private readonly TcpListener listener;
        private readonly X509Certificate2 zertifikat;
        private readonly string anmeldung;
        private readonly HashSet<string> sitzungen = new HashSet<string>();
        public readonly Dictionary<string, string> Zustaende = new Dictionary<string, string>();
        public int Port { get; }

        public IsomServer(X509Certificate2 zertifikat, string client, string password, int port = 0)
        {
            this.zertifikat = zertifikat;
            string hash = string.Concat(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(password)).Select(b => b.ToString("x2")));
            anmeldung = Convert.ToBase64String(Encoding.ASCII.GetBytes(client + ":" + hash));
            listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            new Thread(Annehmen) { IsBackground = true }.Start();
        }

        public void Dispose() { listener.Stop(); }

        private void Annehmen()
        {
            try
            {
                while (true)
                {
                    var client = listener.AcceptTcpClient();
                    new Thread(() => Bedienen(client)) { IsBackground = true }.Start();
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        private void Bedienen(TcpClient client)
        {
            try
            {
                using (client)
                using (var ssl = new SslStream(client.GetStream()))
                {
                    ssl.AuthenticateAsServer(zertifikat, false, SslProtocols.Tls12, false);
                    string kopf = KopfLesen(ssl);
                    string schluessel = Feld(kopf, "Sec-WebSocket-Key");
                    if (Feld(kopf, "Sec-WebSocket-Protocol") != "honeywell.isom.http" || schluessel == null)
                    {
                        Schreiben(ssl, Encoding.ASCII.GetBytes("HTTP/1.1 400 Bad Request\r\n\r\n"));
                        return;
                    }
                    string accept = Convert.ToBase64String(SHA1.Create().ComputeHash(Encoding.ASCII.GetBytes(schluessel + "258EAFA5-E914-47DA-95CA-C5AB0DC85B11")));
                    Schreiben(ssl, Encoding.ASCII.GetBytes("HTTP/1.1 101 Switching Protocols\r\nUpgrade: websocket\r\nConnection: Upgrade\r\nSec-WebSocket-Accept: " + accept + "\r\nSec-WebSocket-Protocol: honeywell.isom.http\r\n\r\n"));
                    while (true)
                    {
                        int opcode;
                        byte[] daten = RahmenLesen(ssl, out opcode);
                        if (daten == null || opcode == 0x8)
                        {
                            if (daten != null) RahmenSchreiben(ssl, 0x8, new byte[0]);
                            return;
                        }
                        if (opcode == 0x9) RahmenSchreiben(ssl, 0xA, daten);
                        else if (opcode == 0x2) RahmenSchreiben(ssl, 0x2, Anfrage(Encoding.ASCII.GetString(daten)));
                    }
                }
            }
            catch (IOException) { }
            catch (AuthenticationException) { }
        }

        // One request "<CMD> <URI> HTTP/1.1" with headers; answers with status, cookie and JSON content.
        private byte[] Anfrage(string anfrage)
        {
            string[] zeile = anfrage.Substring(0, anfrage.IndexOf("\r\n")).Split(' ');
            string cmd = zeile[0], pfad = zeile[1].Split('?')[0];
            string sitzung = null, inhalt = null;
            int status = 200;
            string cookie = Feld(anfrage, "Cookie");
            string gefunden = cookie?.Split(';').Select(c => c.Trim()).FirstOrDefault(c => c.StartsWith("sessionid="));
            lock (sitzungen)
            {
                if (gefunden != null && sitzungen.Contains(gefunden.Substring(10)))
                    sitzung = gefunden.Substring(10);
                else if (Feld(anfrage, "Authorization") == "Basic " + anmeldung)
                    sitzungen.Add(sitzung = Guid.NewGuid().ToString("N"));
                if (sitzung == null)
                    status = 401;
                else if (cmd == "GET" && pfad == "/ISOM/System/time")
                    inhalt = "{\"systemTime\":\"" + DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ") + "\"}";
                else if (cmd == "DELETE" && pfad == "/ISOM/System/session/")
                    sitzungen.Remove(sitzung);
                else if (!(cmd == "GET" && Zustaende.TryGetValue(pfad, out inhalt)))
                    status = 404;
            }
            var antwort = new StringBuilder("HTTP/1.1 " + status + (status == 200 ? " OK" : " Error") + "\r\n");
            if (status == 200 && cmd != "DELETE")
                antwort.Append("Set-Cookie: sessionid=" + sitzung + "\r\n");
            if (inhalt != null)
                antwort.Append("Content-Type: application/json\r\nContent-Length: " + inhalt.Length + "\r\n");
            antwort.Append("\r\n").Append(inhalt);
            return Encoding.ASCII.GetBytes(antwort.ToString());
        }

        private static string Feld(string kopf, string name)
        {
            foreach (string z in kopf.Split(new[] { "\r\n" }, StringSplitOptions.None))
            {
                int p = z.IndexOf(':');
                if (p > 0 && z.Substring(0, p).Trim().Equals(name, StringComparison.OrdinalIgnoreCase))
                    return z.Substring(p + 1).Trim();
            }
            return null;
        }

        private static string KopfLesen(Stream s)
        {
            var kopf = new StringBuilder();
            while (!kopf.ToString().EndsWith("\r\n\r\n"))
            {
                int b = s.ReadByte();
                if (b < 0) throw new IOException("closed");
                kopf.Append((char)b);
            }
            return kopf.ToString();
        }

        private static byte[] Lesen(Stream s, long n)
        {
            var puffer = new byte[n];
            for (int gelesen = 0, r; gelesen < n; gelesen += r)
                if ((r = s.Read(puffer, gelesen, (int)n - gelesen)) <= 0) return null;
            return puffer;
        }

        // A client frame: FIN/opcode, masked length (7, 16 or 64 bit), mask key, masked payload.
        private static byte[] RahmenLesen(Stream s, out int opcode)
        {
            opcode = -1;
            byte[] k = Lesen(s, 2);
            if (k == null) return null;
            opcode = k[0] & 0x0F;
            long laenge = k[1] & 0x7F;
            if (laenge >= 126)
            {
                byte[] l = Lesen(s, laenge == 126 ? 2 : 8);
                laenge = l.Aggregate(0L, (a, b) => (a << 8) | b);
            }
            byte[] maske = (k[1] & 0x80) != 0 ? Lesen(s, 4) : new byte[4];
            byte[] daten = Lesen(s, laenge);
            for (int i = 0; daten != null && i < daten.Length; i++)
                daten[i] ^= maske[i % 4];
            return daten;
        }

        // A server frame is not masked.
        private static void RahmenSchreiben(Stream s, int opcode, byte[] daten)
        {
            var rahmen = new List<byte> { (byte)(0x80 | opcode) };
            if (daten.Length < 126) rahmen.Add((byte)daten.Length);
            else rahmen.AddRange(new byte[] { 126, (byte)(daten.Length >> 8), (byte)daten.Length });
            rahmen.AddRange(daten);
            Schreiben(s, rahmen.ToArray());
        }

        private static void Schreiben(Stream s, byte[] daten)
        {
            s.Write(daten, 0, daten.Length);
            s.Flush();
        }
    }
}
