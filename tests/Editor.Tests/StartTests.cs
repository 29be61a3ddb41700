using System.Linq;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using Xunit;
using static Editor.Tests.Editor;

namespace Editor.Tests
{
	public class StartTests
	{
		// Der Start wie im Programm (ohne Befehlszeile): das Startfenster ruft GlobalFile.Main, das
		// Hauptfenster zeigt in MDI_Load die übersetzten Menüs und die angedockten Fenster.
		[Fact]
		public void Start_zeigt_Hauptfenster_mit_Menues_und_Andockfenstern()
		{
			Getrennt(ordner =>
			{
				string menü = ImFenster(() => Alle(Haupt).OfType<MenuStrip>().First().Items[0].Text);
				Assert.True(menü == "&Projekt" || menü == "Projekt", menü);
				var andock = ImFenster(() => Haupt.dockPanel.Contents.OfType<DockContent>().Select(c => c.GetType().Name + " " + c.DockState).ToArray());
				Assert.Contains("frmProperties DockRight", andock);
				Assert.Contains("frmPictureListe DockLeft", andock);
				Assert.Contains("frm_ProjectTreeview DockLeft", andock);
			}, mitProjekt: false);
		}

		// Projekt öffnen (wie nach Projekt -> Öffnen): das Beispielprojekt der Laufzeit zeigt sein
		// Startbild mit den Feldern aus FELDB001.
		[Fact]
		public void Projekt_oeffnen_zeigt_Startbild_mit_Feldern()
		{
			Getrennt(ordner =>
			{
				var bild = ImFenster(() => Haupt.dockPanel.Documents.OfType<ValvoTra.FrmBild>().First());
				Assert.Equal("Start[0001]", ImFenster(() => bild.TabText));
				Assert.True(ImFenster(() => bild.MyPicture.Controls.OfType<ValvoTra.Feld>().Count()) > 0);
			});
		}
	}
}
