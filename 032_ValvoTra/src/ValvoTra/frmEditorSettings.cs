/*
 * Declares the settings dialog as a Windows Forms form split into tab pages, each holding group
 * boxes, check boxes, radio buttons, text boxes, a grid, a numeric field, a progress bar and a
 * color dialog that together edit editor options. This part of the class holds the control fields,
 * the constructor, disposal and two pieces of per-instance state. The constructor subscribes the
 * form's Load, KeyUp, FormClosing and FormClosed events to handler methods and then builds the
 * controls through InitializeComponent. Dispose releases the components container before the base
 * form is disposed. The raster flag and the invalid-shortcut list live for one dialog instance and
 * start out false and null.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Drawing.Design;

namespace ValvoTra
{
    public partial class frmEditorSettings : System.Windows.Forms.Form
    {

        /// <summary>
        /// Container for designer-created components; it stays null unless something assigns it,
        /// which is why Dispose checks it before disposing.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Each control field carries AccessedThroughProperty naming a property with the same name
        /// minus the underscore, so code is expected to reach the control through that property
        /// rather than this backing field.
        /// </summary>
        [AccessedThroughProperty("btnOK")]
        private Button _btnOK;
        [AccessedThroughProperty("btnCancel")]
        private Button _btnCancel;
        [AccessedThroughProperty("cdMarkerColor")]
        private ColorDialog _cdMarkerColor;
        [AccessedThroughProperty("tabIntelliVDF")]
        private TabPage _tabIntelliVDF;
        [AccessedThroughProperty("grpIntelliVDF")]
        private GroupBox _grpIntelliVDF;
        [AccessedThroughProperty("rdbIntelliScopeProject")]
        private RadioButton _rdbIntelliScopeProject;
        [AccessedThroughProperty("rdbIntelliScopePic")]
        private RadioButton _rdbIntelliScopePic;
        [AccessedThroughProperty("lblIntelliScope")]
        private Label _lblIntelliScope;
        [AccessedThroughProperty("chkIntelliVDFActive")]
        private CheckBox _chkIntelliVDFActive;
        [AccessedThroughProperty("tabShortCuts")]
        private TabPage _tabShortCuts;
        [AccessedThroughProperty("btnResetShortCutDefaults")]
        private Button _btnResetShortCutDefaults;
        /// <summary>
        /// Grid on the shortcut page; its column is the field that follows, and it sits next to the
        /// reset button that shares the page.
        /// </summary>
        [AccessedThroughProperty("dgvShortCuts")]
        private DataGridView _dgvShortCuts;
        [AccessedThroughProperty("clmShortCuts")]
        private DataGridViewTextBoxColumn _clmShortCuts;
        [AccessedThroughProperty("tabToolTips")]
        private TabPage _tabToolTips;
        [AccessedThroughProperty("grpToolTips")]
        private GroupBox _grpToolTips;
        [AccessedThroughProperty("chkToolTips")]
        private CheckBox _chkToolTips;
        [AccessedThroughProperty("picToolTips")]
        private PictureBox _picToolTips;
        [AccessedThroughProperty("tabRubberband")]
        private TabPage _tabRubberband;
        [AccessedThroughProperty("grpRubberBand")]
        private GroupBox _grpRubberBand;
        [AccessedThroughProperty("rdbRubberBandB")]
        private RadioButton _rdbRubberBandB;
        [AccessedThroughProperty("rdbRubberBandA")]
        private RadioButton _rdbRubberBandA;
        [AccessedThroughProperty("picRubberBandB")]
        private PictureBox _picRubberBandB;
        [AccessedThroughProperty("picRubberBandA")]
        private PictureBox _picRubberBandA;
        [AccessedThroughProperty("tabObjectMarker")]
        private TabPage _tabObjectMarker;
        [AccessedThroughProperty("grpObjectMarker")]
        private GroupBox _grpObjectMarker;
        [AccessedThroughProperty("lblMarkerMode")]
        private Label _lblMarkerMode;
        [AccessedThroughProperty("rdbMarkerModeStandard")]
        private RadioButton _rdbMarkerModeStandard;
        [AccessedThroughProperty("rdbMarkerModeSimple")]
        private RadioButton _rdbMarkerModeSimple;
        /// <summary>
        /// NumericUpDown keeps its Value between its Minimum and Maximum, so any value read here is
        /// already clamped to whatever range the designer sets.
        /// </summary>
        [AccessedThroughProperty("nudMarkerSize")]
        private NumericUpDown _nudMarkerSize;
        [AccessedThroughProperty("lblMarkerSize")]
        private Label _lblMarkerSize;
        /// <summary>
        /// Eight label fields follow, named for the corners and edge midpoints of a box; left,
        /// middle and right combine with top, middle and bottom, leaving out only the centre.
        /// </summary>
        [AccessedThroughProperty("ObjectMarker_Right_Bottom")]
        private Label _ObjectMarker_Right_Bottom;
        [AccessedThroughProperty("btnObjectMarker")]
        private Button _btnObjectMarker;
        [AccessedThroughProperty("ObjectMarker_Right_Middle")]
        private Label _ObjectMarker_Right_Middle;
        [AccessedThroughProperty("ObjectMarker_Right_Top")]
        private Label _ObjectMarker_Right_Top;
        [AccessedThroughProperty("ObjectMarker_Middle_Bottom")]
        private Label _ObjectMarker_Middle_Bottom;
        [AccessedThroughProperty("ObjectMarker_Left_Top")]
        private Label _ObjectMarker_Left_Top;
        [AccessedThroughProperty("ObjectMarker_Middle_Top")]
        private Label _ObjectMarker_Middle_Top;
        [AccessedThroughProperty("ObjectMarker_Left_Middle")]
        private Label _ObjectMarker_Left_Middle;
        [AccessedThroughProperty("ObjectMarker_Left_Bottom")]
        private Label _ObjectMarker_Left_Bottom;
        [AccessedThroughProperty("tabEditorLanguage")]
        private TabPage _tabEditorLanguage;
        [AccessedThroughProperty("grpEditorLanguage")]
        private GroupBox _grpEditorLanguage;
        [AccessedThroughProperty("rdbEnglish")]
        private RadioButton _rdbEnglish;
        [AccessedThroughProperty("rdbGerman")]
        private RadioButton _rdbGerman;
        [AccessedThroughProperty("tabPassword")]
        private TabPage _tabPassword;
        [AccessedThroughProperty("chkEnablePass")]
        private CheckBox _chkEnablePass;
        [AccessedThroughProperty("grpChangePass")]
        private GroupBox _grpChangePass;
        [AccessedThroughProperty("lblSafety")]
        private Label _lblSafety;
        [AccessedThroughProperty("lblPwdSafety")]
        private Label _lblPwdSafety;
        /// <summary>
        /// A ProgressBar only accepts values between its Minimum and Maximum and throws on anything
        /// outside, so whatever sets it must keep its value inside that range.
        /// </summary>
        [AccessedThroughProperty("prgPasswordStrength")]
        private ProgressBar _prgPasswordStrength;
        /// <summary>
        /// The current, new and confirmation text boxes on the password page are separate controls,
        /// so comparing new against confirm means reading both Text values.
        /// </summary>
        [AccessedThroughProperty("txtConfirmPass")]
        private TextBox _txtConfirmPass;
        [AccessedThroughProperty("txtNewPass")]
        private TextBox _txtNewPass;
        [AccessedThroughProperty("lblConfirmPass")]
        private Label _lblConfirmPass;
        [AccessedThroughProperty("lblNewPass")]
        private Label _lblNewPass;
        [AccessedThroughProperty("txtCurrentPass")]
        private TextBox _txtCurrentPass;
        [AccessedThroughProperty("lblCurrentPass")]
        private Label _lblCurrentPass;
        [AccessedThroughProperty("tabRaster")]
        private TabPage _tabRaster;
        [AccessedThroughProperty("grpRaster")]
        private GroupBox _grpRaster;
        [AccessedThroughProperty("chkSnapToGrid")]
        private CheckBox _chkSnapToGrid;
        /// <summary>
        /// Five radio buttons with numeric names; they are listed here from highest to lowest and
        /// keep their names as declared.
        /// </summary>
        [AccessedThroughProperty("rdb25")]
        private RadioButton _rdb25;
        [AccessedThroughProperty("rdb20")]
        private RadioButton _rdb20;
        [AccessedThroughProperty("rdb15")]
        private RadioButton _rdb15;
        [AccessedThroughProperty("rdb10")]
        private RadioButton _rdb10;
        [AccessedThroughProperty("rdb5")]
        private RadioButton _rdb5;
        [AccessedThroughProperty("lblRasterDist")]
        private Label _lblRasterDist;
        [AccessedThroughProperty("chkRaster")]
        private CheckBox _chkRaster;
        /// <summary>
        /// The dialog's TabControl; the many TabPage fields in this class are the pages it can
        /// show.
        /// </summary>
        [AccessedThroughProperty("tabEditorSettings")]
        private TabControl _tabEditorSettings;
        [AccessedThroughProperty("tabProjectDirectory")]
        private TabPage _tabProjectDirectory;
        [AccessedThroughProperty("grpProjectDirectory")]
        private GroupBox _grpProjectDirectory;
        [AccessedThroughProperty("btnChangeProjectDir")]
        private Button _btnChangeProjectDir;
        [AccessedThroughProperty("txtProjectDirectory")]
        private TextBox _txtProjectDirectory;
        [AccessedThroughProperty("TabVarWiz")]
        private TabPage _TabVarWiz;
        [AccessedThroughProperty("chkVarWiz_Overwrite")]
        private CheckBox _chkVarWiz_Overwrite;
        [AccessedThroughProperty("chkVarWiz_CreateNames")]
        private CheckBox _chkVarWiz_CreateNames;
        [AccessedThroughProperty("chkVarWiz_Active")]
        private CheckBox _chkVarWiz_Active;
        [AccessedThroughProperty("grpVarWiz")]
        private GroupBox _grpVarWiz;
        [AccessedThroughProperty("tabOnlineUpdate")]
        private TabPage _tabOnlineUpdate;
        [AccessedThroughProperty("grpOnlineUpdate")]
        private GroupBox _grpOnlineUpdate;
        [AccessedThroughProperty("lblDomain")]
        private Label _lblDomain;
        [AccessedThroughProperty("lblPassword")]
        private Label _lblPassword;
        [AccessedThroughProperty("lblUserName")]
        private Label _lblUserName;
        [AccessedThroughProperty("txtPassword")]
        private TextBox _txtPassword;
        [AccessedThroughProperty("txtUserName")]
        private TextBox _txtUserName;
        [AccessedThroughProperty("txtAddress")]
        private TextBox _txtAddress;
        [AccessedThroughProperty("chkUseProxy")]
        private CheckBox _chkUseProxy;
        [AccessedThroughProperty("txtDomain")]
        private TextBox _txtDomain;
        [AccessedThroughProperty("lblAddress")]
        private Label _lblAddress;
        /// <summary>
        /// A second DataGridViewTextBoxColumn field besides the shortcut column declared earlier.
        /// </summary>
        [AccessedThroughProperty("DataGridViewTextBoxColumn1")]
        private DataGridViewTextBoxColumn _DataGridViewTextBoxColumn1;
        [AccessedThroughProperty("lblIntelliSensitivity")]
        private Label _lblIntelliSensitivity;
        [AccessedThroughProperty("chkIntelliBitCount")]
        private CheckBox _chkIntelliBitCount;
        [AccessedThroughProperty("chkIntelliOffset")]
        private CheckBox _chkIntelliOffset;
        [AccessedThroughProperty("chkIntelliPV")]
        private CheckBox _chkIntelliPV;
        [AccessedThroughProperty("chkIntelliGroup")]
        private CheckBox _chkIntelliGroup;
        [AccessedThroughProperty("chkVarWiz_ExpertMode")]
        private CheckBox _chkVarWiz_ExpertMode;
        [AccessedThroughProperty("chkNoOnlineConnection")]
        private CheckBox _chkNoOnlineConnection;
        [AccessedThroughProperty("rdbGreek")]
        private RadioButton _rdbGreek;
        [AccessedThroughProperty("rdbPolish")]
        private RadioButton _rdbPolish;
        [AccessedThroughProperty("chkVarWiz_DatenBereichManuell")]
        private CheckBox _chkVarWiz_DatenBereichManuell;
        [AccessedThroughProperty("tabTransmitProject")]
        private TabPage _tabTransmitProject;
        [AccessedThroughProperty("grpRemoteDisplay")]
        private GroupBox _grpRemoteDisplay;
        [AccessedThroughProperty("btnRemoteDisplay")]
        private Button _btnRemoteDisplay;
        [AccessedThroughProperty("txtRemoteDisplay")]
        private TextBox _txtRemoteDisplay;
        [AccessedThroughProperty("tabSymbolLibrary")]
        private TabPage _tabSymbolLibrary;
        [AccessedThroughProperty("GroupBox1")]
        private GroupBox _GroupBox1;
        [AccessedThroughProperty("chkEditSymbolsDefaultApp")]
        private CheckBox _chkEditSymbolsDefaultApp;
        [AccessedThroughProperty("chkConfirmDeleteSymbols")]
        private CheckBox _chkConfirmDeleteSymbols;
        [AccessedThroughProperty("chkConfirmOverwriteSymbols")]
        private CheckBox _chkConfirmOverwriteSymbols;
        [AccessedThroughProperty("grpStyleDirectory")]
        private GroupBox _grpStyleDirectory;
        [AccessedThroughProperty("btnStyleDirectory")]
        private Button _btnStyleDirectory;
        [AccessedThroughProperty("txtStyleDirectory")]
        private TextBox _txtStyleDirectory;
        [AccessedThroughProperty("rdbFrench")]
        private RadioButton _rdbFrench;
        [AccessedThroughProperty("chkVarWiz_RegisterPlaceholder")]
        private CheckBox _chkVarWiz_RegisterPlaceholder;
        /// <summary>
        /// GroupBox1 and GroupBox2 keep their generic designer names; their page is only known from
        /// how InitializeComponent places them.
        /// </summary>
        [AccessedThroughProperty("GroupBox2")]
        private GroupBox _GroupBox2;
        [AccessedThroughProperty("btnSymbolDirectory")]
        private Button _btnSymbolDirectory;
        [AccessedThroughProperty("txtSymbolDirectory")]
        private TextBox _txtSymbolDirectory;

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.

        public frmEditorSettings()
        {
            // The four handlers are attached before InitializeComponent and before the form is
            // shown, so Load, KeyUp, FormClosing and FormClosed all reach them from the first time
            // they fire.
            FormClosed += frmEditorSettings_FormClosed;
            // FormClosing is raised before FormClosed, and a FormClosing handler can cancel the
            // close; FormClosed only runs once closing is certain.
            FormClosing += frmEditorSettings_FormClosing;
            // KeyUp on the form itself only sees keys while the form has focus, unless KeyPreview
            // is turned on so child controls pass their keys up first.
            KeyUp += frmEditorSettings_KeyUp;
            Load += frmEditorSettings_Load;

            // Dieser Aufruf ist für den Windows Form-Designer erforderlich.
            InitializeComponent();
        }

        /// <summary>
        /// DebuggerNonUserCode makes the debugger step over this method by default, as it does for
        /// other designer-style code.
        /// </summary>
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The finally block makes base.Dispose run even if disposing the components container
            // throws.
            try
            {
                // When disposing is false the call comes from the finalizer, where managed objects
                // must not be touched, so components is only disposed on an explicit Dispose or
                // Close.
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // Disposing the base form disposes its child controls, so the control fields above
                // become unusable once this has run.
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Per-instance flag that starts false each time the dialog is created, so nothing carries
        /// over from an earlier instance of the form.
        /// </summary>
        private bool m_Raster_Changed = false;
        /// <summary>
        /// Declared without an initializer, so it is null until something assigns a list, and any
        /// reader must allow for null before counting or walking its Shortcut entries.
        /// </summary>
        private System.Collections.Generic.List<Shortcut> m_InvalidShortCuts;

    }
}
