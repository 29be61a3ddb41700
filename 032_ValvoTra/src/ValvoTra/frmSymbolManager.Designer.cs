namespace ValvoTra
{
    public partial class frmSymbolManager : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox _grpCALLAROSymbols;
        private System.Windows.Forms.DataGridView _dgvCALLAROGroups;
        private System.Windows.Forms.GroupBox _grpProjectSymbols;
        private System.Windows.Forms.DataGridView _dgvProjectGroups;
        private System.Windows.Forms.Button _btnOK;
        private System.Windows.Forms.SplitContainer _splitContainer;
        private System.Windows.Forms.Panel _pnlTrash;
        private System.Windows.Forms.SplitContainer _splitCALLAROSymbols;
        private System.Windows.Forms.SplitContainer _splitProjectSymbols;
        private System.Windows.Forms.Button _btnCALLAROSymbols;
        private System.Windows.Forms.ContextMenuStrip _conMenu;
        private System.Windows.Forms.ToolStripMenuItem _conCopy;
        private System.Windows.Forms.ToolStripMenuItem _conCut;
        private System.Windows.Forms.ToolStripMenuItem _conPaste;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem _conColor;
        private System.Windows.Forms.ToolStripMenuItem _conDelete;
        private System.Windows.Forms.ToolStripMenuItem _conEdit;
        private System.Windows.Forms.ToolStripMenuItem _conEditDefaultApp;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator2;
        private System.Windows.Forms.ComboBox _cmbProjects;
        private System.Windows.Forms.Button _btnCALLARODown;
        private System.Windows.Forms.Button _btnCALLAROUp;
        private System.Windows.Forms.Button _btnProjectDown;
        private System.Windows.Forms.Button _btnProjectUp;
        private System.Windows.Forms.SplitContainer _spltCALLARO;
        private System.Windows.Forms.SplitContainer _spltProject;
        private System.Drawing.Printing.PrintDocument _Document;
        private System.Windows.Forms.ToolStripMenuItem _BtnPrintToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _FrmSymbolsCheckSymbolsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _InOrignalgrößeAnzeigenToolStripMenuItem;
        private System.Windows.Forms.Label _LblProject;
        private System.Windows.Forms.Panel _Panel1;
        private System.DirectoryServices.DirectoryEntry _DirectoryEntry1;
        private System.DirectoryServices.DirectoryEntry _DirectoryEntry2;
        private System.Windows.Forms.Button _BtnSymbolOrdner;
        private static bool CALLAROSymbolsCollapsed;
        private static bool CALLAROSymbolsCollapsedSelection;
        private bool b_SymbolPreview;
        private DragDropDataGridView _MySymbolExplorer;
        private DragDropDataGridView _dgvProjectSymbols;
        private DragDropDataGridView _dgvCALLAROSymbols;
        private string _projectSymbolPath;
        private string _callaroSymbolPath;
        private System.Data.DataTable _dtCALLAROGroups;
        private System.Data.DataTable _dtProjectGroups;
        private System.Data.DataTable _dtCALLAROSymbols;
        private System.Data.DataTable _dtProjectSymbols;
        private int _lastDragCol;
        private int _lastDragRow;
        private int _cellSize;
        private System.Drawing.Point _selectedsymbol;
        private bool _cutFlag;
        private DragDropDataGridView _copySourceDGV;
        private System.Collections.Generic.List<int> _usedGroups;
        private bool[] _callaroGroupStatus;
        private bool[] _projectGroupStatus;
        private System.Drawing.Color[] _callaroGroupColors;
        private System.Drawing.Color[] _projectGroupColors;
        private bool _selectionMode;

        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }
    }
}
