/*
 * Runs the shortcut tool in a fresh folder and checks which .lnk files it makes or removes and
 * where they point. Ziel reads the target path straight from a link's bytes. Vorbereiten builds
 * the app, menu and desk folders that the tool's argument names relative to the working directory.
 */
using System;
using System.IO;
using System.Text;
using Xunit;

namespace Tools.CSharp.Tests
{
	// CreateShortcut takes "lock/AppDir/lnkDir/DesktopDir" with "/" between the fields, so the
	// tests give folder names relative to the working directory.
	public class CreateShortcutTests
	{
		private static string Ziel(string Lnk)
		{
			// The shell link's local base path: link info at 76, its offset field at +16.
			byte[] b = File.ReadAllBytes(Lnk);
			int Info = 0x4C;
			// Example: if the four bytes at 92 hold 28, the path starts at byte 104 and runs up to
			// the first zero byte. Without a zero byte, IndexOf gives -1 and GetString throws.
			int Start = Info + BitConverter.ToInt32(b, Info + 16);
			return Encoding.Default.GetString(b, Start, Array.IndexOf(b, (byte)0, Start) - Start);
		}

		private static string Vorbereiten()
		{
			string Ordner = Programm.NeuerOrdner();
			Directory.CreateDirectory(Path.Combine(Ordner, "app"));
			Directory.CreateDirectory(Path.Combine(Ordner, "menu", "CALLARO"));
			Directory.CreateDirectory(Path.Combine(Ordner, "desk"));
			return Ordner;
		}

		[Fact]
		public void Anlegen_SchreibtStartmenueUndDesktopVerknuepfungen()
		{
			string Ordner = Vorbereiten();
			var r = Programm.Starten("CreateShortcut.exe", "SoftLock/app/menu/desk", Ordner);

			Assert.Equal("", r.Fehler);
			Assert.Equal(4, Directory.GetFiles(Path.Combine(Ordner, "menu", "CALLARO"), "*.lnk").Length);
			// The expected target is relative, as the argument gave it, so the tool stores the
			// path without resolving it.
			Assert.Equal(Path.Combine("app", "VOKSERVER.Exe"), Ziel(Path.Combine(Ordner, "menu", "CALLARO", "CALLARO Server-RT.lnk")));
			Assert.Equal(Path.Combine("app", "CALLARO_Editor.exe"), Ziel(Path.Combine(Ordner, "desk", "CALLARO Editor.lnk")));
		}

		[Fact]
		public void Anlegen_OhneCALLAROOrdner_NurDesktop()
		{
			string Ordner = Vorbereiten();
			Directory.Delete(Path.Combine(Ordner, "menu", "CALLARO"));
			var r = Programm.Starten("CreateShortcut.exe", "SoftLock/app/menu/desk", Ordner);

			// Without the menu folder, the tool reports an error but still writes the desktop
			// link.
			Assert.Contains("folder does not exist", r.Fehler);
			Assert.True(File.Exists(Path.Combine(Ordner, "desk", "CALLARO Editor.lnk")));
		}

		[Fact]
		public void Loeschen_EntferntOrdnerUndDesktopVerknuepfung()
		{
			string Ordner = Vorbereiten();
			Programm.Starten("CreateShortcut.exe", "SoftLock/app/menu/desk", Ordner);
			var r = Programm.Starten("CreateShortcut.exe", "delete/menu/desk", Ordner);

			Assert.Equal("", r.Fehler);
			Assert.False(Directory.Exists(Path.Combine(Ordner, "menu", "CALLARO")));
			Assert.False(File.Exists(Path.Combine(Ordner, "desk", "CALLARO Editor.lnk")));
		}
	}
}
