using System.Drawing;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmSymbolManager : Form
    {
        /// <summary>
        /// Symbolverwaltung; als Auswahl (auswahl = true) mit dem Symbol gruppe/nr vorgewählt,
        /// das selectedsymbol danach liefert (X Gruppe, Y Nummer).
        /// </summary>
        public frmSymbolManager(bool auswahl, int gruppe, int nr)
        {
            _selectionMode = auswahl;
            _selectedsymbol = new Point(gruppe, nr);
            Load += frmSymbolManager_Load;
            FormClosing += frmSymbolManager_FormClosing;
            HelpRequested += frmSymbolManager_HelpRequested;
            KeyPress += frmSymbolManager_KeyPress;
            Resize += frmSymbolManager_Resize;
            InitializeComponent();
        }
    }
}
