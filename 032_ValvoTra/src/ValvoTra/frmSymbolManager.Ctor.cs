/*
 * Builds the symbol manager form: it keeps the selection mode, the preselected symbol and the two
 * symbol roots, then wires the form events. It backs the group and symbol grids with DataTables.
 * The two symbol grids are built here in code, with one shared setup, and bound to their tables.
 */
using System.Data;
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
            _projectSymbolPath = GlobalFile.SymbolPath;
            // These roots are later extended with a two-digit group folder and a two-digit symbol
            // number.
            _callaroSymbolPath = System.IO.Path.Combine(GlobalFile.AppPath, "VisSymbo");
            Load += frmSymbolManager_Load;
            FormClosing += frmSymbolManager_FormClosing;
            HelpRequested += frmSymbolManager_HelpRequested;
            KeyPress += frmSymbolManager_KeyPress;
            Resize += frmSymbolManager_Resize;
            InitializeComponent();
            // Gruppennamen und Symbole (10 x 10) stehen in Tabellen; die Symbolraster liegen rechts der Gruppen.
            _dtCALLAROGroups = new DataTable();
            _dtProjectGroups = new DataTable();
            _dtCALLAROSymbols = new DataTable();
            _dtProjectSymbols = new DataTable();
            foreach (DataTable dt in new[] { _dtCALLAROGroups, _dtProjectGroups })
                dt.Columns.Add("GroupName", typeof(string));
            // Ten image columns make the symbol number row * 10 + column, so row 3, column 4 is
            // symbol 34.
            foreach (DataTable dt in new[] { _dtCALLAROSymbols, _dtProjectSymbols })
                for (int i = 0; i <= 9; i++)
                    dt.Columns.Add("Column_" + i, typeof(Image));
            dgvCALLAROGroups.DataSource = _dtCALLAROGroups;
            dgvProjectGroups.DataSource = _dtProjectGroups;
            // This must run after InitializeComponent, which creates the split panels and conMenu,
            // and after _selectionMode is set, because Symbolraster reads it.
            dgvCALLAROSymbols = Symbolraster(splitCALLAROSymbols.Panel2, _dtCALLAROSymbols, "dgvCALLAROSymbols");
            dgvProjectSymbols = Symbolraster(splitProjectSymbols.Panel2, _dtProjectSymbols, "dgvProjectSymbols");
        }

        private DragDropDataGridView Symbolraster(Control ort, DataTable dt, string name)
        {
            // The grid gets the inverse of selection mode, so a grid opened for picking is built
            // with false.
            DragDropDataGridView dgv = new DragDropDataGridView(!_selectionMode);
            dgv.Name = name;
            dgv.Dock = DockStyle.Fill;
            dgv.AllowUserToAddRows = false;
            dgv.AllowUserToDeleteRows = false;
            dgv.AllowUserToResizeColumns = false;
            dgv.AllowUserToResizeRows = false;
            dgv.ColumnHeadersVisible = false;
            dgv.RowHeadersVisible = false;
            dgv.ReadOnly = true;
            dgv.ContextMenuStrip = conMenu;
            dgv.DefaultCellStyle.NullValue = null;
            ort.Controls.Add(dgv);
            dgv.DataSource = dt;
            return dgv;
        }
    }
}
