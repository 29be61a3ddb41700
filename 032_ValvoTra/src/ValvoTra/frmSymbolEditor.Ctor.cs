/*
 * Prepares the symbol editor for one file: it keeps the path, its extension and the group data,
 * hooks the form events, builds the controls, resets zoom, undo, redo and point state, and then
 * loads the image.
 */
using System.IO;
using System.Windows.Forms;

namespace ValvoTra
{
    public partial class frmSymbolEditor : Form
    {
        // Bearbeitet das Symbol in der Datei pfad (Gruppe gruppe, Nummer nr der Gruppe gruppenName).
        public frmSymbolEditor(string pfad, int gruppe, int nr, string gruppenName)
        {
            _path = pfad;
            _fileExt = Path.GetExtension(pfad);
            _gr = gruppe;
            _nr = nr;
            _groupName = gruppenName;
            Load += frmSymbolEditor_Load;
            FormClosing += frmSymbolEditor_FormClosing;
            HelpRequested += frmSymbolEditor_HelpRequested;
            Resize += frmSymbolEditor_Resize;
            InitializeComponent();
            AddColorHandlers();
            // A factor of 1 is the unzoomed scale, where pasted images keep their own size.
            _zoomfactor = 1;
            _UndoStack = new System.Collections.Stack();
            _RedoStack = new System.Collections.Stack();
            _pointList = new System.Collections.Generic.List<System.Drawing.Point>();
            LoadImage(pfad, true);
        }
    }
}
