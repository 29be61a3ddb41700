/*
 * MenuStrip that, on window message 33, takes keyboard focus if it can and lacks it, then passes
 * the message on to normal processing.
 */
using System.Windows.Forms;

namespace ValvoTra { 
    public class LanneTecMenuStrip : MenuStrip {

        public LanneTecMenuStrip() { 
            // empty menu constructor
        }

        protected override void WndProc(ref Message m) {
            const int WM_ACTIVATE = 33;
            if (m.Msg == WM_ACTIVATE == true && this.CanFocus && !this.Focused) {
                this.Focus();
            }
            base.WndProc(ref m);
        }
    }
}
