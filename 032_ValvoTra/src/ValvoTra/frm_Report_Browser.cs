/*
 * Dialog for choosing an RDLC report from a folder, previewing it and linking each report data set
 * to a data source, with the export settings and links kept in an INI-style text file. On load it
 * translates the texts, reads the field lists of the project's database connections into
 * DB_DS_List, lists the *.rdlc files of ReportPfad, preselects ReportName and then restores the
 * settings from IniDatei. Choosing a report shows its preview image, parses the report's data sets
 * and fields from the RDLC text into RP_DS_List and the data-table grid, and fills the parameter
 * grid with report parameters plus fixed dt.link_ and sys.* entries. Clicks in the LINK and
 * LINK-field columns open pickers whose result is written back into the grid, and OK writes export
 * path, name, type and every grid row to the INI file. Selected parameter rows can be dragged out
 * as semicolon-separated VDF_INSERT records. ReportPfad and IniDatei must be set before the form
 * is shown, because the load handler reads both.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using FirebirdSql.Data.FirebirdClient;
using MySql.Data.MySqlClient;
using System.Data.SqlClient;

using Microsoft.Reporting.WinForms;
namespace ValvoTra
{
    [DesignerGenerated()]
    public partial class frm_Report_Browser : Form
    {
        /// <summary>
        /// Hooks Load and FormClosing before InitializeComponent runs, and creates the folder
        /// dialog here because InitializeComponent does not. InitializeComponent assigns every
        /// control through the properties below, and the setters of those properties attach the
        /// event handlers, so the controls are wired as soon as that call returns.
        /// </summary>
        public frm_Report_Browser()
        {
            Load += new EventHandler(Form1_Load);
            FormClosing += new FormClosingEventHandler(frm_Report_Browser_FormClosing);
            fbdFolder = new FolderBrowserDialog();
            InitializeComponent();
        }

        //Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The finally block makes the base Form release its own resources even when disposing
            // the component container throws.
            try
            {
                if (disposing && components is object)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Owns the context menu and the timer, since InitializeComponent passes it to both
        /// constructors; Dispose releases it together with them.
        /// </summary>
        private IContainer components;
        /// <summary>
        /// Backing fields of the designer controls. The shown code reaches each of them only
        /// through the property of the same name without the leading underscore, so every
        /// assignment passes through the setter that attaches the handlers.
        /// </summary>
        private DataGridView _DGV_Parameter;
        private PictureBox _PictureBox1;
        private TextBox _TB_exportPath;
        private Label _Label3;
        private TabControl _TabControl1;
        private TabPage _TP_Vorschau;
        private TabPage _TP_Parameter;
        private TabPage _TP_DataTable;
        private DataGridView _DGV_DataTable;
        private TabPage _TP_settings;
        private TextBox _TB_exportName;
        private Label _Label4;
        private ListBox _ListBox1;
        private Button _btnCancel;
        private Button _btnOK;
        private ComboBox _cb_exportType;
        private Label _Label5;
        private ContextMenuStrip _ContextMenuStrip1;
        private ToolStripMenuItem _FrmRDLCBrowserEditwithNotepadToolStripMenuItem;
        private ToolStripMenuItem _FrmRDLCBrowserEditwithVSToolStripMenuItem;
        private Timer _Timer1;
        private Button _Button1;
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn _Column1;
        private DataGridViewTextBoxColumn _Column2;
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn3;
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn4;
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn5;
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn6;
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn7;
        private Button _btnProject;
        private DataGridViewTextBoxColumn _Column3;
        private DataGridViewTextBoxColumn _Column6;
        private DataGridViewTextBoxColumn _Column4;
        private DataGridViewTextBoxColumn _Column7;
        private DataGridViewTextBoxColumn _Column5;
        private FolderBrowserDialog _fbdFolder;

        /// <summary>
        /// Pattern shared by every control property that carries handlers: the setter builds
        /// lambdas for its handlers, runs -= on the previous control and += on the new one, then
        /// stores the new control. For this grid, CellMouseUp on the header row reapplies the row
        /// stripes and MouseDown starts the drag of the selected parameters.
        /// MethodImplOptions.Synchronized makes the setter take a lock on the form instance while
        /// it runs.
        /// </summary>
        internal virtual DataGridView DGV_Parameter
        {
            get
            {
                return _DGV_Parameter;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DataGridViewCellMouseEventHandler value1 = (sender, e) => DGV_Parameter_CellMouseUp(sender, e);
                MouseEventHandler value2 = (sender, e) => DGV_Parameter_MouseDown(sender, e);
                if (_DGV_Parameter != null)
                {
                    _DGV_Parameter.CellMouseUp -= value1;
                    _DGV_Parameter.MouseDown -= value2;
                }

                _DGV_Parameter = value;
                if (_DGV_Parameter != null)
                {
                    _DGV_Parameter.CellMouseUp += value1;
                    _DGV_Parameter.MouseDown += value2;
                }
            }
        }

        /// <summary>
        /// Properties like this one only store the control and attach no handler.
        /// </summary>
        internal virtual PictureBox PictureBox1
        {
            get
            {
                return _PictureBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBox1 = value;
            }
        }

        internal virtual TextBox TB_exportPath
        {
            get
            {
                return _TB_exportPath;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TB_exportPath = value;
            }
        }

        internal virtual Label Label3
        {
            get
            {
                return _Label3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label3 = value;
            }
        }

        internal virtual TabControl TabControl1
        {
            get
            {
                return _TabControl1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TabControl1 = value;
            }
        }

        internal virtual TabPage TP_Vorschau
        {
            get
            {
                return _TP_Vorschau;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TP_Vorschau = value;
            }
        }

        internal virtual TabPage TP_Parameter
        {
            get
            {
                return _TP_Parameter;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TP_Parameter = value;
            }
        }

        internal virtual TabPage TP_DataTable
        {
            get
            {
                return _TP_DataTable;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TP_DataTable = value;
            }
        }

        /// <summary>
        /// CellMouseDown opens the link pickers for columns 1 and 3; CellMouseUp on the header row
        /// reapplies the stripes after a sort.
        /// </summary>
        internal virtual DataGridView DGV_DataTable
        {
            get
            {
                return _DGV_DataTable;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DataGridViewCellMouseEventHandler value1 = (sender, e) => DGV_DataTable_CellMouseDown(sender, e);
                DataGridViewCellMouseEventHandler value2 = (sender, e) => DGV_DataTable_CellMouseUp(sender, e);
                if (_DGV_DataTable != null)
                {
                    _DGV_DataTable.CellMouseDown -= value1;
                    _DGV_DataTable.CellMouseUp -= value2;
                }

                _DGV_DataTable = value;
                if (_DGV_DataTable != null)
                {
                    _DGV_DataTable.CellMouseDown += value1;
                    _DGV_DataTable.CellMouseUp += value2;
                }
            }
        }

        internal virtual TabPage TP_settings
        {
            get
            {
                return _TP_settings;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TP_settings = value;
            }
        }

        internal virtual TextBox TB_exportName
        {
            get
            {
                return _TB_exportName;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TB_exportName = value;
            }
        }

        internal virtual Label Label4
        {
            get
            {
                return _Label4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label4 = value;
            }
        }

        /// <summary>
        /// A selection change loads the chosen report; a right mouse press opens the context menu
        /// for editing the report file.
        /// </summary>
        internal virtual ListBox ListBox1
        {
            get
            {
                return _ListBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = (sender, e) => ListBox1_SelectedIndexChanged(sender, e);
                MouseEventHandler value2 = (sender, e) => ListBox1_MouseDown(sender, e);
                if (_ListBox1 != null)
                {
                    _ListBox1.SelectedIndexChanged -= value1;
                    _ListBox1.MouseDown -= value2;
                }

                _ListBox1 = value;
                if (_ListBox1 != null)
                {
                    _ListBox1.SelectedIndexChanged += value1;
                    _ListBox1.MouseDown += value2;
                }
            }
        }

        /// <summary>
        /// Closes without writing the INI file; the designer also gives this button
        /// DialogResult.Cancel.
        /// </summary>
        internal virtual Button btnCancel
        {
            get
            {
                return _btnCancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = (sender, e) => btnCancel_Click(sender, e);
                if (_btnCancel != null)
                {
                    _btnCancel.Click -= value1;
                }

                _btnCancel = value;
                if (_btnCancel != null)
                {
                    _btnCancel.Click += value1;
                }
            }
        }

        /// <summary>
        /// Writes the INI file and closes; the designer gives this button DialogResult.OK, which is
        /// what a modal caller receives.
        /// </summary>
        internal virtual Button btnOK
        {
            get
            {
                return _btnOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = (sender, e) => btnOK_Click(sender, e);
                if (_btnOK != null)
                {
                    _btnOK.Click -= value1;
                }

                _btnOK = value;
                if (_btnOK != null)
                {
                    _btnOK.Click += value1;
                }
            }
        }

        /// <summary>
        /// Every selection change copies the shown, translated text into exportType, which
        /// Write_INI stores under the Type key.
        /// </summary>
        internal virtual ComboBox cb_exportType
        {
            get
            {
                return _cb_exportType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = (sender, e) => cb_exportType_SelectedIndexChanged(sender, e);
                if (_cb_exportType != null)
                {
                    _cb_exportType.SelectedIndexChanged -= value1;
                }

                _cb_exportType = value;
                if (_cb_exportType != null)
                {
                    _cb_exportType.SelectedIndexChanged += value1;
                }
            }
        }

        internal virtual Label Label5
        {
            get
            {
                return _Label5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label5 = value;
            }
        }

        internal virtual ContextMenuStrip ContextMenuStrip1
        {
            get
            {
                return _ContextMenuStrip1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ContextMenuStrip1 = value;
            }
        }

        internal virtual ToolStripMenuItem FrmRDLCBrowserEditwithNotepadToolStripMenuItem
        {
            get
            {
                return _FrmRDLCBrowserEditwithNotepadToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = (sender, e) => FrmRDLCBrowserEditwithNotepadToolStripMenuItem_Click(sender, e);
                if (_FrmRDLCBrowserEditwithNotepadToolStripMenuItem != null)
                {
                    _FrmRDLCBrowserEditwithNotepadToolStripMenuItem.Click -= value1;
                }

                _FrmRDLCBrowserEditwithNotepadToolStripMenuItem = value;
                if (_FrmRDLCBrowserEditwithNotepadToolStripMenuItem != null)
                {
                    _FrmRDLCBrowserEditwithNotepadToolStripMenuItem.Click += value1;
                }
            }
        }

        internal virtual ToolStripMenuItem FrmRDLCBrowserEditwithVSToolStripMenuItem
        {
            get
            {
                return _FrmRDLCBrowserEditwithVSToolStripMenuItem;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = (sender, e) => FrmRDLCBrowserEditwithVSToolStripMenuItem_Click(sender, e);
                if (_FrmRDLCBrowserEditwithVSToolStripMenuItem != null)
                {
                    _FrmRDLCBrowserEditwithVSToolStripMenuItem.Click -= value1;
                }

                _FrmRDLCBrowserEditwithVSToolStripMenuItem = value;
                if (_FrmRDLCBrowserEditwithVSToolStripMenuItem != null)
                {
                    _FrmRDLCBrowserEditwithVSToolStripMenuItem.Click += value1;
                }
            }
        }

        /// <summary>
        /// LoadReportParameterSettings enables the timer; its Tick handler disables it again, so
        /// each arming yields one deferred recolour and column resize.
        /// </summary>
        internal virtual Timer Timer1
        {
            get
            {
                return _Timer1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = (sender, e) => Timer1_Tick(sender, e);
                if (_Timer1 != null)
                {
                    _Timer1.Tick -= value1;
                }

                _Timer1 = value;
                if (_Timer1 != null)
                {
                    _Timer1.Tick += value1;
                }
            }
        }

        /// <summary>
        /// The button that selects all rows of the parameter grid.
        /// </summary>
        internal virtual Button Button1
        {
            get
            {
                return _Button1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = (sender, e) => Button1_Click(sender, e);
                if (_Button1 != null)
                {
                    _Button1.Click -= value1;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += value1;
                }
            }
        }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn1
        {
            get
            {
                return _DataGridViewTextBoxColumn1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn1 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn2
        {
            get
            {
                return _DataGridViewTextBoxColumn2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn2 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn Column1
        {
            get
            {
                return _Column1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Column1 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn Column2
        {
            get
            {
                return _Column2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Column2 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn3
        {
            get
            {
                return _DataGridViewTextBoxColumn3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn3 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn4
        {
            get
            {
                return _DataGridViewTextBoxColumn4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn4 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn5
        {
            get
            {
                return _DataGridViewTextBoxColumn5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn5 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn6
        {
            get
            {
                return _DataGridViewTextBoxColumn6;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn6 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn DataGridViewTextBoxColumn7
        {
            get
            {
                return _DataGridViewTextBoxColumn7;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DataGridViewTextBoxColumn7 = value;
            }
        }

        /// <summary>
        /// Opens the folder dialog that fills the export path box.
        /// </summary>
        internal virtual Button btnProject
        {
            get
            {
                return _btnProject;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = (sender, e) => btnProject_Click(sender, e);
                if (_btnProject != null)
                {
                    _btnProject.Click -= value1;
                }

                _btnProject = value;
                if (_btnProject != null)
                {
                    _btnProject.Click += value1;
                }
            }
        }

        internal virtual DataGridViewTextBoxColumn Column3
        {
            get
            {
                return _Column3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Column3 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn Column6
        {
            get
            {
                return _Column6;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Column6 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn Column4
        {
            get
            {
                return _Column4;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Column4 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn Column7
        {
            get
            {
                return _Column7;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Column7 = value;
            }
        }

        internal virtual DataGridViewTextBoxColumn Column5
        {
            get
            {
                return _Column5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Column5 = value;
            }
        }

        /// <summary>
        /// Created in the constructor and used only by btnProject_Click.
        /// </summary>
        internal virtual FolderBrowserDialog fbdFolder
        {
            get
            {
                return _fbdFolder;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _fbdFolder = value;
            }
        }

        /// <summary>
        /// Folder holding the .rdlc files and the optional preview images name.png and
        /// NoPreview.png, set through ReportPfad. Form1_Load passes it to Directory.GetFiles
        /// without a try block, so an empty or missing folder makes the load handler throw.
        /// </summary>
        private string Path = "";
        /// <summary>
        /// File that Load_INI reads and Write_INI overwrites, set through IniDatei. A missing file
        /// only leaves the settings blank, because Load_INI swallows the error.
        /// </summary>
        private string INIPath = "";
        /// <summary>
        /// Channel number written as the last field of every drag record that SetSelectedData
        /// builds.
        /// </summary>
        private int m_KanalNR = 0;
        /// <summary>
        /// Mode 2 locks the list on the preselected report, opens the Parameters tab and calls back
        /// into frmVDFGruppe on closing; the shown code compares this value only with 2.
        /// </summary>
        private int m_Modus = 0;
        private string exportReportName = "CALLARO_Report_[DATE]";
        /// <summary>
        /// Report object of the selected file, replaced on each selection by LoadReportSettings; it
        /// stays null until a report has been chosen.
        /// </summary>
        private LocalReport thisLocalReport;
        private bool Var_showDBZuordnung = false;
        /// <summary>
        /// File name without extension of the selected list entry; ReportName reads and writes this
        /// same field.
        /// </summary>
        private string SelectedReport = "";
        public string Eintrag;
        /// <summary>
        /// Translated display text of the chosen export type, as shown in cb_exportType, not a
        /// fixed code.
        /// </summary>
        private string exportType = "";

        private enum Intervall
        {
            Max = 0,
            sek1,
            sek5,
            sek10,
            sek30,
            min1,
            min5,
            min10,
            min30,
            min60
        }

        private enum Modus_Lesen
        {
            Zyklisch = 0,
            StartBildbezogen,
            Ereignis,
            Fifo,
            NurSchreiben,
            Schreiben1Lesen,
            DDE,
            BildbezZyklisch,
            BildbezZyklischIndex
        }

        private enum VAR_Typ
        {
            VDFAbsolut = 0,
            Bool,
            ByteV,
            Int,
            DInt,
            Real,
            StringV,
            Word,
            Array
        }

        public int Modus
        {
            get
            {
                return m_Modus;
            }

            set
            {
                m_Modus = value;
            }
        }

        /// <summary>
        /// Read during load to preselect a report by exact, case-sensitive match on the trimmed
        /// name; after OK it holds the report that was chosen.
        /// </summary>
        public string ReportName
        {
            get
            {
                return SelectedReport;
            }

            set
            {
                SelectedReport = value;
            }
        }

        public string ReportPfad
        {
            get
            {
                return Path;
            }

            set
            {
                Path = value;
            }
        }

        public string IniDatei
        {
            get
            {
                return INIPath;
            }

            set
            {
                INIPath = value;
            }
        }

        /// <summary>
        /// Stored as int: the setter converts with Conversions.ToInteger, so a non-numeric string
        /// throws, and the getter returns the decimal text, for example "7".
        /// </summary>
        public string KanalNR
        {
            get
            {
                return Conversions.ToString(m_KanalNR);
            }

            set
            {
                m_KanalNR = Conversions.ToInteger(value);
            }
        }

        #region Event

        /// <summary>
        /// Runs on every close, whether through OK, Cancel or the window frame. The form state is
        /// saved first, then in mode 2 RDLC_After is called on the frmVDFGruppe instance that
        /// getInstance returns, and skipped when it returns none. btnOK_Click sets ReportName
        /// before calling Close, so the chosen report is already set when this runs.
        /// </summary>
        private void frm_Report_Browser_FormClosing(object sender, FormClosingEventArgs e)
        {
            GlobalFile.SaveFormState(this, "");
            if (Modus == 2)
            {
                var frm = frmVDFGruppe.getInstance();
                if (frm is object)
                {
                    frm.RDLC_After();
                }
            }
        }

        /// <summary>
        /// Order matters here: translation, form state, export types, database field lists, report
        /// list with preselection, then the INI file and the parameter grid. Each later step reads
        /// what an earlier one filled in.
        /// </summary>
        private void Form1_Load(object sender, EventArgs e)
        {
            // Zoom scales the preview to fit the box while keeping its aspect ratio.
            PictureBox1.SizeMode = PictureBoxSizeMode.Zoom;

            this.Text = GlobalFile.Language.GetString(this.Text);
            // Designer texts starting with '*' are language keys, and each control's Text, down to
            // five levels of nesting, goes through GetString. The deepest controls that have texts
            // are the labels on the settings page at level three (form, TabControl1, TP_settings,
            // Label3); the text boxes are passed as well while they are still empty.
            foreach (Control objControl in this.Controls)
            {
                objControl.Text = GlobalFile.Language.GetString(objControl.Text);
                foreach (Control objControl1 in objControl.Controls)
                {
                    objControl1.Text = GlobalFile.Language.GetString(objControl1.Text);
                    foreach (Control objControl2 in objControl1.Controls)
                    {
                        objControl2.Text = GlobalFile.Language.GetString(objControl2.Text);
                        foreach (Control objControl3 in objControl2.Controls)
                        {
                            objControl3.Text = GlobalFile.Language.GetString(objControl3.Text);
                            foreach (Control objControl4 in objControl3.Controls)
                            {
                                objControl4.Text = GlobalFile.Language.GetString(objControl4.Text);
                            }
                        }
                    }
                }
            }

            // Restores the saved form state after translation and before the lists are filled.
            GlobalFile.LoadFormState(this, "");
            // Seven translated entries in fixed order: PDF, PNG, XLS, DOC, XLSX, DOCX, printer.
            // Load_INI matches the stored type against these texts, so these items must be present
            // before it runs.
            cb_exportType.Items.Add(GlobalFile.Language.GetString("*frm_RDLC_exportType_PDF"));
            cb_exportType.Items.Add(GlobalFile.Language.GetString("*frm_RDLC_exportType_PNG"));
            cb_exportType.Items.Add(GlobalFile.Language.GetString("*frm_RDLC_exportType_XLS"));
            cb_exportType.Items.Add(GlobalFile.Language.GetString("*frm_RDLC_exportType_DOC"));
            cb_exportType.Items.Add(GlobalFile.Language.GetString("*frm_RDLC_exportType_XLSX"));
            cb_exportType.Items.Add(GlobalFile.Language.GetString("*frm_RDLC_exportType_DOCX"));
            cb_exportType.Items.Add(GlobalFile.Language.GetString("*frm_RDLC_exportType_PRINTER"));

            FrmRDLCBrowserEditwithNotepadToolStripMenuItem.Text = GlobalFile.Language.GetString(FrmRDLCBrowserEditwithNotepadToolStripMenuItem.Text);
            FrmRDLCBrowserEditwithVSToolStripMenuItem.Text = GlobalFile.Language.GetString(FrmRDLCBrowserEditwithVSToolStripMenuItem.Text);
            {
                // Column headers and menu items are not controls, so the loop above misses them
                // and they are translated here one by one.
                var withBlock = DGV_Parameter;
                int loopTo = unchecked((int)(withBlock.Columns.Count - 1L));
                for (int i = 0, loopTo1 = loopTo; i <= loopTo1; i++)
                    withBlock.Columns[i].HeaderText = GlobalFile.Language.GetString(withBlock.Columns[i].HeaderText);
            }

            {
                var withBlock1 = DGV_DataTable;
                int loopTo2 = unchecked((int)(withBlock1.Columns.Count - 1L));
                for (int i = 0, loopTo3 = loopTo2; i <= loopTo3; i++)
                    withBlock1.Columns[i].HeaderText = GlobalFile.Language.GetString(withBlock1.Columns[i].HeaderText);
            }

            // Fills DB_DS_List, which the LINK column picker reads. It opens one connection per
            // configured database, so loading takes longer with every connection the project
            // defines.
            GetDBConnections();
            var intSelect = -1;
            // Lists the report files; for example "C:\Reports\Daily.rdlc" appears in the list as
            // "Daily".
            var rData = Directory.GetFiles(Path, "*.rdlc");
            int l = 0;
            var loopTo4 = unchecked(rData.Length - 1);
            for (int k = l; k <= loopTo4; k++)
            {
                var tmpstr = System.IO.Path.GetFileNameWithoutExtension(rData[k]);
                ListBox1.Items.Add(tmpstr);
                // k is also the list index, because the list box is not sorted and gets every file
                // in order. The compare is binary: a ReportName of "Daily " selects "Daily" but
                // not "daily".
                if (ReportName is object && ReportName.Trim().Length > 0 && Operators.CompareString(tmpstr, ReportName.Trim(), false) == 0)
                {
                    intSelect = k;
                }
            }

            // Setting SelectedIndex raises SelectedIndexChanged, which loads the preview, the data
            // sets and the parameters of that report before the following lines run.
            if (ListBox1.Items.Count > 0 && intSelect > -1)
            {
                ListBox1.SelectedIndex = intSelect;
                // In mode 2 the Parameters tab is shown and the list is disabled, so the caller's
                // report cannot be switched.
                if (m_Modus == 2)
                {
                    TabControl1.SelectedIndex = 1;
                    ListBox1.Enabled = false;
                }
            }

            // Runs after the preselection so that its [Datatables] lines find the rows the
            // selection has just put into DGV_DataTable. With nothing preselected the grid is
            // empty and only the [Export] values are restored.
            Load_INI();
            // With no report selected thisLocalReport is still null; GetParameters then fails
            // inside its own try, and the grid holds only the sys.* rows.
            LoadReportParameterSettings();
        }

        /// <summary>
        /// Paints alternating row backgrounds by position: even rows light green (200,255,200), odd
        /// rows light yellow (255,255,200), so row 0 is green and row 1 yellow. Any exception, for
        /// example while the grid is being rebuilt, is swallowed and leaves the colours partly set.
        /// </summary>
        private void ColorGridView(ref DataGridView DGV)
        {
            try
            {
                if (DGV.Rows.Count > 0)
                {
                    int h = 0;
                    var loopTo = DGV.Rows.Count - 1;
                    for (int i = h; i <= loopTo; i++)
                    {
                        Color col;
                        // The colour depends only on the row's current position, so it has to be
                        // repainted after every sort or rebuild.
                        if (i % 2 == 0)
                        {
                            col = Color.FromArgb(200, 255, 200);
                        }
                        else
                        {
                            col = Color.FromArgb(255, 255, 200);
                        }

                        int k = 0;
                        var loopTo1 = DGV.Columns.Count - 1;
                        for (int j = k; j <= loopTo1; j++)
                            DGV[j, i].Style.BackColor = col;
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// RowIndex -1 means the header was clicked; a header click sorts the column and moves
        /// rows, so the stripes are painted again.
        /// </summary>
        private void DGV_Parameter_CellMouseUp(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex == -1)
            {
                var withBlock = DGV_Parameter;
                ColorGridView(ref withBlock);
                DGV_Parameter = withBlock;
            }
        }

        /// <summary>
        /// Handles clicks in the data-table grid, whose columns are source data set (0), LINK (1),
        /// report field name (2), LINK field name (3) and a hidden type (4). A click on column 1
        /// picks the source a data set is bound to and applies it to all rows of that data set; a
        /// click on column 3 picks the matching field inside that source for a single row. Column 0
        /// and 2 clicks do nothing.
        /// </summary>
        private void DGV_DataTable_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            Point clientPoint = default;
            // Only the left button reacts, and a click on the header row (RowIndex -1) returns at
            // once.
            if (e.Button == MouseButtons.Left)
            {
                int rID = e.RowIndex;
                if (rID < 0)
                {
                    return;
                }

                // ColumnIndex - 1 == 0 selects column 1, the LINK column.
                if (e.ColumnIndex - 1 == 0)
                {
                    // frmRListe offers the source kinds through its radio buttons; ListBox1
                    // receives the database data set names and ListBox2 is filled by FillListBox2.
                    frmRListe objform = new frmRListe();
                    objform.ListBox1.Items.Clear();
                    objform.Text = GlobalFile.Language.GetString("*frm_RDLC_Browser_DT_LINK");
                    DGV_DataTable.PointToScreen(clientPoint);
                    objform.Left = clientPoint.X + e.X;
                    objform.Top = clientPoint.Y + e.Y;
                    objform.ListBox1.Sorted = true;
                    objform.FillListBox2();
                    // Without any database field lists RadioButton1 is disabled; otherwise every
                    // data set name in DB_DS_List is added to ListBox1, which sorts them.
                    if (DB_DS_List is null || DB_DS_List.Count == 0)
                    {
                        objform.RadioButton1.Enabled = false;
                    }
                    else if (DB_DS_List is object && DB_DS_List.Count > 0)
                    {
                        int hp = 0;
                        var loopTo = DB_DS_List.Count - 1;
                        for (int i = hp; i <= loopTo; i++)
                        {
                            var ds = (MyDatatset)DB_DS_List[i];
                            objform.ListBox1.Items.Add(ds.Name);
                        }
                    }

                    // Source data set name of the clicked row. Every row with this name is one
                    // field of the same data set, and the link chosen below is applied to all of
                    // them.
                    var tmpname = DGV_DataTable[0, e.RowIndex].Value.ToString();
                    var tmpvalue = "";
                    // Current link of the row; null becomes an empty string, which leads straight
                    // to the shared dialog further down.
                    if (DGV_DataTable[1, e.RowIndex].Value is object)
                    {
                        tmpvalue = Conversions.ToString(DGV_DataTable[1, e.RowIndex].Value);
                    }

                    if (tmpvalue is object && tmpvalue.Length > 0)
                    {
                        // Links carry a prefix for their kind: "VDF@TYPE", "CSV@file",
                        // "MDB@file@table"; any other text is taken as a database data set name.
                        // For VDF the type after '@' preselects ListBox2 entry 0, 1, 2 or 3 for
                        // INT, DINT, REAL or STRING, and only when ListBox2 holds more than three
                        // items so that index 3 exists. Example: "VDF@REAL" selects entry 2.
                        if (tmpvalue.StartsWith("VDF"))
                        {
                            string[] tmpstr = Strings.Split(tmpvalue, "@");
                            if (tmpstr is object && tmpstr.Length > 1)
                            {
                                var strKlasse = tmpstr[1].Trim();
                                if (Operators.CompareString(strKlasse, "INT", false) == 0)
                                {
                                    if (objform.ListBox2.Items.Count > 3)
                                    {
                                        objform.ListBox2.SelectedIndex = 0;
                                    }
                                }
                                else if (Operators.CompareString(strKlasse, "DINT", false) == 0)
                                {
                                    if (objform.ListBox2.Items.Count > 3)
                                    {
                                        objform.ListBox2.SelectedIndex = 1;
                                    }
                                }
                                else if (Operators.CompareString(strKlasse, "REAL", false) == 0)
                                {
                                    if (objform.ListBox2.Items.Count > 3)
                                    {
                                        objform.ListBox2.SelectedIndex = 2;
                                    }
                                }
                                else if (Operators.CompareString(strKlasse, "STRING", false) == 0)
                                {
                                    if (objform.ListBox2.Items.Count > 3)
                                    {
                                        objform.ListBox2.SelectedIndex = 3;
                                    }
                                }
                            }

                            objform.RadioButton2.Checked = true;
                        }
                        else if (tmpvalue.StartsWith("CSV"))
                        {
                            // A CSV link without a part after '@' throws on tmpItem[1]; the catch
                            // leaves tbFile empty, and RadioButton3 is still checked.
                            try
                            {
                                string[] tmpItem = Strings.Split(tmpvalue, "@");
                                objform.tbFile.Text = tmpItem[1];
                            }
                            catch (Exception)
                            {
                            }

                            objform.RadioButton3.Checked = true;
                        }
                        else if (tmpvalue.StartsWith("MDB"))
                        {
                            try
                            {
                                string[] strItem = Strings.Split(tmpvalue, "@");
                                objform.tbFile.Text = strItem[1];
                                objform.tbTableName.Text = strItem[2];
                            }
                            catch (Exception)
                            {
                            }

                            objform.RadioButton3.Checked = true;
                        }
                        else
                        {
                            // Database link: the matching data set name in ListBox1 is preselected
                            // with an exact compare, then the whole dialog runs here and the
                            // method returns, so this path neither reaches the shared dialog below
                            // nor opens the field picker afterwards.
                            int h = 0;
                            var loopTo1 = objform.ListBox1.Items.Count - 1;
                            for (int i = h; i <= loopTo1; i++)
                            {
                                if (Operators.ConditionalCompareObjectEqual(tmpvalue, objform.ListBox1.Items[i], false))
                                {
                                    objform.ListBox1.SelectedIndex = i;
                                    break;
                                }
                            }

                            objform.CheckRadioButtons();
                            // Only OK with a non-empty Eintrag changes the grid; Cancel or an
                            // empty entry leaves every link as it was.
                            if (objform.ShowDialog() == DialogResult.OK && objform.Eintrag is object && objform.Eintrag.Length > 0)
                            {
                                var strKlasse = "";
                                var tmpString = objform.Eintrag;
                                if (tmpString.Length > 0)
                                {
                                    int i = 0;
                                    var loopTo2 = DGV_DataTable.Rows.Count - 1;
                                    // Applies the chosen link to every row of the clicked data
                                    // set, not only to the clicked row.
                                    for (int j = i; j <= loopTo2; j++)
                                    {
                                        if (Operators.CompareString(DGV_DataTable[0, j].Value.ToString(), tmpname, false) == 0)
                                        {
                                            // A new link, or one set where there was none,
                                            // invalidates the old link field, so column 3 is
                                            // cleared; choosing the same link again keeps it.
                                            if (DGV_DataTable[1, j].Value is null || Operators.CompareString(DGV_DataTable[1, j].Value.ToString(), "", false) == 0 || Operators.CompareString(DGV_DataTable[1, j].Value.ToString(), tmpString, false) != 0)
                                            {
                                                DGV_DataTable[3, j].Value = "";
                                            }

                                            DGV_DataTable[1, j].Value = tmpString;
                                            strKlasse = DGV_DataTable[2, j].Value.ToString();
                                            // With column 3 empty, the report field name from
                                            // column 2 is looked up in the field list of the
                                            // database data set whose name equals the new link,
                                            // and an exact match is copied over. Example: report
                                            // field "Qty" linked to data set "Prod", which has a
                                            // field "Qty", gets "Qty" as its link field.
                                            if (DGV_DataTable[3, j].Value is null || Operators.CompareString(DGV_DataTable[3, j].Value.ToString(), "", false) == 0)
                                            {
                                                int k = 0;
                                                var loopTo3 = DB_DS_List.Count - 1;
                                                for (int l = k; l <= loopTo3; l++)
                                                {
                                                    if (Operators.CompareString(tmpString, ((MyDatatset)DB_DS_List[l]).Name, false) == 0)
                                                    {
                                                        // A data set without a field list ends the search
                                                        // and leaves column 3 empty.
                                                        if (((MyDatatset)DB_DS_List[l])._list is null)
                                                        {
                                                            break;
                                                        }

                                                        int m = 0;
                                                        var loopTo4 = ((MyDatatset)DB_DS_List[l])._list.Count - 1;
                                                        for (int n = m; n <= loopTo4; n++)
                                                        {
                                                            if (Operators.CompareString(strKlasse, ((MyDatatset)DB_DS_List[l])._list[n].FieldName, false) == 0)
                                                            {
                                                                DGV_DataTable[3, j].Value = strKlasse;
                                                            }
                                                        }

                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                    }

                                    // Rebuilds the parameter grid and arms the recolour timer.
                                    LoadReportParameterSettings();
                                }

                                return;
                            }

                            return;
                        }
                    }

                    // Shared path for VDF, CSV, MDB and empty links: CheckRadioButtons runs after
                    // the preselection above and before the dialog opens.
                    objform.CheckRadioButtons();
                    if (objform.ShowDialog() == DialogResult.OK)
                    {
                        var strKlasse = "";
                        var tmpString = objform.Eintrag;
                        // When OK returns a null Eintrag, link and link field are cleared on every
                        // row of the data set. An empty, non-null entry changes nothing.
                        if (tmpString is null)
                        {
                            int i = 0;
                            var loopTo5 = DGV_DataTable.Rows.Count - 1;
                            for (int j = i; j <= loopTo5; j++)
                            {
                                if (Operators.CompareString(DGV_DataTable[0, j].Value.ToString(), tmpname, false) == 0)
                                {
                                    DGV_DataTable[3, j].Value = "";
                                    DGV_DataTable[1, j].Value = "";
                                }
                            }
                        }
                        else if (tmpString.Length > 0)
                        {
                            // Same update of link and link field as in the database branch above.
                            int i = 0;
                            var loopTo6 = DGV_DataTable.Rows.Count - 1;
                            for (int j = i; j <= loopTo6; j++)
                            {
                                if (Operators.CompareString(DGV_DataTable[0, j].Value.ToString(), tmpname, false) == 0)
                                {
                                    if (DGV_DataTable[1, j].Value is null || Operators.CompareString(DGV_DataTable[1, j].Value.ToString(), "", false) == 0 || Operators.CompareString(DGV_DataTable[1, j].Value.ToString(), tmpString, false) != 0)
                                    {
                                        DGV_DataTable[3, j].Value = "";
                                    }

                                    DGV_DataTable[1, j].Value = tmpString;
                                    strKlasse = DGV_DataTable[2, j].Value.ToString();
                                    if (DGV_DataTable[3, j].Value is null || Operators.CompareString(DGV_DataTable[3, j].Value.ToString(), "", false) == 0)
                                    {
                                        int k = 0;
                                        var loopTo7 = DB_DS_List.Count - 1;
                                        for (int l = k; l <= loopTo7; l++)
                                        {
                                            if (Operators.CompareString(tmpString, ((MyDatatset)DB_DS_List[l]).Name, false) == 0)
                                            {
                                                if (((MyDatatset)DB_DS_List[l])._list is null)
                                                {
                                                    break;
                                                }

                                                int m = 0;
                                                var loopTo8 = ((MyDatatset)DB_DS_List[l])._list.Count - 1;
                                                for (int n = m; n <= loopTo8; n++)
                                                {
                                                    if (Operators.CompareString(strKlasse, ((MyDatatset)DB_DS_List[l])._list[n].FieldName, false) == 0)
                                                    {
                                                        DGV_DataTable[3, j].Value = strKlasse;
                                                    }
                                                }

                                                break;
                                            }
                                        }
                                    }
                                }
                            }

                            LoadReportParameterSettings();
                            // Afterwards the handler calls itself with a synthetic left click on
                            // column 3 of the same row, so the field picker for the new link opens
                            // at once; click count, position and wheel delta are copied from the
                            // original event.
                            DataGridViewCellMouseEventArgs n2 = new DataGridViewCellMouseEventArgs(3, e.RowIndex, e.X, e.Y, new MouseEventArgs(MouseButtons.Left, e.Clicks, e.X, e.Y, e.Delta));
                            DGV_DataTable_CellMouseDown(DGV_DataTable, n2);
                        }
                    }
                }
                else if (e.ColumnIndex - 1 == 2)
                {
                    // ColumnIndex - 1 == 2 selects column 3. Which picker opens depends on the
                    // prefix of the link in column 1, and a row without a link does nothing.
                    if (DGV_DataTable[1, e.RowIndex].Value is object)
                    {
                        string strItem = DGV_DataTable[1, e.RowIndex].Value.ToString();
                        // VDF link: the stored link field text is turned into a PV by
                        // MakePVFromString, edited in frmVDFGruppe opened with mode 2, and on OK
                        // written back through MakeStringFromPV. ToString is called on column 3
                        // directly, so that cell needs a value; the linking steps above leave at
                        // least an empty string there.
                        if (strItem.StartsWith("VDF"))
                        {
                            string strValue = "";
                            strValue = DGV_DataTable[3, e.RowIndex].Value.ToString();
                            if (strValue is null)
                            {
                                strValue = "";
                            }

                            frmVDFGruppe frm = new frmVDFGruppe(GlobalFile.MakePVFromString(strValue), 2);
                            // The caption ends with "[source].field", for example "...
                            // [Orders].Qty".
                            frm.Text = GlobalFile.Language.GetString("*frm_RDLC_Browser_Add_LINKField") + " [" + DGV_DataTable[0, e.RowIndex].Value.ToString().Trim() + "]." + DGV_DataTable[2, e.RowIndex].Value;
                            if (frm.ShowDialog() == DialogResult.OK)
                            {
                                DGV_DataTable[3, e.RowIndex].Value = GlobalFile.MakeStringFromPV(frm.ActualPV);
                            }
                        }
                        else if (strItem.StartsWith("CSV"))
                        {
                            string strFile = "";
                            // CSV link "CSV@path": the first line of that file is taken as the
                            // header and split by the project separator glbProject.Trennzeichen,
                            // and every non-blank part becomes a choice. Example with ';' as
                            // separator: "Id;Qty;;Name" offers Id, Qty and Name.
                            string[] strItemList = Strings.Split(strItem, "@");
                            strFile = strItemList[1];
                            frmListe objform = new frmListe();
                            objform.Text = GlobalFile.Language.GetString("*frm_RDLC_Browser_DT_LINK_FieldName") + " " + strItem;
                            var strCaption = "";
                            try
                            {
                                strCaption = strCaption + " [" + DGV_DataTable[0, e.RowIndex].Value.ToString().Trim() + "]." + DGV_DataTable[2, e.RowIndex].Value;
                            }
                            catch (Exception)
                            {
                            }

                            objform.Label1.Text = GlobalFile.Language.GetString("*frm_RDLC_Browser_Add_LINKField") + strCaption;
                            Point pt = default;
                            DGV_DataTable.PointToScreen(pt);
                            objform.Left = pt.X + e.X;
                            objform.Top = pt.Y + e.Y;

                            objform.ListBox1.Sorted = true;
                            var strSetting = "";
                            // If the file does not exist strSetting stays empty; splitting an
                            // empty string yields a single empty part, so the picker opens with no
                            // entries.
                            if (File.Exists(strFile))
                            {
                                var fs = new FileStream(strFile, FileMode.Open, FileAccess.Read);
                                var Rds = new StreamReader(fs, Encoding.Default);
                                strSetting = Rds.ReadLine();
                                Rds.Close();
                                fs.Close();
                            }

                            // The picker's list is cleared before the header names are added, and
                            // it sorts them.
                            string[] tmpstr = Strings.Split(strSetting, GlobalFile.glbProject.Trennzeichen);
                            if (tmpstr is object && tmpstr.Length > 0)
                            {
                                objform.ListBox1.Items.Clear();
                                int m = 0;
                                var loopTo9 = unchecked(tmpstr.Length - 1);
                                for (int k = m; k <= loopTo9; k++)
                                {
                                    if (tmpstr[k].Trim().Length > 0)
                                    {
                                        objform.ListBox1.Items.Add(tmpstr[k]);
                                    }
                                }

                                // Only a non-empty choice is written into column 3; Cancel keeps
                                // the old value.
                                if (objform.ShowDialog() == DialogResult.OK)
                                {
                                    strItem = objform.Eintrag;
                                    if (strItem is object && strItem.Length > 0)
                                    {
                                        DGV_DataTable[3, e.RowIndex].Value = strItem;
                                    }
                                }
                            }
                        }
                        else if (strItem.StartsWith("MDB"))
                        {
                            frmListe objform = new frmListe();
                            objform.Text = GlobalFile.Language.GetString("*frm_RDLC_Browser_DT_LINK_FieldName") + " " + strItem;
                            var strCaption = "";
                            try
                            {
                                strCaption = strCaption + " [" + DGV_DataTable[0, e.RowIndex].Value.ToString().Trim() + "]." + DGV_DataTable[2, e.RowIndex].Value;
                            }
                            catch (Exception)
                            {
                            }

                            objform.Label1.Text = GlobalFile.Language.GetString("*frm_RDLC_Browser_Add_LINKField") + strCaption;
                            Point pt = default;
                            DGV_DataTable.PointToScreen(pt);
                            objform.Left = pt.X + e.X;
                            objform.Top = pt.Y + e.Y;
                            objform.ListBox1.Sorted = true;
                            // MDB link "MDB@file@table" needs both parts, otherwise an "ERROR" box
                            // appears and no picker opens. The field names come from
                            // List_Fields_in_Table_in_MDB(file, table); if it returns nothing, the
                            // picker still opens with its list untouched.
                            string[] tmpstr = Strings.Split(strItem, "@");
                            if (tmpstr is object && tmpstr.Length > 2)
                            {
                                tmpstr = GlobalFile.List_Fields_in_Table_in_MDB(tmpstr[1], tmpstr[2]);
                                if (tmpstr is object && tmpstr.Length > 0)
                                {
                                    objform.ListBox1.Items.Clear();
                                    int l = 0;
                                    var loopTo10 = unchecked(tmpstr.Length - 1);
                                    for (int k = l; k <= loopTo10; k++)
                                        objform.ListBox1.Items.Add(tmpstr[k]);
                                }

                                if (objform.ShowDialog() == DialogResult.OK)
                                {
                                    strItem = objform.Eintrag;
                                    if (strItem is object && strItem.Length > 0)
                                    {
                                        DGV_DataTable[3, e.RowIndex].Value = strItem;
                                    }
                                }
                            }
                            else
                            {
                                Interaction.MsgBox("ERROR", MsgBoxStyle.OkOnly);
                            }
                        }
                        else if (strItem.StartsWith("DB@"))
                        {
                            // Database link "DB@name": the part after the first '@' names a data
                            // set in DB_DS_List, and that data set's field names fill the picker.
                            // If no data set has that name, the list stays as frmListe built it.
                            string[] strItemList = Strings.Split(strItem, "@");
                            strItem = strItemList[1];
                            frmListe objform = new frmListe();
                            objform.Text = GlobalFile.Language.GetString("*frm_RDLC_Browser_DT_LINK_FieldName") + " " + strItem;
                            var strCaption = "";
                            try
                            {
                                strCaption = strCaption + " [" + DGV_DataTable[0, e.RowIndex].Value.ToString().Trim() + "]." + DGV_DataTable[2, e.RowIndex].Value;
                            }
                            catch (Exception)
                            {
                            }

                            objform.Label1.Text = GlobalFile.Language.GetString("*frm_RDLC_Browser_Add_LINKField") + strCaption;
                            var blnFind = false;
                            int h = 0;
                            var loopTo11 = DB_DS_List.Count - 1;
                            for (int k = h; k <= loopTo11; k++)
                            {
                                if (Operators.CompareString(strItem, ((MyDatatset)DB_DS_List[k]).Name, false) == 0)
                                {
                                    objform.ListBox1.Items.Clear();
                                    int n = 0;
                                    var loopTo12 = ((MyDatatset)DB_DS_List[k])._list.Count - 1;
                                    for (int l = n; l <= loopTo12; l++)
                                        objform.ListBox1.Items.Add(((MyDatatset)DB_DS_List[k])._list[l].FieldName);
                                    break;
                                }
                            }

                            // The current link field is preselected when it is in the list,
                            // matched exactly.
                            strItem = Conversions.ToString(DGV_DataTable[3, e.RowIndex].Value);
                            if (strItem is object && strItem.Length > 0)
                            {
                                int o = 0;
                                var loopTo13 = objform.ListBox1.Items.Count - 1;
                                for (int n = o; n <= loopTo13; n++)
                                {
                                    if (Operators.ConditionalCompareObjectEqual(objform.ListBox1.Items[n], strItem, false))
                                    {
                                        objform.ListBox1.SelectedIndex = n;
                                        blnFind = true;
                                        break;
                                    }
                                }
                            }

                            Point pt = default;
                            DGV_DataTable.PointToScreen(pt);
                            objform.Left = pt.X + e.X;
                            objform.Top = pt.Y + e.Y;
                            objform.ListBox1.Sorted = true;
                            // A non-empty choice replaces column 3 of the clicked row only.
                            if (objform.ShowDialog() == DialogResult.OK)
                            {
                                strItem = objform.Eintrag;
                                if (strItem.Length > 0)
                                {
                                    DGV_DataTable[3, e.RowIndex].Value = strItem;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// A header click (RowIndex -1) sorts and moves rows, so the stripes are painted again.
        /// </summary>
        private void DGV_DataTable_CellMouseUp(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex == -1)
            {
                var withBlock = DGV_DataTable;
                ColorGridView(ref withBlock);
                DGV_DataTable = withBlock;
            }
        }

        /// <summary>
        /// Rebuilds the whole settings file from the text boxes, exportType and every row of
        /// DGV_DataTable. It always writes an [Export] and a [Datatables] section, in that order,
        /// which is the layout Load_INI reads.
        /// </summary>
        private void Write_INI(string exportPath, string exportName)
        {
            try
            {
                var strWrite = "";
                // The [Export] section holds "Key= value" lines; the space after '=' is removed
                // again by the Trim in Load_INI.
                strWrite = "[Export]\r\n";
                if (exportPath is null)
                {
                    exportPath = "";
                }

                if (exportName is null)
                {
                    exportName = "";
                }

                if (exportType is null)
                {
                    exportType = "";
                }

                // Empty values are left out entirely; on the next load the matching box then
                // simply stays empty.
                if (exportPath.Length > 0)
                {
                    strWrite = strWrite + "Path= " + exportPath + "\r\n";
                }

                if (exportName.Length > 0)
                {
                    strWrite = strWrite + "Name= " + exportName + "\r\n";
                }

                if (exportType.Length > 0)
                {
                    strWrite = strWrite + "Type= " + exportType + "\r\n";
                }

                // Each grid row becomes "source#field=link#linkfield#type", with a single space
                // for an empty cell. Example: "Orders#Qty=DB@Prod#Qty#INT". Load_INI splits on '='
                // and then on '#', and uses the first two parts on each side.
                strWrite = strWrite + "[Datatables]\r\n";
                int h = 0;
                var loopTo = DGV_DataTable.Rows.Count - 1;
                for (int i = h; i <= loopTo; i++)
                {
                    string strLine = "";
                    if (DGV_DataTable[0, i].Value is object)
                    {
                        strLine = strLine + DGV_DataTable[0, i].Value.ToString();
                    }
                    else
                    {
                        strLine = strLine + " ";
                    }

                    strLine = strLine + "#";
                    if (DGV_DataTable[2, i].Value is object)
                    {
                        strLine = strLine + DGV_DataTable[2, i].Value.ToString();
                    }
                    else
                    {
                        strLine = strLine + " ";
                    }

                    strLine = strLine + "=";
                    if (DGV_DataTable[1, i].Value is object)
                    {
                        strLine = strLine + DGV_DataTable[1, i].Value.ToString();
                    }
                    else
                    {
                        strLine = strLine + " ";
                    }

                    strLine = strLine + "#";
                    if (DGV_DataTable[3, i].Value is object)
                    {
                        strLine = strLine + DGV_DataTable[3, i].Value.ToString();
                    }
                    else
                    {
                        strLine = strLine + " ";
                    }

                    strLine = strLine + "#";
                    if (DGV_DataTable[4, i].Value is object)
                    {
                        strLine = strLine + DGV_DataTable[4, i].Value.ToString();
                    }
                    else
                    {
                        strLine = strLine + " ";
                    }

                    if (strLine is object && strLine.Length > 0)
                    {
                        strWrite = strWrite + strLine + "\r\n";
                    }
                }

                // FileMode.Create replaces an existing file. The text is written as UTF-8 bytes
                // without a byte-order mark, with CR LF line ends.
                using (var objWriter = new FileStream(INIPath, FileMode.Create))
                {
                    var arr = Encoding.UTF8.GetBytes(strWrite);
                    objWriter.Write(arr, 0, arr.Length);
                    objWriter.Flush();
                }
            }
            catch (Exception ex)
            {
                // Any failure, for example an empty or unwritable INIPath, is shown with the full
                // exception text rather than thrown, and OK then closes the form anyway.
                Interaction.MsgBox("error writing ini - " + ex.ToString(), MsgBoxStyle.OkOnly);
            }
        }

        /// <summary>
        /// Reads the file that Write_INI produces. A section header switches between [Export] key
        /// lookups and [Datatables] link rows, and lines before any header are ignored. Each line
        /// has its own try, so a bad line is skipped, and a missing or unreadable file leaves every
        /// control unchanged.
        /// </summary>
        private void Load_INI()
        {
            try
            {
                using (var srINI = new StreamReader(INIPath))
                {
                    var strINI = srINI.ReadToEnd();
                    // Split on CR only, so every line after the first starts with the LF of the
                    // previous line break; the Contains tests and the Trim calls below are what
                    // let those lines still match.
                    string[] listINI = strINI.Split('\r');
                    bool blnLesen = false;
                    bool blnDT = false;
                    foreach (var strLine in listINI)
                    {
                        try
                        {
                            if (strLine is object && strLine.Length > 0)
                            {
                                if (strLine.Contains("[Datatables]"))
                                {
                                    blnLesen = false;
                                    blnDT = true;
                                }

                                if (strLine.Contains("[Export]"))
                                {
                                    blnLesen = true;
                                    blnDT = false;
                                }

                                // Inside [Export] each line is tested for all three keys, so one
                                // line can set more than one box if it contains several of them.
                                if (blnLesen == true)
                                {
                                    if (strLine.Contains("Path="))
                                    {
                                        // Takes everything after the first '=' and trims it.
                                        // Example: "\nPath= C:\Export\" is 17 characters with '='
                                        // at position 6, so Right keeps 11 characters, "
                                        // C:\Export\", and Trim leaves "C:\Export\".
                                        TB_exportPath.Text = Strings.Right(strLine, strLine.Length - Strings.InStr(1, strLine, "=")).Trim();
                                    }

                                    if (strLine.Contains("Name="))
                                    {
                                        TB_exportName.Text = Strings.Right(strLine, strLine.Length - Strings.InStr(1, strLine, "=")).Trim();
                                    }

                                    if (strLine.Contains("Type="))
                                    {
                                        // The stored text is matched against the translated combo
                                        // items ignoring case. If the file was written under
                                        // another UI language, no item matches and the combo box
                                        // keeps no selection.
                                        var strData = Strings.Right(strLine, strLine.Length - Strings.InStr(1, strLine, "=")).Trim();
                                        if (strData is object && strData.Length > 0)
                                        {
                                            int k = 0;
                                            var loopTo = cb_exportType.Items.Count - 1;
                                            for (int i = k; i <= loopTo; i++)
                                            {
                                                // Setting SelectedIndex raises SelectedIndexChanged,
                                                // which also restores exportType, so a later OK
                                                // writes the same type again.
                                                if (Operators.CompareString(cb_exportType.Items[i].ToString().ToLower(), strData.ToLower(), false) == 0)
                                                {
                                                    cb_exportType.SelectedIndex = i;
                                                    cb_exportType.Text = strData;
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }

                                if (blnDT == true && strLine.Contains("="))
                                {
                                    // A line like "src#field=link#linkfield#type" is matched,
                                    // ignoring case, to the first grid row with the same source
                                    // and field name, and only that row receives the link in
                                    // column 1 and the link field in column 3. A line with too few
                                    // '#' parts throws on the index and is skipped by the per-line
                                    // catch.
                                    string[] tmpstrItem = Strings.Split(strLine, "=");
                                    if (tmpstrItem.Length > 0)
                                    {
                                        string[] tmpName = Strings.Split(tmpstrItem[0].Trim(), "#");
                                        string[] tmpValue = Strings.Split(tmpstrItem[1].Trim(), "#");
                                        int k = 0;
                                        var loopTo1 = DGV_DataTable.Rows.Count - 1;
                                        for (int i = k; i <= loopTo1; i++)
                                        {
                                            string tmpstrSource = DGV_DataTable[0, i].Value.ToString().ToLower().Trim();
                                            string tmpstrData = DGV_DataTable[2, i].Value.ToString().ToLower().Trim();
                                            if (Operators.CompareString(tmpstrSource, tmpName[0].ToLower(), false) == 0 && Operators.CompareString(tmpstrData, tmpName[1].ToLower(), false) == 0)
                                            {
                                                DGV_DataTable[1, i].Value = tmpValue[0];
                                                DGV_DataTable[3, i].Value = tmpValue[1];
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        #endregion


        #region Listbox

        /// <summary>
        /// Opens the context menu at the pointer. The press does not change the selection, so the
        /// menu items act on the report already selected, held in SelectedReport.
        /// </summary>
        private void ListBox1_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                ContextMenuStrip1.Show(ListBox1, e.X, e.Y);
            }
        }

        /// <summary>
        /// Index of the report whose data is loaded, or -1 before the first load.
        /// ListBox1_SelectedIndexChanged uses it both to undo a declined change and to recognise
        /// the event raised by that undo.
        /// </summary>
        private int OldIndex = -1;

        /// <summary>
        /// Switches the form to a newly selected report. When the index really changed and any row
        /// has a link, the user must confirm with Yes, because the grids are rebuilt and the links
        /// on screen are lost. When the index equals OldIndex, which is the case when the undo
        /// below raises this event again, nothing is reloaded.
        /// </summary>
        private void ListBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
            bool chkChange = default;
            if (OldIndex != ListBox1.SelectedIndex)
            {
                // Any non-empty link in column 1 counts as unsaved work; an empty grid, as on the
                // first selection, skips the question.
                if (DGV_DataTable.Rows is object && DGV_DataTable.Rows.Count > 0)
                {
                    int h = 0;
                    var loopTo = DGV_DataTable.RowCount - 1;
                    for (int i = h; i <= loopTo; i++)
                    {
                        if (DGV_DataTable[1, i].Value is object)
                        {
                            if (DGV_DataTable[1, i].Value.ToString().Length > 0)
                            {
                                chkChange = true;
                                break;
                            }
                        }
                    }

                    // Answering No restores OldIndex, which raises this event again and ends in
                    // the else branch below.
                    if (chkChange && Interaction.MsgBox(GlobalFile.Language.GetString("*frm_RDLC_Browser_Change2"), MsgBoxStyle.YesNo | MsgBoxStyle.Critical, GlobalFile.Language.GetString("*frm_RDLC_Browser_Change1")) != MsgBoxResult.Yes)
                    {
                        if (OldIndex > -1)
                        {
                            ListBox1.SelectedIndex = OldIndex;
                        }

                        return;
                    }
                }
            }
            else
            {
                // Same index as before: the selection is set back to OldIndex and the method
                // returns without loading anything.
                ListBox1.SelectedIndex = OldIndex;
                return;
            }

            // Stores the new report name and switches to the preview tab before loading.
            SelectedReport = Conversions.ToString(ListBox1.SelectedItem);
            TabControl1.SelectedIndex = 0;
            try
            {
                string strReportList = ListBox1.SelectedItem.ToString().Replace(".rdlc", "");
                if (strReportList is object && strReportList.Length > 0)
                {
                    // Shows Path\name.png, or Path\NoPreview.png if there is none; when neither
                    // file exists, the previous image stays in the box.
                    strReportList = Path + @"\" + strReportList + ".png";
                    if (File.Exists(strReportList))
                    {
                        PictureBox1.Image = Image.FromFile(strReportList);
                    }
                    else
                    {
                        strReportList = Path + @"\NoPreview.png";
                        if (File.Exists(strReportList))
                        {
                            PictureBox1.Image = Image.FromFile(strReportList);
                        }
                    }

                    // LoadReportSettings rebuilds both grids from the new report. OldIndex is
                    // updated only when this point is reached without an exception.
                    LoadReportSettings();
                    OldIndex = ListBox1.SelectedIndex;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Named field list used for the report data sets in RP_DS_List and for the database
        /// connections in DB_DS_List. Being a struct, it is stored boxed in the ArrayList, so every
        /// cast yields a copy, but all copies share the same _list object.
        /// </summary>
        public struct MyDatatset
        {
            public string Name;
            public BindingList<FieldInfo> _list;
        }

        /// <summary>
        /// Extracts the data sets and their fields from the RDLC file by plain text search, without
        /// an XML parser, into RP_DS_List, then fills the data-table grid through Add_DT_2_Grid.
        /// Any failure leaves what was built so far and restores the cursor.
        /// </summary>
        public void LoadReportDataTableSettings()
        {
            try
            {
                Cursor = Cursors.WaitCursor;
                RP_DS_List.Clear();
                var withBlock = DGV_DataTable;
                withBlock.Rows.Clear();
                string strPath = thisLocalReport.ReportPath;
                string strText = "";
                using (var objReader = new StreamReader(strPath))
                {
                    strText = objReader.ReadToEnd();
                    string Startstring = "<DataSets>";
                    string StopString = "</DataSets>";
                    // Only the text between the first <DataSets> and the first </DataSets> is
                    // kept; if either tag is missing, the whole file is searched.
                    int indexstart = strText.IndexOf(Startstring);
                    int indexStop = strText.IndexOf(StopString);
                    if (indexstart > -1 & indexStop > -1)
                    {
                        strText = strText.Substring(indexstart, indexStop - indexstart);
                    }
                }

                if (strText.Length > 0)
                {
                    // Splitting case-insensitively on "</DataSet>" gives one piece per data set;
                    // pieces without <Fields>, such as the one after the last data set, are
                    // skipped.
                    string[] list = Strings.Split(strText, "</DataSet>", -1, Microsoft.VisualBasic.CompareMethod.Text);

                    foreach (string strText1 in list)
                    {
                        if (strText1.IndexOf("<Fields>") > -1)
                        {
                            string StartstringDT = "<DataSet Name=\"";
                            string StopStringDT = "\">";
                            int indexstartDT = strText1.IndexOf(StartstringDT);
                            int indexStopDT = strText1.IndexOf(StopStringDT);
                            // Name between 'DataSet Name="' and the first '">' of the piece; for
                            // example '<DataSet Name="Orders">' yields "Orders".
                            var tmpName = strText1.Substring(indexstartDT + StartstringDT.Length, indexStopDT - StartstringDT.Length - indexstartDT);
                            var DS = new MyDatatset();
                            DS.Name = tmpName;
                            DS._list = new BindingList<FieldInfo>();

                            var tmpText = strText1.Substring(strText1.IndexOf("<Fields>"));
                            tmpText = tmpText.Remove(tmpText.IndexOf("</Fields>")).Trim();
                            // Each piece after splitting on "</Field>" holds one field; pieces
                            // without <DataField> add nothing.
                            string[] aryFields = Strings.Split(tmpText, "</Field>", -1, Microsoft.VisualBasic.CompareMethod.Text);

                            foreach (string s in aryFields)
                            {
                                try
                                {
                                    StartstringDT = "<DataField>";
                                    StopStringDT = "</DataField>";
                                    indexstartDT = s.IndexOf(StartstringDT);
                                    indexStopDT = s.IndexOf(StopStringDT);
                                    // The field's type comes from rd:TypeName with "System."
                                    // removed and is mapped to the type words used elsewhere.
                                    // Example: "System.Int32" becomes "Int32", then "int32", then
                                    // INT. A field without rd:TypeName makes Substring throw; the
                                    // catch shows the piece and the error, and that field is left
                                    // out.
                                    if (indexstartDT > -1)
                                    {
                                        var strName = s.Substring(indexstartDT + StartstringDT.Length, indexStopDT - StartstringDT.Length - indexstartDT);
                                        StartstringDT = "<rd:TypeName>";
                                        StopStringDT = "</rd:TypeName>";
                                        indexstartDT = s.IndexOf(StartstringDT);
                                        indexStopDT = s.IndexOf(StopStringDT);
                                        var _strType = s.Substring(indexstartDT + StartstringDT.Length, indexStopDT - StartstringDT.Length - indexstartDT).Replace("System.", "");
                                        string _strTypeTest = _strType.ToLower();
                                        if (Operators.CompareString(_strTypeTest, "string", false) == 0)
                                        {
                                            _strType = "STRING";
                                        }
                                        else if (Operators.CompareString(_strTypeTest, "int16", false) == 0)
                                        {
                                            _strType = "INT";
                                        }
                                        else if (Operators.CompareString(_strTypeTest, "byte", false) == 0)
                                        {
                                            _strType = "INT";
                                        }
                                        else if (Operators.CompareString(_strTypeTest, "float", false) == 0 || Operators.CompareString(_strTypeTest, "single", false) == 0 || Operators.CompareString(_strTypeTest, "double", false) == 0)
                                        {
                                            _strType = "REAL";
                                        }
                                        else if (Operators.CompareString(_strTypeTest, "integer", false) == 0 || Operators.CompareString(_strTypeTest, "int32", false) == 0)
                                        {
                                            _strType = "INT";
                                        }
                                        else if (Operators.CompareString(_strTypeTest, "datetime", false) == 0)
                                        {
                                            _strType = "DATETIME";
                                        }
                                        else if (Operators.CompareString(_strTypeTest, "boolean", false) == 0)
                                        {
                                            _strType = GlobalFile.Language.GetString("*VDFBOOLEAN");
                                        }
                                        else
                                        {
                                            // Every other type, for example Decimal or Int64, is
                                            // listed as INT.
                                            _strType = "INT";
                                        }

                                        var _FI = new FieldInfo(strName, _strType);
                                        DS._list.Add(_FI);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    Interaction.MsgBox(s + "\r\n\r\n" + ex.ToString(), MsgBoxStyle.OkOnly);
                                }
                            }

                            // A data set is added even when none of its fields could be read, and
                            // it then gets a grid row with only its name.
                            RP_DS_List.Add(DS);
                        }
                    }
                }

                if (RP_DS_List.Count > 0)
                {
                    int k = 0;
                    var loopTo = RP_DS_List.Count - 1;
                    for (int i = k; i <= loopTo; i++)
                        RP_DS_List[i] = RuntimeHelpers.GetObjectValue(RP_DS_List[i]);
                    Add_DT_2_Grid();
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Writes one grid row per report field, with the data set name in column 0, the field name
        /// in column 2 and the type in column 4; the link columns 1 and 3 start empty. Example:
        /// data set Orders with fields Id and Qty gives the rows (Orders, Id, INT) and (Orders,
        /// Qty, INT). A data set without fields gets a single row holding only its name.
        /// </summary>
        public void Add_DT_2_Grid()
        {
            MyDatatset DS = default, tmpDS = default, tmpDS1 = default;
            DataGridView DGV;
            try
            {
                Cursor = Cursors.WaitCursor;
                DGV = DGV_DataTable;
                DGV.Rows.Clear();
                DGV.SuspendLayout();
                int h = 0;
                var loopTo = RP_DS_List.Count - 1;
                for (int i = h; i <= loopTo; i++)
                {
                    // The first row of each data set is added here; later rows are added inside
                    // the field loop, only while more fields follow, so no empty row is left at
                    // the end.
                    DGV.Rows.Add();
                    DGV[0, DGV.Rows.Count - 1].Value = ((MyDatatset)RuntimeHelpers.GetObjectValue(RP_DS_List[i])).Name;
                    DS = (MyDatatset)RuntimeHelpers.GetObjectValue(RP_DS_List[i]);
                    if (DS._list is object)
                    {
                        tmpDS = (MyDatatset)RuntimeHelpers.GetObjectValue(RP_DS_List[i]);
                        if (tmpDS._list.Count > 0)
                        {
                            int k = 0;
                            tmpDS1 = (MyDatatset)RuntimeHelpers.GetObjectValue(RP_DS_List[i]);
                            int loopTo1 = tmpDS1._list.Count - 1;
                            for (int j = k; j <= loopTo1; j++)
                            {
                                DGV[2, DGV.Rows.Count - 1].Value = ((MyDatatset)RuntimeHelpers.GetObjectValue(RP_DS_List[i]))._list[j].FieldName;
                                DGV[4, DGV.Rows.Count - 1].Value = ((MyDatatset)RuntimeHelpers.GetObjectValue(RP_DS_List[i]))._list[j].FieldType;
                                int n = j;

                                var m = (MyDatatset)RuntimeHelpers.GetObjectValue(RP_DS_List[i]);
                                // n < Count - 1 means another field follows; the new row copies
                                // the data set name from the row above.
                                if (n < m._list.Count - 1)
                                {
                                    DGV.Rows.Add();
                                    DGV[0, DGV.Rows.Count - 1].Value = DGV[0, DGV.Rows.Count - 2].Value;
                                }
                            }
                        }
                    }

                    RP_DS_List[i] = RuntimeHelpers.GetObjectValue(RP_DS_List[i]);
                }

                // Paints the stripes on the new rows.
                var withBlock = DGV_DataTable;
                ColorGridView(ref withBlock);
                DGV_DataTable = withBlock;
                DGV.Refresh();
                DGV.ResumeLayout();
            }
            catch (Exception)
            {
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Creates a new LocalReport for Path\name.RDLC with external images enabled, then loads
        /// the data sets and parameters. If the file is missing, both grids keep the previous
        /// report's content; any exception is swallowed.
        /// </summary>
        public void LoadReportSettings()
        {
            try
            {
                SelectedReport = Conversions.ToString(ListBox1.SelectedItem);
                thisLocalReport = new LocalReport();
                thisLocalReport.ReportPath = Path + @"\" + SelectedReport + ".RDLC";
                thisLocalReport.EnableExternalImages = true;

                // LoadReportDataTableSettings runs first, because the parameter grid adds one
                // dt.link_ row for every data set it puts into RP_DS_List.
                if (File.Exists(thisLocalReport.ReportPath))
                {
                    LoadReportDataTableSettings();
                    LoadReportParameterSettings();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Rebuilds the parameter grid in three blocks: "var." plus each report parameter with its
        /// mapped type, then "dt.link_" plus each report data set name as STRING, then seven fixed
        /// sys.* rows. The names and types in this grid are what SetSelectedData turns into drag
        /// records.
        /// </summary>
        public void LoadReportParameterSettings()
        {
            Cursor = Cursors.WaitCursor;
            Cursor = Cursors.Default;
            DataGridView DGV;
            ReportParameterInfoCollection rpc = null;
            int pynId = 0;
            try
            {
                DGV = DGV_Parameter;
                DGV.SuspendLayout();
                try
                {
                    // GetParameters throws when no report is loaded or the definition cannot be
                    // read; rpc then stays null and the var.* block is left out.
                    rpc = thisLocalReport.GetParameters();
                }
                catch (Exception)
                {
                }

                DGV.Rows.Clear();
                if (rpc is object)
                {
                    foreach (ReportParameterInfo rp in rpc)
                    {
                        // Example: a parameter "Shift" appears as "var.Shift".
                        DGV.Rows.Add();
                        string strTmp = rp.Name;
                        strTmp = "var." + strTmp;
                        DGV[0, DGV.Rows.Count - 1].Value = strTmp;
                        if (pynId < strTmp.Length)
                        {
                            pynId = strTmp.Length;
                        }

                        // Same mapping idea as for data set fields, but here the type name Integer
                        // maps to DINT, while a field of type Int32 maps to INT. Boolean uses the
                        // translated *VDFBOOLEAN word, and any other type becomes INT.
                        string strType = rp.DataType.ToString();
                        string tmpString = strType.ToLower();
                        if (Operators.CompareString(tmpString, "string", false) == 0)
                        {
                            strType = "STRING";
                        }
                        else if (Operators.CompareString(tmpString, "int16", false) == 0)
                        {
                            strType = "INT";
                        }
                        else if (Operators.CompareString(tmpString, "byte", false) == 0)
                        {
                            strType = "INT";
                        }
                        else if (Operators.CompareString(tmpString, "float", false) == 0)
                        {
                            strType = "REAL";
                        }
                        else if (Operators.CompareString(tmpString, "integer", false) == 0)
                        {
                            strType = "DINT";
                        }
                        else if (Operators.CompareString(tmpString, "datetime", false) == 0)
                        {
                            strType = "DATETIME";
                        }
                        else if (Operators.CompareString(tmpString, "boolean", false) == 0)
                        {
                            strType = GlobalFile.Language.GetString("*VDFBOOLEAN");
                        }
                        else
                        {
                            strType = "INT";
                        }

                        DGV[1, DGV.Rows.Count - 1].Value = strType;
                    }
                }

                // Example: data set "Orders" gives the row "dt.link_Orders" of type STRING.
                if (RP_DS_List is object && RP_DS_List.Count > 0)
                {
                    int h = 0;
                    var loopTo = RP_DS_List.Count - 1;
                    for (int i = h; i <= loopTo; i++)
                    {
                        DGV.Rows.Add();
                        DGV[0, DGV.Rows.Count - 1].Value = "dt.link_" + ((MyDatatset)RuntimeHelpers.GetObjectValue(RP_DS_List[i])).Name.ToString();
                        DGV[1, DGV.Rows.Count - 1].Value = "STRING";
                    }
                }

                // The seven sys.* rows are added on every rebuild, even without a report;
                // SetSelectedData gives exactly these names the "0;1" pair in its records.
                DGV.Rows.Add();
                DGV[0, DGV.Rows.Count - 1].Value = "sys.create";
                DGV[1, DGV.Rows.Count - 1].Value = "INT";
                DGV.Rows.Add();
                DGV[0, DGV.Rows.Count - 1].Value = "sys.status";
                DGV[1, DGV.Rows.Count - 1].Value = "INT";
                DGV.Rows.Add();
                DGV[0, DGV.Rows.Count - 1].Value = "sys.exporttype";
                DGV[1, DGV.Rows.Count - 1].Value = "INT";
                DGV.Rows.Add();
                DGV[0, DGV.Rows.Count - 1].Value = "sys.createdreport";
                DGV[1, DGV.Rows.Count - 1].Value = "STRING";
                DGV.Rows.Add();
                DGV[0, DGV.Rows.Count - 1].Value = "sys.exportpath";
                DGV[1, DGV.Rows.Count - 1].Value = "STRING";
                DGV.Rows.Add();
                DGV[0, DGV.Rows.Count - 1].Value = "sys.exportfile";
                DGV[1, DGV.Rows.Count - 1].Value = "STRING";
                DGV.Rows.Add();
                DGV[0, DGV.Rows.Count - 1].Value = "sys.exportprinter";
                DGV[1, DGV.Rows.Count - 1].Value = "STRING";
                var withBlock = DGV_Parameter;
                ColorGridView(ref withBlock);
                DGV_Parameter = withBlock;
                // Auto-sizes both columns to their content; done again by the timer after the grid
                // has been drawn.
                try
                {
                    DGV_Parameter.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                    DGV_Parameter.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                }
                catch (Exception)
                {
                }

                DGV.ResumeLayout();
                DGV.Refresh();
                DGV = null;
                // Arms the one-shot timer that recolours and resizes both grids a tick later.
                Timer1.Enabled = true;
            }
            catch (Exception)
            {
            }
        }

        #endregion

        #region rdlc Forms

        /// <summary>
        /// Closes without touching the INI file; FormClosing still saves the form state.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Collects the export settings, writes the INI file, stores the chosen report and closes.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            var strPath = TB_exportPath.Text;
            if (strPath is null)
            {
                strPath = "";
            }

            // A non-blank path gets a trailing backslash, so "C:\Out" is stored as "C:\Out\"; a
            // blank path stays blank and Write_INI leaves out the Path key.
            if (strPath.Trim().Length > 0)
            {
                if (!strPath.EndsWith(@"\"))
                {
                    strPath = strPath + @"\";
                }
            }

            string strName = TB_exportName.Text;
            Write_INI(strPath, strName);
            // Set before Close, so the chosen report is in place during FormClosing and for the
            // caller afterwards.
            ReportName = SelectedReport;
            Close();
        }

        /// <summary>
        /// Stores the translated item text, which Write_INI writes and Load_INI matches again.
        /// </summary>
        private void cb_exportType_SelectedIndexChanged(object sender, EventArgs e)
        {
            exportType = cb_exportType.Text;
        }

        #endregion

        #region ContextMenueOpenfile

        /// <summary>
        /// Opens Path\ReportName.RDLC in Notepad. Since ReportName reads SelectedReport, this is
        /// the report selected in the list, not the entry under the right click. If the process
        /// cannot be started, the exception is swallowed and nothing happens.
        /// </summary>
        private void FrmRDLCBrowserEditwithNotepadToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                var strPath = Path + @"\" + ReportName + ".RDLC";
                System.Diagnostics.Process.Start("notepad.exe", strPath);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Same path as the Notepad item but passed to visualstudio.exe; the designer disables this
        /// menu item.
        /// </summary>
        private void FrmRDLCBrowserEditwithVSToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                var strPath = Path + @"\" + ReportName + ".RDLC";
                System.Diagnostics.Process.Start("visualstudio.exe", strPath);
            }
            catch (Exception)
            {
            }
        }

        // dragdrop

        private void Timer1_Tick(object sender, EventArgs e)
        {
            {
                // The timer is switched off first, so each arming runs this handler once.
                var withBlock = Timer1;
                withBlock.Enabled = false;
            }

            {
                // Stripes are painted on both grids, then the first two columns of each are
                // auto-sized, each step in its own try so one failure does not stop the other.
                var withBlock = DGV_Parameter;
                ColorGridView(ref withBlock);
                DGV_Parameter = withBlock;
            }

            {
                var withBlock = DGV_DataTable;
                ColorGridView(ref withBlock);
                DGV_DataTable = withBlock;
            }

            try
            {
                // Autosizing is switched on again here, one timer tick after
                // LoadReportParameterSettings set it, when the grids have been filled.
                DGV_Parameter.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                DGV_Parameter.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            }
            catch (Exception)
            {
            }

            try
            {
                DGV_DataTable.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                DGV_DataTable.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            }
            catch (Exception)
            {
            }

            DGV_Parameter.Refresh();
            DGV_DataTable.Refresh();
        }

        /// <summary>
        /// Every mouse press in the parameter grid attempts to start a drag of the selected rows.
        /// </summary>
        private void DGV_Parameter_MouseDown(object sender, MouseEventArgs e)
        {
            SetSelectedData();
        }

        /// <summary>
        /// Clipboard text of the selection dragged last; a press with exactly the same selection
        /// starts no new drag.
        /// </summary>
        private string om = "";

        /// <summary>
        /// Turns the selected parameter rows into one text record per row and starts a copy drag
        /// with that text. Each record reads
        /// "VDF_INSERT;RDLC;name;typecode;0;0;0;length;a;b;0;channel;" followed by CR. Example:
        /// "var.Count" of type INT with KanalNR 3 gives
        /// "VDF_INSERT;RDLC;var.Count;3;0;0;0;1;4;0;0;3;". Any exception abandons the drag
        /// silently.
        /// </summary>
        public void SetSelectedData()
        {
            try
            {
                string strData;
                var DGV = DGV_Parameter;
                // Nothing happens while no cell is selected.
                if (DGV.GetCellCount(DataGridViewElementStates.Selected) > 0)
                {
                    var oDataObject = DGV.GetClipboardContent();
                    // The clipboard text has one line per selected row with its cells separated by
                    // tabs; an unchanged text returns early and no drag starts.
                    if (Operators.CompareString(oDataObject.GetText(), om, false) != 0)
                    {
                        om = oDataObject.GetText();
                    }
                    else
                    {
                        return;
                    }

                    strData = "";
                    // Clipboard text has one row per line, separated by "\r\n" (Mono: "\n"),
                    // and tab-separated cells.
                    string[] tmp = Strings.Split(om.Replace("\r\n", "\n"), "\n");
                    if (tmp.Length > 0)
                    {
                        int n = 0;
                        var loopTo = unchecked(tmp.Length - 1);
                        for (int i = n; i <= loopTo; i++)
                        {
                            // ary[1] is read without a length check, so a line with a single cell
                            // throws and the outer catch abandons the whole drag.
                            string[] ary = Strings.Split(tmp[i], "\t");
                            if (ary.Length > 0)
                            {
                                // A line whose second cell reads "typ" in any case is skipped, so
                                // a copied header line does not become a record.
                                if (Operators.CompareString(ary[1].ToLower(), "typ", false) != 0)
                                {
                                    // Every record starts with the fixed words VDF_INSERT and
                                    // RDLC, followed by the parameter name as shown in the grid.
                                    strData = strData + "VDF_INSERT;";
                                    strData = strData + "RDLC;";
                                    strData = strData + ary[0] + ";";
                                    int l = 1;
                                    var chkPV = false;
                                    // Names starting with "dt." get type code 8 and length 40
                                    // whatever their type column says.
                                    if (ary[0].StartsWith("dt."))
                                    {
                                        chkPV = true;
                                    }

                                    if (chkPV)
                                    {
                                        strData = strData + "8;";
                                        l = 40;
                                    }
                                    else
                                    {
                                        // Type codes and lengths: DATETIME 6/10, absolute 0/1,
                                        // boolean 1/1, byte 2/1, INT 3/1, DINT 4/2, REAL 5/2,
                                        // STRING 8/20, word 7/1, anything else 0/1. The absolute,
                                        // boolean, byte and word entries are compared with
                                        // translated words, so they match only the text the grid
                                        // shows in the current language.
                                        string strType = ary[1];
                                        if (Operators.CompareString(strType, "DATETIME", false) == 0)
                                        {
                                            strData = strData + "6;";
                                            l = 10;
                                        }
                                        else if (Operators.CompareString(strType, GlobalFile.Language.GetString("*VDFAbsolut"), false) == 0)
                                        {
                                            strData = strData + "0;";
                                            l = 1;
                                        }
                                        else if (Operators.CompareString(strType, GlobalFile.Language.GetString("*VDFBOOLEAN"), false) == 0)
                                        {
                                            strData = strData + "1;";
                                            l = 1;
                                        }
                                        else if (Operators.CompareString(strType, GlobalFile.Language.GetString("*VDFByte"), false) == 0)
                                        {
                                            strData = strData + "2;";
                                            l = 1;
                                        }
                                        else if (Operators.CompareString(strType, "INT", false) == 0)
                                        {
                                            strData = strData + "3;";
                                            l = 1;
                                        }
                                        else if (Operators.CompareString(strType, "DINT", false) == 0)
                                        {
                                            strData = strData + "4;";
                                            l = 2;
                                        }
                                        else if (Operators.CompareString(strType, "REAL", false) == 0)
                                        {
                                            strData = strData + "5;";
                                            l = 2;
                                        }
                                        else if (Operators.CompareString(strType, "STRING", false) == 0)
                                        {
                                            strData = strData + "8;";
                                            l = 20;
                                        }
                                        else if (Operators.CompareString(strType, GlobalFile.Language.GetString("*VDFWORD"), false) == 0)
                                        {
                                            strData = strData + "7;";
                                            l = 1;
                                        }
                                        else
                                        {
                                            strData = strData + "0;";
                                            l = 1;
                                        }
                                    }

                                    // Three zero fields come next, then the length chosen above,
                                    // for example "0;0;0;20;" for a STRING.
                                    strData = strData + "0;";
                                    strData = strData + "0;";
                                    strData = strData + "0;";
                                    strData = strData + l + ";";
                                    string tmpString = ary[0].Trim().ToLower();
                                    // The sys.* names get the pair "0;1" and all others get "4;0".
                                    // The test compares against a lower-cased name, so every
                                    // constant is written in lower case.
                                    if (Operators.CompareString(tmpString, "sys.createdreport", false) == 0 || Operators.CompareString(tmpString, "sys.exportpath", false) == 0 || Operators.CompareString(tmpString, "sys.exportfile", false) == 0 || Operators.CompareString(tmpString, "sys.importfile", false) == 0 || Operators.CompareString(tmpString, "sys.exportprinter", false) == 0 || Operators.CompareString(tmpString, "sys.exporttype", false) == 0 || Operators.CompareString(tmpString, "sys.create", false) == 0 || Operators.CompareString(tmpString, "sys.status", false) == 0)
                                    {
                                        strData = strData + "0;";
                                        strData = strData + "1;";
                                    }
                                    else
                                    {
                                        strData = strData + "4;";
                                        strData = strData + "0;";
                                    }

                                    strData = strData + "0;";
                                    strData = strData + KanalNR + ";";
                                    strData = strData + "\r";
                                }
                            }
                        }
                    }

                    // The drag starts only if at least one record was built; DoDragDrop returns
                    // once the drop has ended or been cancelled.
                    if (strData.Trim().Length > 0)
                    {
                        DGV.DoDragDrop(strData, DragDropEffects.Copy);
                    }
                }
                DGV = null;
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Selects every row of the parameter grid, so all parameters can be dragged in one block.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            var DGV = DGV_Parameter;
            int n = 0;
            var loopTo = DGV.RowCount - 1;
            for (int i = n; i <= loopTo; i++)
                DGV.Rows[i].Selected = true;
            DGV = null;
        }

        /// <summary>
        /// Field lists of the project's database connections, one MyDatatset for each connection
        /// that returned at least one column; filled once by GetDBConnections during load.
        /// </summary>
        private ArrayList DB_DS_List = new ArrayList();
        /// <summary>
        /// Data sets parsed from the selected report, rebuilt by LoadReportDataTableSettings on
        /// every selection.
        /// </summary>
        private ArrayList RP_DS_List = new ArrayList();

        /// <summary>
        /// Rebuilds DB_DS_List from GlobalFile.glbProject.dbConnections, taking the trimmed
        /// connection name as data set name and the schema from GetFields as field list. Errors are
        /// swallowed, so a failure midway leaves the entries added so far.
        /// </summary>
        private void GetDBConnections()
        {
            try
            {
                DB_DS_List.Clear();

                if (GlobalFile.glbProject.dbConnections is object && GlobalFile.glbProject.dbConnections.Count > 0)
                {
                    int k = 0;
                    var loopTo = GlobalFile.glbProject.dbConnections.Count - 1;
                    for (int i = k; i <= loopTo; i++)
                    {
                        // Entries that are null or have a null or empty name are skipped.
                        if (GlobalFile.glbProject.dbConnections[i] is object && GlobalFile.glbProject.dbConnections[i].Name is object && Operators.CompareString(GlobalFile.glbProject.dbConnections[i].Name, string.Empty, false) != 0)
                        {
                            string tmpString = GlobalFile.glbProject.dbConnections[i].Name.Trim();
                            var tmpMDS = new MyDatatset();
                            tmpMDS.Name = tmpString;
                            tmpMDS._list = GetFields(tmpString);
                            // GetFields returns null when it could not read any column, and such a
                            // connection is left out, so the LINK picker never offers it.
                            if (tmpMDS._list is object)
                            {
                                DB_DS_List.Add(tmpMDS);
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Returns the column list of a SELECT statement, or "*" when none can be found. Example:
        /// "SELECT id, name FROM t" gives "id, name", because SELECT is found at 0 and FROM at 16,
        /// so the ten characters from index 6 are taken and trimmed. Null, empty text or a
        /// statement without SELECT before FROM gives "*".
        /// </summary>
        public string GetSelectedFieldsString(string _selectstring)
        {
            string strFieldnames = "*";
            string strSelect = null;
            try
            {
                if (_selectstring is object && Operators.CompareString(_selectstring, string.Empty, false) != 0)
                {
                    strSelect = _selectstring.Trim();
                    {
                        int _n;
                        _n = strSelect.IndexOf("SELECT", System.StringComparison.InvariantCultureIgnoreCase);
                        int _m;
                        _m = strSelect.IndexOf("FROM", System.StringComparison.InvariantCultureIgnoreCase);
                        // Both keywords are searched ignoring case, and the first occurrence of
                        // each counts.
                        if (_n >= 0)
                        {
                            _n += 6;
                            if (_m > _n)
                            {
                                {
                                    int _l;
                                    _l = _m - _n;
                                    strSelect = strSelect.Substring(_n, _l);
                                    if (strSelect is object && Operators.CompareString(strSelect, string.Empty, false) != 0)
                                    {
                                        strFieldnames = strSelect.Trim();
                                    }
                                }
                            }
                        }
                        // If the list contains "TOP ", the part up to the first space after the
                        // count is cut off from the left.
                        if (strFieldnames.Length > 0)
                        {
                            _n = Strings.InStr(1, strFieldnames.ToUpper(), "TOP ", Microsoft.VisualBasic.CompareMethod.Binary);
                            if (_n > 0)
                            {
                                int _l = _n + 4, _p = strFieldnames.Length;
                                int _i;
                                for (_i = _l; _i <= _p; _i++)
                                {
                                    if (Operators.CompareString(Strings.Mid(strFieldnames, _i, 1), " ", false) == 0)
                                    {
                                        strFieldnames = Strings.Right(strFieldnames, strSelect.Length - _i - 1);
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // Any exception during the cutting returns "*".
                strFieldnames = "*";
            }
            finally
            {
                strSelect = null;
            }

            return strFieldnames;
        }

        /// <summary>
        /// Reads the column schema of a named database connection without fetching rows and returns
        /// it as FieldInfo items with name, provider type name, .NET type and size. It returns null
        /// when no connection has that name, when the connection has no Table, when the DBMS is not
        /// Firebird, SQL Server or MySQL, or when no column could be read. Database errors are
        /// shown in a message box after the connection has been cleaned up.
        /// </summary>
        public BindingList<FieldInfo> GetFields(string DBConnectionName)
        {
            BindingList<FieldInfo> autoReturnValue = default;
            var _objFI = (BindingList<FieldInfo>)null;
            string strConnectionString = null;
            string strSelect = null;
            string _Table = null;
            DBConnection _dbCon = null;
            int i = 0;
            var loopTo = GlobalFile.glbProject.dbConnections.Count - 1;
            for (int j = i; j <= loopTo; j++)
            {
                // Exact, case-sensitive name match; the first matching connection is wrapped in a
                // new DBConnection.
                if (Operators.CompareString(GlobalFile.glbProject.dbConnections[j].Name, DBConnectionName, false) == 0)
                {
                    _dbCon = new DBConnection(GlobalFile.glbProject.dbConnections[j]);
                    break;
                }
            }

            try
            {
                if (_dbCon is object)
                {
                    {
                        // A connection without a Table name yields null, even when it has its own
                        // SelectString.
                        if (_dbCon.Table is null || _dbCon.Table.Length <= 0)
                        {
                            autoReturnValue = null;
                            return autoReturnValue;
                        }
                    }
                    var _Message = (string)null;
                    if (_objFI is object)
                    {
                        _objFI.Clear();
                    }
                    else
                    {
                        _objFI = new BindingList<FieldInfo>();
                    }

                    // Each branch uses the connection's own SelectString when it has one and
                    // otherwise selects all columns of the table, quoting the name in the syntax
                    // of that database.
                    switch (_dbCon.DBMS)
                    {
                        case DBMS.Firebird:
                            {
                                strConnectionString = null;
                                FbConnection connFB = null;
                                FbCommand cmdFB = null;
                                FbDataReader readFB = null;
                                DataTable dtFB = null;
                                _Table = null;
                                try
                                {
                                    {
                                        strConnectionString = _dbCon.getConnectString();
                                        connFB = new FbConnection(strConnectionString);
                                        connFB.Open();
                                        _Table = _dbCon.SelectString;
                                        if (_Table is object && _Table.Length > 0)
                                        {
                                            cmdFB = new FbCommand(_Table, connFB);
                                        }
                                        else
                                        {
                                            // Double quotes in the table name are doubled, so a
                                            // table named My"Tab becomes "My""Tab".
                                            cmdFB = new FbCommand("SELECT * FROM \"" + _dbCon.Table.Replace("\"", "\"\"") + "\"", connFB);
                                        }

                                        // SchemaOnly asks only for column metadata; GetSchemaTable
                                        // returns one row per column with ColumnName,
                                        // ProviderType, DataType and ColumnSize.
                                        readFB = cmdFB.ExecuteReader(CommandBehavior.SchemaOnly);
                                        dtFB = readFB.GetSchemaTable();
                                        if (dtFB is object && dtFB.Rows.Count > 0)
                                        {
                                            int k = 0;
                                            int loopTo1 = dtFB.Rows.Count - 1;
                                            // ProviderType is cast to the provider's own type
                                            // enum, so the stored type text is the enum name.
                                            for (int n = k; n <= loopTo1; n++)
                                                _objFI.Add(new FieldInfo(Conversions.ToString(dtFB.Rows[n]["ColumnName"]), ((FbDbType)dtFB.Rows[n]["ProviderType"]).ToString(), (Type)dtFB.Rows[n]["DataType"], Conversions.ToInteger(dtFB.Rows[n]["ColumnSize"])));
                                        }
                                    }
                                    break;
                                }
                                catch (FbException DBex)
                                {
                                    // Database errors are turned into a message with code and
                                    // text; other errors are also written to the error log. Both
                                    // are shown once the switch is done.
                                    var m = DBex;
                                    _Message = "ErrorCode: " + Conversions.ToString(m.ErrorCode) + "\r\nErrorMsg: " + m.Message;
                                }
                                catch (Exception ex)
                                {
                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                    _Message = ex.Message;
                                }
                                finally
                                {
                                    // Connection, command, reader and schema table are closed and
                                    // released in this order on every path, success or error.
                                    strConnectionString = null;
                                    {
                                        ref var withBlock = ref connFB;
                                        if (withBlock is object)
                                        {
                                            if (withBlock.State == ConnectionState.Open)
                                            {
                                                withBlock.Close();
                                            }

                                            withBlock.Dispose();
                                            withBlock = null;
                                        }
                                    }

                                    {
                                        ref var withBlock1 = ref cmdFB;
                                        if (withBlock1 is object)
                                        {
                                            withBlock1.Dispose();
                                            withBlock1 = null;
                                        }
                                    }

                                    {
                                        ref var withBlock2 = ref readFB;
                                        if (withBlock2 is object)
                                        {
                                            if (withBlock2.IsClosed == false)
                                            {
                                                withBlock2.Close();
                                            }

                                            withBlock2 = null;
                                        }
                                    }

                                    {
                                        ref var withBlock3 = ref dtFB;
                                        if (withBlock3 is object)
                                        {
                                            withBlock3.Dispose();
                                            withBlock3 = null;
                                        }
                                    }
                                }

                                break;
                            }

                        case DBMS.Microsoft_SQL_Server:
                            {
                                strConnectionString = null;
                                SqlConnection connSQL = null;
                                SqlCommand cmdSQL = null;
                                SqlDataReader readSQL = null;
                                DataTable dtSQL = null;
                                strSelect = _dbCon.SelectString;
                                try
                                {
                                    strConnectionString = _dbCon.getConnectString();
                                    connSQL = new SqlConnection(strConnectionString);
                                    connSQL.Open();
                                    // Without its own SelectString the table is bracket-quoted,
                                    // with the schema when one is set. Example: schema dbo and
                                    // table Orders give SELECT * FROM [dbo].[Orders]; a ']' in a
                                    // name is doubled.
                                    if (strSelect is object && strSelect.Length > 0)
                                    {
                                        cmdSQL = new SqlCommand(strSelect, connSQL);
                                    }
                                    else if (_dbCon.Schema is object && Operators.CompareString(_dbCon.Schema, string.Empty, false) != 0)
                                    {
                                        cmdSQL = new SqlCommand("SELECT * FROM [" + _dbCon.Schema.Replace("]", "]]") + "].[" + _dbCon.Table.Replace("]", "]]") + "]", connSQL);
                                    }
                                    else
                                    {
                                        cmdSQL = new SqlCommand("SELECT * FROM [" + _dbCon.Table.Replace("]", "]]") + "]", connSQL);
                                    }

                                    // Errors while reading the schema are swallowed here, which
                                    // leaves dtSQL null and the field list empty.
                                    try
                                    {
                                        readSQL = cmdSQL.ExecuteReader(CommandBehavior.SchemaOnly);
                                        dtSQL = readSQL.GetSchemaTable();
                                    }
                                    catch (Exception)
                                    {
                                    }

                                    if (dtSQL is object && dtSQL.Rows.Count > 0)
                                    {
                                        int k = 0;
                                        int loopTo2 = dtSQL.Rows.Count - 1;
                                        for (int n = k; n <= loopTo2; n++)
                                            _objFI.Add(new FieldInfo(Conversions.ToString(dtSQL.Rows[n]["ColumnName"]), ((SqlDbType)dtSQL.Rows[n]["ProviderType"]).ToString(), (Type)dtSQL.Rows[n]["DataType"], Conversions.ToInteger(dtSQL.Rows[n]["ColumnSize"])));
                                    }
                                    break;
                                }
                                catch (SqlException DBex)
                                {
                                    var m = DBex;
                                    // The SQL Server message also contains the error number, the
                                    // statement and the connection string.
                                    _Message = "ErrorCode: " + Conversions.ToString(m.ErrorCode) + "\r\nErrorNr: " + Conversions.ToString(m.Number) + "\r\nErrorMsg: " + m.Message + "\r\n" + strSelect + "\r\n" + strConnectionString;
                                }
                                catch (Exception ex)
                                {
                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                    _Message = ex.Message;
                                }
                                finally
                                {
                                    strConnectionString = null;
                                    {
                                        ref var withBlock4 = ref connSQL;
                                        if (withBlock4 is object)
                                        {
                                            if (withBlock4.State == ConnectionState.Open)
                                            {
                                                withBlock4.Close();
                                            }

                                            withBlock4.Dispose();
                                            withBlock4 = null;
                                        }
                                    }

                                    {
                                        ref var withBlock5 = ref cmdSQL;
                                        if (withBlock5 is object)
                                        {
                                            withBlock5.Dispose();
                                            withBlock5 = null;
                                        }
                                    }

                                    {
                                        ref var withBlock6 = ref readSQL;
                                        if (withBlock6 is object)
                                        {
                                            if (withBlock6.IsClosed == false)
                                            {
                                                withBlock6.Close();
                                            }

                                            withBlock6 = null;
                                        }
                                    }

                                    {
                                        ref var withBlock7 = ref dtSQL;
                                        if (withBlock7 is object)
                                        {
                                            withBlock7.Dispose();
                                            withBlock7 = null;
                                        }
                                    }
                                }

                                break;
                            }

                        case DBMS.MySQL:
                            {
                                strConnectionString = null;
                                var connMS = (MySqlConnection)null;
                                var cmdMS = (MySqlCommand)null;
                                var readMS = (MySqlDataReader)null;
                                DataTable dtMS = null;
                                try
                                {
                                    strConnectionString = _dbCon.getConnectString();
                                    connMS = new MySqlConnection(strConnectionString);
                                    connMS.Open();
                                    // Same choice as for the other databases: the connection's own
                                    // statement first, otherwise the whole table.
                                    string strQuery = _dbCon.SelectString;
                                    if (strQuery is object && strQuery.Length > 0)
                                    {
                                        cmdMS = new MySqlCommand(strQuery, connMS);
                                    }
                                    else
                                    {
                                        // Backticks in the table name are doubled, so My`Tab
                                        // becomes `My``Tab`.
                                        cmdMS = new MySqlCommand("SELECT * FROM `" + _dbCon.Table.Replace("`", "``") + "`", connMS);
                                    }

                                    readMS = cmdMS.ExecuteReader(CommandBehavior.SchemaOnly);
                                    dtMS = readMS.GetSchemaTable();
                                    if (dtMS is object && dtMS.Rows.Count > 0)
                                    {
                                        int k = 0;
                                        int loopTo3 = dtMS.Rows.Count - 1;
                                        for (int n = k; n <= loopTo3; n++)
                                            _objFI.Add(new FieldInfo(Conversions.ToString(dtMS.Rows[n]["ColumnName"]), ((MySqlDbType)dtMS.Rows[n]["ProviderType"]).ToString(), (Type)dtMS.Rows[n]["DataType"], Conversions.ToInteger(dtMS.Rows[n]["ColumnSize"])));
                                    }
                                }
                                catch (MySqlException DBex)
                                {
                                    var m = DBex;
                                    _Message = "ErrorCode: " + Conversions.ToString(m.ErrorCode) + "\r\nErrorNr: " + Conversions.ToString(m.Number) + "\r\nErrorMsg: " + m.Message;
                                }
                                catch (Exception ex)
                                {
                                    GlobalFile.WriteToErrorLog(ex.ToString());
                                    _Message = ex.Message;
                                }
                                finally
                                {
                                    strConnectionString = null;
                                    {
                                        ref var withBlock8 = ref connMS;
                                        if (withBlock8 is object)
                                        {
                                            if (withBlock8.State == System.Data.ConnectionState.Open)
                                            {
                                                withBlock8.Close();
                                            }

                                            withBlock8.Dispose();
                                            withBlock8 = null;
                                        }
                                    }

                                    {
                                        ref var withBlock9 = ref cmdMS;
                                        if (withBlock9 is object)
                                        {
                                            withBlock9.Dispose();
                                            withBlock9 = null;
                                        }
                                    }

                                    {
                                        ref var withBlock10 = ref readMS;
                                        if (withBlock10 is object)
                                        {
                                            if (withBlock10.IsClosed == false)
                                            {
                                                withBlock10.Close();
                                            }

                                            withBlock10 = null;
                                        }
                                    }

                                    {
                                        ref var withBlock11 = ref dtMS;
                                        if (withBlock11 is object)
                                        {
                                            withBlock11.Dispose();
                                            withBlock11 = null;
                                        }
                                    }
                                }

                                break;
                            }

                        // Any other DBMS reads no schema; the empty list then makes the method
                        // return null.
                        default:
                            {
                                break;
                            }
                    }
                    // One message box at most per call, shown after the connection has been
                    // released.
                    if (_Message is object && Operators.CompareString(_Message, string.Empty, false) != 0)
                    {
                        Interaction.MsgBox(_Message);
                    }
                }

                {
                    ref var withBlock12 = ref _dbCon;
                    // When no connection matched, _dbCon is null and this access throws; the catch
                    // below then makes the method return null.
                    _Table = withBlock12.SelectString;
                }

                if (_Table is object && _Table.Length > 0)
                {
                    GetSelectedFieldsString(_Table);
                }

                // Only a list with at least one column is returned; an empty list gives null.
                if (_objFI is object && _objFI.Count > 0)
                {
                    autoReturnValue = _objFI;
                    return autoReturnValue;
                }
            }
            catch (Exception)
            {
            }

            return autoReturnValue;
        }

        #endregion

        /// <summary>
        /// The chosen folder replaces the export path box; Cancel leaves it unchanged.
        /// </summary>
        private void btnProject_Click(object sender, EventArgs e)
        {
            if (fbdFolder.ShowDialog() == DialogResult.OK)
            {
                TB_exportPath.Text = fbdFolder.SelectedPath;
            }
        }
    }
}
