using System.Windows.Forms;

namespace ValvoTra {
    // Werkzeugleiste wie LanneTecMenuStrip: ein Klick in ein inaktives Fenster erreicht die Leiste.
    public class LanneTecToolStrip : ToolStrip {

        protected override void WndProc(ref Message m) {
            const int WM_ACTIVATE = 33;
            if (m.Msg == WM_ACTIVATE && this.CanFocus && !this.Focused) {
                this.Focus();
            }
            base.WndProc(ref m);
        }
    }

    // Menüeintrag der Layer-Menüs.
    public class LanneTecToolStripMenuItem : ToolStripMenuItem {
    }
}
