// Stand-in for the telnet service of a device that runs the runtime (a Windows CE device; there is none here).
// The editor's "Send to device" logs on with the FTP user, finds the device's drive with "dir" and ends or starts
// the runtime with "start <program>" (frmSendToDevice.sendTelnetCommand). Debian's telnetd gives a Unix login and
// shell, not the device's command shell, so this small server does that part: it listens on a loopback port, asks
// "Login:" and "Password:", answers with the prompt "\>", lists the folders of the device root for "dir" and starts
// a program below the device root for "start" (\HardDisk\calrozo\x.exe is <root>/HardDisk/calrozo/x.exe, found
// without regard to case as on the device; .exe files run with mono). Compiled into the editor tests.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Editor.Tests
{
	public class TelnetGeraet : IDisposable
	{
		private readonly TcpListener _listener;
		private readonly string _wurzel, _benutzer, _passwort;
		private readonly List<Process> _programme = new List<Process>();

		// Jede Befehlszeile nach der Anmeldung, in der Reihenfolge des Eingangs.
		public readonly List<string> Befehle = new List<string>();

		public TelnetGeraet(string wurzel, string benutzer, string passwort, int port = 23)
		{
			_wurzel = wurzel;
			_benutzer = benutzer;
			_passwort = passwort;
			_listener = new TcpListener(IPAddress.Loopback, port);
			_listener.Start();
			new Thread(Annehmen) { IsBackground = true }.Start();
		}

		private void Annehmen()
		{
			try
			{
				while (true)
				{
					TcpClient c = _listener.AcceptTcpClient();
					new Thread(() => Sitzung(c)) { IsBackground = true }.Start();
				}
			}
			catch (SocketException) { }
			catch (ObjectDisposedException) { }
		}

		private void Sitzung(TcpClient c)
		{
			try
			{
				using (c)
				using (NetworkStream s = c.GetStream())
				{
					StreamReader r = new StreamReader(s, Encoding.ASCII);
					StreamWriter w = new StreamWriter(s, Encoding.ASCII) { AutoFlush = true };
					w.Write("Welcome to the Telnet Service\r\n\r\nLogin: ");
					while (true)
					{
						string benutzer = r.ReadLine();
						w.Write("\r\nPassword: ");
						string passwort = r.ReadLine();
						if (benutzer == null || passwort == null) return;
						if (benutzer == _benutzer && passwort == _passwort) break;
						w.Write("\r\nLogin failed.\r\n\r\nLogin: ");
					}
					w.Write("\r\n\\> ");
					string zeile;
					while ((zeile = r.ReadLine()) != null)
					{
						zeile = zeile.Trim();
						lock (Befehle) Befehle.Add(zeile);
						if (string.Equals(zeile, "dir", StringComparison.OrdinalIgnoreCase))
							foreach (string d in Directory.GetDirectories(_wurzel))
								w.Write(" " + Path.GetFileName(d) + "    <DIR>\r\n");
						else if (zeile.StartsWith("start ", StringComparison.OrdinalIgnoreCase))
							w.Write(Starten(zeile.Substring(6).Trim().Trim('"')));
						w.Write("\r\n\\> ");
					}
				}
			}
			catch (IOException) { }
		}

		// Startet \Ordner\Programm des Geräts; gibt die Meldung der Shell zurück.
		private string Starten(string gerätePfad)
		{
			string datei = _wurzel;
			foreach (string teil in gerätePfad.Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries))
			{
				string treffer = Directory.Exists(datei) ? Directory.GetFileSystemEntries(datei).FirstOrDefault(e => string.Equals(Path.GetFileName(e), teil, StringComparison.OrdinalIgnoreCase)) : null;
				if (treffer == null) return "The system cannot find the file specified.\r\n";
				datei = treffer;
			}
			if (!File.Exists(datei)) return "The system cannot find the file specified.\r\n";
			ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + datei + "\"") { UseShellExecute = false, WorkingDirectory = Path.GetDirectoryName(datei) };
			lock (_programme) _programme.Add(Process.Start(psi));
			return string.Empty;
		}

		public void Dispose()
		{
			_listener.Stop();
			lock (_programme)
				foreach (Process p in _programme)
					if (!p.HasExited) p.Kill();
		}
	}
}
