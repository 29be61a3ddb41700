// Stand-in for the lighting controller (a device, not to be had here): its REST interface over
// HTTPS on loopback as 140_BelteRix uses it. GET rest/v1 (the REST licence, which this stand-in
// never grants), rest/v1/zones, .../zones/{z}/services, .../zones/{z}/devices and
// .../devices/{d}/services; PUT on a service stores the JSON it gets. Requests need the Bearer token.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Authentication;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;

namespace LightingRest
{
    /// <summary>
    /// A background thread accepts loopback connections and starts a thread for each client. That
    /// thread completes a TLS 1.2 handshake with the given certificate, then reads requests one
    /// after another on the same stream until the client closes it. Each request line is added to
    /// Anfragen and answered under a lock on Zonen, which a caller can also take while it changes
    /// zones or reads Anfragen. Replies are JSON built by string concatenation from Zone, Geraet
    /// and Dienst. A matched PUT stores its body unchanged as the service's Zustand and echoes it
    /// back.
    /// </summary>
    public class Dienst
    {
        public string Name, Typ;
        /// <summary>The last JSON body put to this service.</summary>
        public string Zustand = "{}";
    }

    public class Geraet
    {
        public string Id, Adresse, Typ, Untertyp, Name, Status = "OK";
        public List<Dienst> Dienste = new List<Dienst>();
    }

    public class Zone
    {
        public string Id, Name, Ebene, Eltern;
        public List<Dienst> Dienste = new List<Dienst>();
        public List<Geraet> Geraete = new List<Geraet>();
    }

    public class LightingRestServer : IDisposable
    {
        public readonly List<Zone> Zonen = new List<Zone>();
        public readonly List<string> Anfragen = new List<string>();
        private readonly TcpListener listener;
        private readonly X509Certificate2 zertifikat;
        private readonly string token;
        public int Port { get; }

