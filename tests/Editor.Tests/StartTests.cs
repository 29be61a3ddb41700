using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using Xunit;

namespace Editor.Tests
{
	public class StartTests
	{
		// Der Start wie im Programm: das Startfenster ruft GlobalFile.Main, das Hauptfenster öffnet
		// (MDI_Load) seine übersetzten Menüs und die angedockten Fenster.
		[Fact]
		public void Start_zeigt_Hauptfenster_mit_Menues_und_Andockfenstern()
		{
			string menü = null;
			string[] angedockt = null;
			Exception fehler = null;
			Thread t = new Thread(() =>
			{
				try
				{
					System.Windows.Forms.Timer prüfen = new System.Windows.Forms.Timer { Interval = 500 };
					int runden = 0;
					prüfen.Tick += (s, e) =>
					{
						ValvoTra.frmMain main = Application.OpenForms.OfType<ValvoTra.frmMain>().FirstOrDefault();
						// MDI_Load zeigt zuletzt das Eigenschaftenfenster an; danach ist der Start fertig.
						if (main == null || !main.Visible || !main.dockPanel.Contents.OfType<ValvoTra.frmProperties>().Any())
						{
							if (++runden > 120) { prüfen.Stop(); Application.ExitThread(); }
							return;
						}
						prüfen.Stop();
						menü = main.MainMenuStrip != null ? main.MainMenuStrip.Items[0].Text : main.Controls.OfType<MenuStrip>().First().Items[0].Text;
						angedockt = main.dockPanel.Contents.Cast<DockContent>().Where(c => c.DockState == DockState.DockLeft || c.DockState == DockState.DockRight).Select(c => c.GetType().Name).ToArray();
						main.BeginInvoke(new Action(main.Close));
					};
					prüfen.Start();
					Application.Run(new ValvoTra.frmSplash());
				}
				catch (Exception ex)
				{
					fehler = ex;
				}
			});
			t.SetApartmentState(ApartmentState.STA);
			t.Start();
			Assert.True(t.Join(TimeSpan.FromMinutes(2)), "Editor did not end");
			Assert.Null(fehler);
			Assert.Equal("Projekt", menü);
			Assert.Contains("frmProperties", angedockt);
			Assert.Contains("frmPictureListe", angedockt);
			Assert.Contains("frm_ProjectTreeview", angedockt);
		}
	}
}