        public LightingRestServer(X509Certificate2 zertifikat, string token)
        {
            this.zertifikat = zertifikat;
            this.token = token;
            listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            new Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        var c = listener.AcceptTcpClient();
                        new Thread(() => Bedienen(c)) { IsBackground = true }.Start();
                    }
                }
                catch (SocketException) { }
                catch (ObjectDisposedException) { }
            }) { IsBackground = true }.Start();
        }

        public void Dispose() { listener.Stop(); }

        private void Bedienen(TcpClient client)
        {
            try
            {
                using (client)
                using (var ssl = new SslStream(client.GetStream()))
                {
                    ssl.AuthenticateAsServer(zertifikat, false, SslProtocols.Tls12, false);
                    while (true)
                    {
                        string kopf = Zeile(ssl), zeile;
                        if (kopf == null) return;
                        var felder = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                        while ((zeile = Zeile(ssl)) != "")
                        {
                            if (zeile == null) return;
                            int p = zeile.IndexOf(':');
                            felder[zeile.Substring(0, p).Trim()] = zeile.Substring(p + 1).Trim();
                        }
                        int laenge = felder.TryGetValue("Content-Length", out string l) ? int.Parse(l) : 0;
                        var inhalt = new byte[laenge];
                        for (int n = 0, r; n < laenge; n += r)
                            if ((r = ssl.Read(inhalt, n, laenge - n)) <= 0) return;
                        string[] teile = kopf.Split(' ');
                        int status;
                        string antwort;
                        lock (Zonen)
                        {
                            Anfragen.Add(teile[0] + " " + teile[1]);
                            felder.TryGetValue("Authorization", out string auth);
                            if (auth != "Bearer " + token) { status = 401; antwort = "{\"error\":401}"; }
                            else antwort = Antwort(teile[0], teile[1].Trim('/').Split('/'), Encoding.UTF8.GetString(inhalt), out status);
                        }
                        byte[] daten = Encoding.UTF8.GetBytes(antwort);
                        byte[] k = Encoding.ASCII.GetBytes("HTTP/1.1 " + status + (status == 200 ? " OK" : " Error") + "\r\nContent-Type: application/json; charset=utf-8\r\nContent-Length: " + daten.Length + "\r\n\r\n");
                        ssl.Write(k.Concat(daten).ToArray());
                        ssl.Flush();
                    }
                }
            }
            catch (IOException) { }
            catch (AuthenticationException) { }
        }

        private static string Zeile(Stream s)
        {
            var b = new List<byte>();
            int c;
            while ((c = s.ReadByte()) >= 0)
            {
                if (c == '\n') return Encoding.ASCII.GetString(b.ToArray()).TrimEnd('\r');
                b.Add((byte)c);
            }
            return null;
        }

        private string Antwort(string methode, string[] pfad, string inhalt, out int status)
        {
            status = 200;
            // rest v1 zones {z} (services | devices {d} services) [type]
            if (pfad.Length == 2 && methode == "GET") return "{\"name\":\"REST\",\"status\":false}";
            Zone zone = pfad.Length > 3 ? Zonen.FirstOrDefault(z => z.Id == pfad[3]) : null;
            if (pfad.Length == 3 && methode == "GET") return Liste(Zonen.Select(ZoneJson));
            if (zone != null && pfad.Length == 5 && pfad[4] == "services" && methode == "GET") return Liste(zone.Dienste.Select(DienstJson));
            if (zone != null && pfad.Length == 5 && pfad[4] == "devices" && methode == "GET") return Liste(zone.Geraete.Select(g => GeraetJson(zone, g)));
            Geraet geraet = zone != null && pfad.Length > 5 && pfad[4] == "devices" ? zone.Geraete.FirstOrDefault(g => g.Id == pfad[5]) : null;
            if (geraet != null && pfad.Length == 7 && pfad[6] == "services" && methode == "GET") return Liste(geraet.Dienste.Select(DienstJson));
            var dienste = geraet != null && pfad.Length == 8 ? geraet.Dienste : zone != null && pfad.Length == 6 && pfad[4] == "services" ? zone.Dienste : null;
            var dienst = dienste?.FirstOrDefault(d => d.Typ.Equals(pfad[pfad.Length - 1], StringComparison.OrdinalIgnoreCase)
                || (d.Typ.StartsWith("DIMMABLE") && pfad[pfad.Length - 1] == "lighting"));
            if (dienst != null && methode == "PUT")
            {
                dienst.Zustand = inhalt;
                return inhalt;
            }
            status = 404;
            return "{\"error\":404}";
        }

        private static string Liste(IEnumerable<string> teile) { return "[" + string.Join(",", teile) + "]"; }
        private static string Text(string s) { return "\"" + (s ?? "").Replace("\\", "\\\\").Replace("\"", "\\\"") + "\""; }
        private static string Link(string rel, string href) { return "{\"rel\":" + Text(rel) + ",\"href\":" + Text(href) + ",\"method\":\"GET\"}"; }

        private static string ZoneJson(Zone z)
        {
            var links = new List<string> { Link("self", "/rest/v1/zones/" + z.Id) };
            if (z.Eltern != null) links.Add(Link("parent", "/rest/v1/zones/" + z.Eltern));
            if (z.Dienste.Count > 0) links.Add(Link("services", "/rest/v1/zones/" + z.Id + "/services"));
            if (z.Geraete.Count > 0) links.Add(Link("devices", "/rest/v1/zones/" + z.Id + "/devices"));
            return "{\"id\":" + Text(z.Id) + ",\"name\":" + Text(z.Name) + ",\"level\":" + Text(z.Ebene) + ",\"links\":" + Liste(links) + "}";
        }

        private static string DienstJson(Dienst d)
        {
            return "{\"name\":" + Text(d.Name) + ",\"type\":" + Text(d.Typ) + ",\"links\":" + Liste(new[] { Link("self", d.Typ.ToLower()) }) + "}";
        }

        private static string GeraetJson(Zone z, Geraet g)
        {
            var links = new List<string> { Link("self", "/rest/v1/zones/" + z.Id + "/devices/" + g.Id) };
            if (g.Dienste.Count > 0) links.Add(Link("services", "/rest/v1/zones/" + z.Id + "/devices/" + g.Id + "/services"));
            return "{\"id\":" + Text(g.Id) + ",\"address\":" + Text(g.Adresse) + ",\"type\":" + Text(g.Typ) + ",\"subtype\":" + Text(g.Untertyp)
                + ",\"name\":" + Text(g.Name) + ",\"state\":" + Text(g.Status) + ",\"links\":" + Liste(links) + "}";
        }
    }
}
