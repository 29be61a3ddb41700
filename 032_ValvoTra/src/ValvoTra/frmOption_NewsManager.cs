/*
 * Builds a settings dialog from a seven-page tab control, a modem group on the right, a log-folder
 * group at the bottom, and OK and help buttons. Every control sits in a private field behind an
 * internal virtual property, and the setters of btnOK, chkLog and btnLog also move their event
 * handlers, so assigning these properties in InitializeComponent wires the clicks. On Load, the
 * form's own Text and each control's Text up to four levels deep are passed through
 * GlobalFile.Language.GetString, and then GlobalFile.LoadFormState runs. Escape and OK both close
 * the form, and every close runs GlobalFile.SaveFormState. F1 help goes to GlobalFile.CallHelp.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace ValvoTra
{
/// <summary>
/// This attribute comes from the Microsoft.VisualBasic assembly, so the project must reference it
/// for this class to compile.
/// </summary>
[Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
public class frmOption_NewsManager : System.Windows.Forms.Form
{
    /// <summary>
    /// Container for designer components; Dispose releases it only when it is not null.
    /// </summary>
    private System.ComponentModel.IContainer components;
    /// <summary>
    /// Group at 695,34 on the right of the form, outside the tab control, holding the COM and speed
    /// combo boxes and the init, dial, hang-up and extension fields.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpModem;
    internal virtual System.Windows.Forms.GroupBox grpModem
    {
        get
        {
            return _grpModem;
        }
        // Synchronized locks on this form instance for the duration of the setter, so two threads
        // assigning properties of the same form run one after the other; the getters take no lock.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpModem = value;
        }
    }
    /// <summary>
    /// Button at 753,373 under the modem group; its setter attaches btnOK_Click.
    /// </summary>
    private System.Windows.Forms.Button _btnOK;
    internal virtual System.Windows.Forms.Button btnOK
    {
        get
        {
            return _btnOK;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // A new delegate is built on every call, but delegates for the same method and target
            // compare equal, so the -= below still removes the one attached by the previous
            // assignment.
            System.EventHandler handler = btnOK_Click;
            // On the first assignment from InitializeComponent the backing field is still null, so
            // there is nothing to detach.
            if (_btnOK != null)
            {
                _btnOK.Click -= handler;
            }

            // Detaching before storing and attaching after keeps exactly one Click subscription:
            // assigning the same button twice removes and re-adds the handler instead of doubling
            // it.
            _btnOK = value;
            if (_btnOK != null)
            {
                _btnOK.Click += handler;
            }
        }
    }

    /// <summary>
    /// Button at 462,375 beside the log group. F1 help reaches the form through HelpRequested in
    /// the constructor.
    /// </summary>
    private System.Windows.Forms.Button _btnHelp;
    internal virtual System.Windows.Forms.Button btnHelp
    {
        get
        {
            return _btnHelp;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnHelp = value;
        }
    }

    /// <summary>
    /// Bottom-left group holding chkLog, txtLogDir and btnLog; its children are one level below the
    /// form, so Load translates their Text.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpLog;
    internal virtual System.Windows.Forms.GroupBox grpLog
    {
        get
        {
            return _grpLog;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpLog = value;
        }
    }

    /// <summary>
    /// Starts disabled. chkLog_CheckedChanged flips its Enabled state, and btnLog_Click fills it
    /// with the chosen folder path.
    /// </summary>
    private System.Windows.Forms.TextBox _txtLogDir;
    internal virtual System.Windows.Forms.TextBox txtLogDir
    {
        get
        {
            return _txtLogDir;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtLogDir = value;
        }
    }

    /// <summary>
    /// Small checkbox with no caption at 12,20 in the log group; its setter attaches
    /// chkLog_CheckedChanged.
    /// </summary>
    private System.Windows.Forms.CheckBox _chkLog;
    internal virtual System.Windows.Forms.CheckBox chkLog
    {
        get
        {
            return _chkLog;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // CheckedChanged fires on every change of Checked, whether the user clicks or code
            // sets it, and each firing flips txtLogDir and btnLog once.
            System.EventHandler handler = chkLog_CheckedChanged;
            if (_chkLog != null)
            {
                _chkLog.CheckedChanged -= handler;
            }

            _chkLog = value;
            if (_chkLog != null)
            {
                _chkLog.CheckedChanged += handler;
            }
        }
    }

    /// <summary>
    /// Text box below chkNebenstelle in the modem group, at 6,264.
    /// </summary>
    private System.Windows.Forms.TextBox _txtNebenstelle;
    internal virtual System.Windows.Forms.TextBox txtNebenstelle
    {
        get
        {
            return _txtNebenstelle;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtNebenstelle = value;
        }
    }

    /// <summary>
    /// Checkbox at 9,241 in the modem group; no handler is attached to it.
    /// </summary>
    private System.Windows.Forms.CheckBox _chkNebenstelle;
    internal virtual System.Windows.Forms.CheckBox chkNebenstelle
    {
        get
        {
            return _chkNebenstelle;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _chkNebenstelle = value;
        }
    }

    /// <summary>
    /// Text box at 6,147 in the modem group, under lblDialSeq.
    /// </summary>
    private System.Windows.Forms.TextBox _txtDialSeq;
    internal virtual System.Windows.Forms.TextBox txtDialSeq
    {
        get
        {
            return _txtDialSeq;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtDialSeq = value;
        }
    }

    private System.Windows.Forms.Label _lblDialSeq;
    internal virtual System.Windows.Forms.Label lblDialSeq
    {
        get
        {
            return _lblDialSeq;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _lblDialSeq = value;
        }
    }

    /// <summary>
    /// Text box at 6,99 in the modem group, under lblModem.
    /// </summary>
    private System.Windows.Forms.TextBox _txtModem;
    internal virtual System.Windows.Forms.TextBox txtModem
    {
        get
        {
            return _txtModem;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtModem = value;
        }
    }

    private System.Windows.Forms.Label _lblModem;
    internal virtual System.Windows.Forms.Label lblModem
    {
        get
        {
            return _lblModem;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _lblModem = value;
        }
    }

    /// <summary>
    /// Second combo box in the modem group, at 6,49. No items are added to it here.
    /// </summary>
    private System.Windows.Forms.ComboBox _cmbSpeed;
    internal virtual System.Windows.Forms.ComboBox cmbSpeed
    {
        get
        {
            return _cmbSpeed;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _cmbSpeed = value;
        }
    }

    /// <summary>
    /// Top combo box in the modem group, at 6,22. Like cmbSpeed, it gets no items here.
    /// </summary>
    private System.Windows.Forms.ComboBox _cmbCOM;
    internal virtual System.Windows.Forms.ComboBox cmbCOM
    {
        get
        {
            return _cmbCOM;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _cmbCOM = value;
        }
    }

    /// <summary>
    /// Text box at 6,199 in the modem group, under lblAuflegen.
    /// </summary>
    private System.Windows.Forms.TextBox _txtHangUp;
    internal virtual System.Windows.Forms.TextBox txtHangUp
    {
        get
        {
            return _txtHangUp;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtHangUp = value;
        }
    }

    private System.Windows.Forms.Label _lblAuflegen;
    internal virtual System.Windows.Forms.Label lblAuflegen
    {
        get
        {
            return _lblAuflegen;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _lblAuflegen = value;
        }
    }

    /// <summary>
    /// Group at the top left of tabFax that holds only txtFax.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpFax;
    internal virtual System.Windows.Forms.GroupBox grpFax
    {
        get
        {
            return _grpFax;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpFax = value;
        }
    }

    private System.Windows.Forms.TextBox _txtFax;
    internal virtual System.Windows.Forms.TextBox txtFax
    {
        get
        {
            return _txtFax;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtFax = value;
        }
    }

    /// <summary>
    /// Checkbox at the top left of tabQuitt.
    /// </summary>
    private System.Windows.Forms.CheckBox _chkQuitt;
    internal virtual System.Windows.Forms.CheckBox chkQuitt
    {
        get
        {
            return _chkQuitt;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _chkQuitt = value;
        }
    }

    private System.Windows.Forms.Label _lblCOMPort;
    internal virtual System.Windows.Forms.Label lblCOMPort
    {
        get
        {
            return _lblCOMPort;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _lblCOMPort = value;
        }
    }

    /// <summary>
    /// Combo box at 113,39 on tabQuitt, to the right of lblCOMPort.
    /// </summary>
    private System.Windows.Forms.ComboBox _cmbCOMPort;
    internal virtual System.Windows.Forms.ComboBox cmbCOMPort
    {
        get
        {
            return _cmbCOMPort;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _cmbCOMPort = value;
        }
    }

    /// <summary>
    /// Button at 10,65 on tabFax, below grpFax; no Click handler is attached to it.
    /// </summary>
    private System.Windows.Forms.Button _btnSearchFax;
    internal virtual System.Windows.Forms.Button btnSearchFax
    {
        get
        {
            return _btnSearchFax;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnSearchFax = value;
        }
    }

    /// <summary>
    /// Holds seven pages in this order: D1, D2, EPlus, Email, Fax, NTMsg, Quitt. SelectedIndex 0
    /// opens the dialog on tabD1.
    /// </summary>
    private System.Windows.Forms.TabControl _tabNewsManager;
    internal virtual System.Windows.Forms.TabControl tabNewsManager
    {
        get
        {
            return _tabNewsManager;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _tabNewsManager = value;
        }
    }

    /// <summary>
    /// First page. It holds grpMaxTriesD1 at the top right and grpD1 at the top left.
    /// </summary>
    private System.Windows.Forms.TabPage _tabD1;
    internal virtual System.Windows.Forms.TabPage tabD1
    {
        get
        {
            return _tabD1;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _tabD1 = value;
        }
    }

    /// <summary>
    /// Group at 10,10 on tabD1 whose only child is txtD1. At three levels below the form, txtD1 is
    /// the deepest level Load still translates.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpD1;
    internal virtual System.Windows.Forms.GroupBox grpD1
    {
        get
        {
            return _grpD1;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpD1 = value;
        }
    }

    private System.Windows.Forms.TextBox _txtD1;
    internal virtual System.Windows.Forms.TextBox txtD1
    {
        get
        {
            return _txtD1;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtD1 = value;
        }
    }

    /// <summary>
    /// Second page, laid out like tabD1 with grpMaxTriesD2 and grpD2.
    /// </summary>
    private System.Windows.Forms.TabPage _tabD2;
    internal virtual System.Windows.Forms.TabPage tabD2
    {
        get
        {
            return _tabD2;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _tabD2 = value;
        }
    }

    private System.Windows.Forms.GroupBox _grpD2;
    internal virtual System.Windows.Forms.GroupBox grpD2
    {
        get
        {
            return _grpD2;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpD2 = value;
        }
    }

    private System.Windows.Forms.TextBox _txtD2;
    internal virtual System.Windows.Forms.TextBox txtD2
    {
        get
        {
            return _txtD2;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtD2 = value;
        }
    }

    /// <summary>
    /// Third page, laid out like tabD1 with grpMaxTriesEPlus and grpEPlus.
    /// </summary>
    private System.Windows.Forms.TabPage _tabEPlus;
    internal virtual System.Windows.Forms.TabPage tabEPlus
    {
        get
        {
            return _tabEPlus;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _tabEPlus = value;
        }
    }

    private System.Windows.Forms.GroupBox _grpEPlus;
    internal virtual System.Windows.Forms.GroupBox grpEPlus
    {
        get
        {
            return _grpEPlus;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpEPlus = value;
        }
    }

    private System.Windows.Forms.TextBox _txtEPlus;
    internal virtual System.Windows.Forms.TextBox txtEPlus
    {
        get
        {
            return _txtEPlus;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtEPlus = value;
        }
    }

    /// <summary>
    /// Page holding nine direct children: the SMTP, POP server, POP user, POP password, sender,
    /// subject, DFÜ and retry groups, plus chkESMTP.
    /// </summary>
    private System.Windows.Forms.TabPage _tabEmail;
    internal virtual System.Windows.Forms.TabPage tabEmail
    {
        get
        {
            return _tabEmail;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _tabEmail = value;
        }
    }

    /// <summary>
    /// Checkbox at 186,27 on tabEmail, beside grpSMTPServer.
    /// </summary>
    private System.Windows.Forms.CheckBox _chkESMTP;
    internal virtual System.Windows.Forms.CheckBox chkESMTP
    {
        get
        {
            return _chkESMTP;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _chkESMTP = value;
        }
    }

    /// <summary>
    /// Group at 6,187 on tabEmail that nests two further groups. Trace: form → tabNewsManager →
    /// tabEmail → grpDFÜ → grpDFÜLogin → txtDFÜLogin puts the text boxes five levels down, one past
    /// the four loops in Load.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpDFÜ;
    internal virtual System.Windows.Forms.GroupBox grpDFÜ
    {
        get
        {
            return _grpDFÜ;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpDFÜ = value;
        }
    }

    /// <summary>
    /// Wide combo box (500 px) across the top of grpDFÜ. No items are added to it here.
    /// </summary>
    private System.Windows.Forms.ComboBox _cmbDFÜConn;
    internal virtual System.Windows.Forms.ComboBox cmbDFÜConn
    {
        get
        {
            return _cmbDFÜConn;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _cmbDFÜConn = value;
        }
    }

    private System.Windows.Forms.GroupBox _grpDFÜPass;
    internal virtual System.Windows.Forms.GroupBox grpDFÜPass
    {
        get
        {
            return _grpDFÜPass;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpDFÜPass = value;
        }
    }

    /// <summary>
    /// Text box inside grpDFÜPass; no PasswordChar is set on it here.
    /// </summary>
    private System.Windows.Forms.TextBox _txtDFÜPass;
    internal virtual System.Windows.Forms.TextBox txtDFÜPass
    {
        get
        {
            return _txtDFÜPass;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtDFÜPass = value;
        }
    }

    private System.Windows.Forms.GroupBox _grpDFÜLogin;
    internal virtual System.Windows.Forms.GroupBox grpDFÜLogin
    {
        get
        {
            return _grpDFÜLogin;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpDFÜLogin = value;
        }
    }

    /// <summary>
    /// Text box inside grpDFÜLogin, the left-hand subgroup of grpDFÜ.
    /// </summary>
    private System.Windows.Forms.TextBox _txtDFÜLogin;
    internal virtual System.Windows.Forms.TextBox txtDFÜLogin
    {
        get
        {
            return _txtDFÜLogin;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtDFÜLogin = value;
        }
    }

    /// <summary>
    /// Retry-count group at 536,10 on tabEmail. It has the same three-control layout as the other
    /// MaxTries groups.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpMaxTriesMail;
    internal virtual System.Windows.Forms.GroupBox grpMaxTriesMail
    {
        get
        {
            return _grpMaxTriesMail;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpMaxTriesMail = value;
        }
    }

    /// <summary>
    /// Lower arrow button (19x13 at 79,25) beside txtMaxTriesMail; no Click handler is attached to
    /// it.
    /// </summary>
    private System.Windows.Forms.Button _btnMailDown;
    internal virtual System.Windows.Forms.Button btnMailDown
    {
        get
        {
            return _btnMailDown;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnMailDown = value;
        }
    }

    /// <summary>
    /// Starts with the text "1", centred. Load also passes this "1" through GetString, because it
    /// sits three levels below the form.
    /// </summary>
    private System.Windows.Forms.TextBox _txtMaxTriesMail;
    internal virtual System.Windows.Forms.TextBox txtMaxTriesMail
    {
        get
        {
            return _txtMaxTriesMail;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtMaxTriesMail = value;
        }
    }

    /// <summary>
    /// Upper arrow button (19x13 at 79,12), placed directly above btnMailDown.
    /// </summary>
    private System.Windows.Forms.Button _btnMailUp;
    internal virtual System.Windows.Forms.Button btnMailUp
    {
        get
        {
            return _btnMailUp;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnMailUp = value;
        }
    }

    /// <summary>
    /// Group at 357,68 on tabEmail, the right end of the POP row.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpPOPPass;
    internal virtual System.Windows.Forms.GroupBox grpPOPPass
    {
        get
        {
            return _grpPOPPass;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpPOPPass = value;
        }
    }

    private System.Windows.Forms.TextBox _txtPOPPass;
    internal virtual System.Windows.Forms.TextBox txtPOPPass
    {
        get
        {
            return _txtPOPPass;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtPOPPass = value;
        }
    }

    /// <summary>
    /// Group at 180,68 on tabEmail, between the POP server and POP password groups.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpPOPUser;
    internal virtual System.Windows.Forms.GroupBox grpPOPUser
    {
        get
        {
            return _grpPOPUser;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpPOPUser = value;
        }
    }

    private System.Windows.Forms.TextBox _txtPOPUser;
    internal virtual System.Windows.Forms.TextBox txtPOPUser
    {
        get
        {
            return _txtPOPUser;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtPOPUser = value;
        }
    }

    /// <summary>
    /// Group at 180,126 on tabEmail, next to grpSender.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpSubject;
    internal virtual System.Windows.Forms.GroupBox grpSubject
    {
        get
        {
            return _grpSubject;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpSubject = value;
        }
    }

    private System.Windows.Forms.TextBox _txtSubject;
    internal virtual System.Windows.Forms.TextBox txtSubject
    {
        get
        {
            return _txtSubject;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtSubject = value;
        }
    }

    /// <summary>
    /// Group at 6,126 on tabEmail, under the POP server group.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpSender;
    internal virtual System.Windows.Forms.GroupBox grpSender
    {
        get
        {
            return _grpSender;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpSender = value;
        }
    }

    private System.Windows.Forms.TextBox _txtSender;
    internal virtual System.Windows.Forms.TextBox txtSender
    {
        get
        {
            return _txtSender;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtSender = value;
        }
    }

    /// <summary>
    /// Group at 10,68 on tabEmail, under grpSMTPServer.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpPOPServer;
    internal virtual System.Windows.Forms.GroupBox grpPOPServer
    {
        get
        {
            return _grpPOPServer;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpPOPServer = value;
        }
    }

    private System.Windows.Forms.TextBox _txtPOPServer;
    internal virtual System.Windows.Forms.TextBox txtPOPServer
    {
        get
        {
            return _txtPOPServer;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtPOPServer = value;
        }
    }

    /// <summary>
    /// Page holding grpMaxTriesFax, grpFax and btnSearchFax.
    /// </summary>
    private System.Windows.Forms.TabPage _tabFax;
    internal virtual System.Windows.Forms.TabPage tabFax
    {
        get
        {
            return _tabFax;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _tabFax = value;
        }
    }

    /// <summary>
    /// Page whose only child is grpMaxTriesNTMsg.
    /// </summary>
    private System.Windows.Forms.TabPage _tabNTMsg;
    internal virtual System.Windows.Forms.TabPage tabNTMsg
    {
        get
        {
            return _tabNTMsg;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _tabNTMsg = value;
        }
    }

    /// <summary>
    /// Last page, with the retry group, chkQuitt, cmbCOMPort and lblCOMPort. Its Text is "tabQuitt"
    /// and, like every other Text, goes to GetString on Load.
    /// </summary>
    private System.Windows.Forms.TabPage _tabQuitt;
    internal virtual System.Windows.Forms.TabPage tabQuitt
    {
        get
        {
            return _tabQuitt;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _tabQuitt = value;
        }
    }

    /// <summary>
    /// Retry group on tabD1 at 538,10, two pixels to the right of the other pages' retry groups,
    /// which sit at 536,10.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpMaxTriesD1;
    internal virtual System.Windows.Forms.GroupBox grpMaxTriesD1
    {
        get
        {
            return _grpMaxTriesD1;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpMaxTriesD1 = value;
        }
    }

    private System.Windows.Forms.Button _btnD1Down;
    internal virtual System.Windows.Forms.Button btnD1Down
    {
        get
        {
            return _btnD1Down;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnD1Down = value;
        }
    }

    /// <summary>
    /// Starts at "1", like each txtMaxTries box on the other pages.
    /// </summary>
    private System.Windows.Forms.TextBox _txtMaxTriesD1;
    internal virtual System.Windows.Forms.TextBox txtMaxTriesD1
    {
        get
        {
            return _txtMaxTriesD1;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtMaxTriesD1 = value;
        }
    }

    private System.Windows.Forms.Button _btnD1Up;
    internal virtual System.Windows.Forms.Button btnD1Up
    {
        get
        {
            return _btnD1Up;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnD1Up = value;
        }
    }

    /// <summary>
    /// Retry group on tabD2 at 536,10.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpMaxTriesD2;
    internal virtual System.Windows.Forms.GroupBox grpMaxTriesD2
    {
        get
        {
            return _grpMaxTriesD2;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpMaxTriesD2 = value;
        }
    }

    private System.Windows.Forms.Button _btnD2Down;
    internal virtual System.Windows.Forms.Button btnD2Down
    {
        get
        {
            return _btnD2Down;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnD2Down = value;
        }
    }

    private System.Windows.Forms.TextBox _txtMaxTriesD2;
    internal virtual System.Windows.Forms.TextBox txtMaxTriesD2
    {
        get
        {
            return _txtMaxTriesD2;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtMaxTriesD2 = value;
        }
    }

    private System.Windows.Forms.Button _btnD2Up;
    internal virtual System.Windows.Forms.Button btnD2Up
    {
        get
        {
            return _btnD2Up;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnD2Up = value;
        }
    }

    /// <summary>
    /// Retry group on tabEPlus at 536,10.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpMaxTriesEPlus;
    internal virtual System.Windows.Forms.GroupBox grpMaxTriesEPlus
    {
        get
        {
            return _grpMaxTriesEPlus;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpMaxTriesEPlus = value;
        }
    }

    private System.Windows.Forms.Button _btnEPlusDown;
    internal virtual System.Windows.Forms.Button btnEPlusDown
    {
        get
        {
            return _btnEPlusDown;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnEPlusDown = value;
        }
    }

    private System.Windows.Forms.TextBox _txtMaxTriesEPlus;
    internal virtual System.Windows.Forms.TextBox txtMaxTriesEPlus
    {
        get
        {
            return _txtMaxTriesEPlus;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtMaxTriesEPlus = value;
        }
    }

    private System.Windows.Forms.Button _btnEPlusUp;
    internal virtual System.Windows.Forms.Button btnEPlusUp
    {
        get
        {
            return _btnEPlusUp;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnEPlusUp = value;
        }
    }

    /// <summary>
    /// Retry group on tabFax at 536,10.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpMaxTriesFax;
    internal virtual System.Windows.Forms.GroupBox grpMaxTriesFax
    {
        get
        {
            return _grpMaxTriesFax;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpMaxTriesFax = value;
        }
    }

    private System.Windows.Forms.Button _btnFaxDown;
    internal virtual System.Windows.Forms.Button btnFaxDown
    {
        get
        {
            return _btnFaxDown;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnFaxDown = value;
        }
    }

    private System.Windows.Forms.TextBox _txtMaxTriesFax;
    internal virtual System.Windows.Forms.TextBox txtMaxTriesFax
    {
        get
        {
            return _txtMaxTriesFax;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtMaxTriesFax = value;
        }
    }

    private System.Windows.Forms.Button _btnFaxUp;
    internal virtual System.Windows.Forms.Button btnFaxUp
    {
        get
        {
            return _btnFaxUp;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnFaxUp = value;
        }
    }

    /// <summary>
    /// Retry group on tabNTMsg, the only control on that page.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpMaxTriesNTMsg;
    internal virtual System.Windows.Forms.GroupBox grpMaxTriesNTMsg
    {
        get
        {
            return _grpMaxTriesNTMsg;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpMaxTriesNTMsg = value;
        }
    }

    private System.Windows.Forms.Button _btnNTMsgDown;
    internal virtual System.Windows.Forms.Button btnNTMsgDown
    {
        get
        {
            return _btnNTMsgDown;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnNTMsgDown = value;
        }
    }

    private System.Windows.Forms.TextBox _txtMaxTriesNTMsg;
    internal virtual System.Windows.Forms.TextBox txtMaxTriesNTMsg
    {
        get
        {
            return _txtMaxTriesNTMsg;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtMaxTriesNTMsg = value;
        }
    }

    private System.Windows.Forms.Button _btnNTMsgUp;
    internal virtual System.Windows.Forms.Button btnNTMsgUp
    {
        get
        {
            return _btnNTMsgUp;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnNTMsgUp = value;
        }
    }

    /// <summary>
    /// Retry group on tabQuitt at 536,10.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpMaxTriesQuitt;
    internal virtual System.Windows.Forms.GroupBox grpMaxTriesQuitt
    {
        get
        {
            return _grpMaxTriesQuitt;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpMaxTriesQuitt = value;
        }
    }

    private System.Windows.Forms.Button _btnQuittDown;
    internal virtual System.Windows.Forms.Button btnQuittDown
    {
        get
        {
            return _btnQuittDown;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnQuittDown = value;
        }
    }

    private System.Windows.Forms.TextBox _txtMaxTriesQuitt;
    internal virtual System.Windows.Forms.TextBox txtMaxTriesQuitt
    {
        get
        {
            return _txtMaxTriesQuitt;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtMaxTriesQuitt = value;
        }
    }

    private System.Windows.Forms.Button _btnQuittUp;
    internal virtual System.Windows.Forms.Button btnQuittUp
    {
        get
        {
            return _btnQuittUp;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _btnQuittUp = value;
        }
    }

    /// <summary>
    /// Group at the top left of tabEmail holding txtSMTPServer.
    /// </summary>
    private System.Windows.Forms.GroupBox _grpSMTPServer;
    internal virtual System.Windows.Forms.GroupBox grpSMTPServer
    {
        get
        {
            return _grpSMTPServer;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _grpSMTPServer = value;
        }
    }

    private System.Windows.Forms.TextBox _txtSMTPServer;
    internal virtual System.Windows.Forms.TextBox txtSMTPServer
    {
        get
        {
            return _txtSMTPServer;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _txtSMTPServer = value;
        }
    }

    /// <summary>
    /// The "..." button at 390,16 in the log group. It starts disabled, is enabled together with
    /// txtLogDir by chkLog_CheckedChanged, and its setter attaches btnLog_Click.
    /// </summary>
    private System.Windows.Forms.Button _btnLog;
    internal virtual System.Windows.Forms.Button btnLog
    {
        get
        {
            return _btnLog;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Same detach-store-attach pattern as btnOK, so reassigning the button keeps one Click
            // subscription.
            System.EventHandler handler = btnLog_Click;
            if (_btnLog != null)
            {
                _btnLog.Click -= handler;
            }

            _btnLog = value;
            if (_btnLog != null)
            {
                _btnLog.Click += handler;
            }
        }
    }

    /// <summary>
    /// Folder picker shown by btnLog_Click. It is created in InitializeComponent but not added to
    /// any Controls collection.
    /// </summary>
    private System.Windows.Forms.FolderBrowserDialog _fbdLog;
    internal virtual System.Windows.Forms.FolderBrowserDialog fbdLog
    {
        get
        {
            return _fbdLog;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            _fbdLog = value;
        }
    }

    /// <summary>
    /// The form-level handlers are attached before InitializeComponent. Load only fires once the
    /// form is shown, which is after every control exists, so this order is safe for the Load
    /// handler.
    /// </summary>
    public frmOption_NewsManager() : base()
    {
        Load += frmOption_NewsManager_Load;
        // Every way the form closes (OK, Escape, title bar) goes through FormClosing, so form
        // state is saved on each of them.
        FormClosing += frmOption_NewsManager_FormClosing;
        HelpRequested += frmOption_NewsManager_HelpRequested;
        // Receives keys pressed in any child control because InitializeComponent sets KeyPreview
        // to true.
        KeyUp += frmOption_NewsManager_KeyUp;
        //This call is required by the Windows Form Designer.
        InitializeComponent();
    }

    //Form overrides dispose to clean up the component list.
    [DebuggerNonUserCode()]
    protected override void Dispose(bool disposing)
    {
        // The finally block makes sure base.Dispose runs even if disposing components throws.
        try
        {
            // components is disposed only on an explicit Dispose call, not during finalization,
            // and only when it was created.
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

    //Required by the Windows Form Designer
    //Do not modify it using the code editor.
    [DebuggerStepThrough()]
    private void InitializeComponent()
    {
        grpModem = new System.Windows.Forms.GroupBox();
        txtHangUp = new System.Windows.Forms.TextBox();
        lblAuflegen = new System.Windows.Forms.Label();
        txtNebenstelle = new System.Windows.Forms.TextBox();
        chkNebenstelle = new System.Windows.Forms.CheckBox();
        txtDialSeq = new System.Windows.Forms.TextBox();
        lblDialSeq = new System.Windows.Forms.Label();
        txtModem = new System.Windows.Forms.TextBox();
        lblModem = new System.Windows.Forms.Label();
        cmbSpeed = new System.Windows.Forms.ComboBox();
        cmbCOM = new System.Windows.Forms.ComboBox();
        btnOK = new System.Windows.Forms.Button();
        btnHelp = new System.Windows.Forms.Button();
        grpLog = new System.Windows.Forms.GroupBox();
        btnLog = new System.Windows.Forms.Button();
        txtLogDir = new System.Windows.Forms.TextBox();
        chkLog = new System.Windows.Forms.CheckBox();
        grpFax = new System.Windows.Forms.GroupBox();
        txtFax = new System.Windows.Forms.TextBox();
        chkQuitt = new System.Windows.Forms.CheckBox();
        lblCOMPort = new System.Windows.Forms.Label();
        cmbCOMPort = new System.Windows.Forms.ComboBox();
        btnSearchFax = new System.Windows.Forms.Button();
        tabNewsManager = new System.Windows.Forms.TabControl();
        tabD1 = new System.Windows.Forms.TabPage();
        grpMaxTriesD1 = new System.Windows.Forms.GroupBox();
        btnD1Down = new System.Windows.Forms.Button();
        txtMaxTriesD1 = new System.Windows.Forms.TextBox();
        btnD1Up = new System.Windows.Forms.Button();
        grpD1 = new System.Windows.Forms.GroupBox();
        txtD1 = new System.Windows.Forms.TextBox();
        tabD2 = new System.Windows.Forms.TabPage();
        grpMaxTriesD2 = new System.Windows.Forms.GroupBox();
        btnD2Down = new System.Windows.Forms.Button();
        txtMaxTriesD2 = new System.Windows.Forms.TextBox();
        btnD2Up = new System.Windows.Forms.Button();
        grpD2 = new System.Windows.Forms.GroupBox();
        txtD2 = new System.Windows.Forms.TextBox();
        tabEPlus = new System.Windows.Forms.TabPage();
        grpMaxTriesEPlus = new System.Windows.Forms.GroupBox();
        btnEPlusDown = new System.Windows.Forms.Button();
        txtMaxTriesEPlus = new System.Windows.Forms.TextBox();
        btnEPlusUp = new System.Windows.Forms.Button();
        grpEPlus = new System.Windows.Forms.GroupBox();
        txtEPlus = new System.Windows.Forms.TextBox();
        tabEmail = new System.Windows.Forms.TabPage();
        chkESMTP = new System.Windows.Forms.CheckBox();
        grpSMTPServer = new System.Windows.Forms.GroupBox();
        txtSMTPServer = new System.Windows.Forms.TextBox();
        grpDFÜ = new System.Windows.Forms.GroupBox();
        cmbDFÜConn = new System.Windows.Forms.ComboBox();
        grpDFÜPass = new System.Windows.Forms.GroupBox();
        txtDFÜPass = new System.Windows.Forms.TextBox();
        grpDFÜLogin = new System.Windows.Forms.GroupBox();
        txtDFÜLogin = new System.Windows.Forms.TextBox();
        grpMaxTriesMail = new System.Windows.Forms.GroupBox();
        btnMailDown = new System.Windows.Forms.Button();
        txtMaxTriesMail = new System.Windows.Forms.TextBox();
        btnMailUp = new System.Windows.Forms.Button();
        grpPOPPass = new System.Windows.Forms.GroupBox();
        txtPOPPass = new System.Windows.Forms.TextBox();
        grpPOPUser = new System.Windows.Forms.GroupBox();
        txtPOPUser = new System.Windows.Forms.TextBox();
        grpSubject = new System.Windows.Forms.GroupBox();
        txtSubject = new System.Windows.Forms.TextBox();
        grpSender = new System.Windows.Forms.GroupBox();
        txtSender = new System.Windows.Forms.TextBox();
        grpPOPServer = new System.Windows.Forms.GroupBox();
        txtPOPServer = new System.Windows.Forms.TextBox();
        tabFax = new System.Windows.Forms.TabPage();
        grpMaxTriesFax = new System.Windows.Forms.GroupBox();
        btnFaxDown = new System.Windows.Forms.Button();
        txtMaxTriesFax = new System.Windows.Forms.TextBox();
        btnFaxUp = new System.Windows.Forms.Button();
        tabNTMsg = new System.Windows.Forms.TabPage();
        grpMaxTriesNTMsg = new System.Windows.Forms.GroupBox();
        btnNTMsgDown = new System.Windows.Forms.Button();
        txtMaxTriesNTMsg = new System.Windows.Forms.TextBox();
        btnNTMsgUp = new System.Windows.Forms.Button();
        tabQuitt = new System.Windows.Forms.TabPage();
        grpMaxTriesQuitt = new System.Windows.Forms.GroupBox();
        btnQuittDown = new System.Windows.Forms.Button();
        txtMaxTriesQuitt = new System.Windows.Forms.TextBox();
        btnQuittUp = new System.Windows.Forms.Button();
        fbdLog = new System.Windows.Forms.FolderBrowserDialog();

        grpModem.SuspendLayout();
        grpLog.SuspendLayout();
        grpFax.SuspendLayout();
        tabNewsManager.SuspendLayout();
        tabD1.SuspendLayout();
        grpMaxTriesD1.SuspendLayout();
        grpD1.SuspendLayout();
        tabD2.SuspendLayout();
        grpMaxTriesD2.SuspendLayout();
        grpD2.SuspendLayout();
        tabEPlus.SuspendLayout();
        grpMaxTriesEPlus.SuspendLayout();
        grpEPlus.SuspendLayout();
        tabEmail.SuspendLayout();
        grpSMTPServer.SuspendLayout();
        grpDFÜ.SuspendLayout();
        grpDFÜPass.SuspendLayout();
        grpDFÜLogin.SuspendLayout();
        grpMaxTriesMail.SuspendLayout();
        grpPOPPass.SuspendLayout();
        grpPOPUser.SuspendLayout();
        grpSubject.SuspendLayout();
        grpSender.SuspendLayout();
        grpPOPServer.SuspendLayout();
        tabFax.SuspendLayout();
        grpMaxTriesFax.SuspendLayout();
        tabNTMsg.SuspendLayout();
        grpMaxTriesNTMsg.SuspendLayout();
        tabQuitt.SuspendLayout();
        grpMaxTriesQuitt.SuspendLayout();
        SuspendLayout();
        //
        //grpModem
        //
        grpModem.Controls.Add(txtHangUp);
        grpModem.Controls.Add(lblAuflegen);
        grpModem.Controls.Add(txtNebenstelle);
        grpModem.Controls.Add(chkNebenstelle);
        grpModem.Controls.Add(txtDialSeq);
        grpModem.Controls.Add(lblDialSeq);
        grpModem.Controls.Add(txtModem);
        grpModem.Controls.Add(lblModem);
        grpModem.Controls.Add(cmbSpeed);
        grpModem.Controls.Add(cmbCOM);
        grpModem.Location = new System.Drawing.Point(695, 34);
        grpModem.Name = "grpModem";
        grpModem.Size = new System.Drawing.Size(149, 303);
        grpModem.TabIndex = 8;
        grpModem.TabStop = false;
        grpModem.Text = "*frmOption_NewsManager_grpModem";
        //
        //txtHangUp
        //
        txtHangUp.Location = new System.Drawing.Point(6, 199);
        txtHangUp.Name = "txtHangUp";
        txtHangUp.Size = new System.Drawing.Size(137, 20);
        txtHangUp.TabIndex = 9;
        //
        //lblAuflegen
        //
        lblAuflegen.AutoSize = true;
        lblAuflegen.Location = new System.Drawing.Point(6, 183);
        lblAuflegen.Name = "lblAuflegen";
        lblAuflegen.Size = new System.Drawing.Size(187, 13);
        lblAuflegen.TabIndex = 8;
        lblAuflegen.Text = "*frmOption_NewsManager_lblHangUp";
        //
        //txtNebenstelle
        //
        txtNebenstelle.Location = new System.Drawing.Point(6, 264);
        txtNebenstelle.Name = "txtNebenstelle";
        txtNebenstelle.Size = new System.Drawing.Size(105, 20);
        txtNebenstelle.TabIndex = 7;
        //
        //chkNebenstelle
        //
        chkNebenstelle.AutoSize = true;
        chkNebenstelle.Location = new System.Drawing.Point(9, 241);
        chkNebenstelle.Name = "chkNebenstelle";
        chkNebenstelle.Size = new System.Drawing.Size(212, 17);
        chkNebenstelle.TabIndex = 6;
        chkNebenstelle.Text = "*frmOption_NewsManager_Nebenstelle";
        chkNebenstelle.UseVisualStyleBackColor = true;
        //
        //txtDialSeq
        //
        txtDialSeq.Location = new System.Drawing.Point(6, 147);
        txtDialSeq.Name = "txtDialSeq";
        txtDialSeq.Size = new System.Drawing.Size(137, 20);
        txtDialSeq.TabIndex = 5;
        //
        //lblDialSeq
        //
        lblDialSeq.AutoSize = true;
        lblDialSeq.Location = new System.Drawing.Point(6, 131);
        lblDialSeq.Name = "lblDialSeq";
        lblDialSeq.Size = new System.Drawing.Size(184, 13);
        lblDialSeq.TabIndex = 4;
        lblDialSeq.Text = "*frmOption_NewsManager_lblDialSeq";
        //
        //txtModem
        //
        txtModem.Location = new System.Drawing.Point(6, 99);
        txtModem.Name = "txtModem";
        txtModem.Size = new System.Drawing.Size(137, 20);
        txtModem.TabIndex = 3;
        //
        //lblModem
        //
        lblModem.AutoSize = true;
        lblModem.Location = new System.Drawing.Point(6, 83);
        lblModem.Name = "lblModem";
        lblModem.Size = new System.Drawing.Size(196, 13);
        lblModem.TabIndex = 2;
        lblModem.Text = "*frmOption_NewsManager_lblInitModem";
        //
        //cmbSpeed
        //
        cmbSpeed.FormattingEnabled = true;
        cmbSpeed.Location = new System.Drawing.Point(6, 49);
        cmbSpeed.Name = "cmbSpeed";
        cmbSpeed.Size = new System.Drawing.Size(137, 21);
        cmbSpeed.TabIndex = 1;
        //
        //cmbCOM
        //
        cmbCOM.FormattingEnabled = true;
        cmbCOM.Location = new System.Drawing.Point(6, 22);
        cmbCOM.Name = "cmbCOM";
        cmbCOM.Size = new System.Drawing.Size(137, 21);
        cmbCOM.TabIndex = 0;
        //
        //btnOK
        //
        btnOK.Location = new System.Drawing.Point(753, 373);
        btnOK.Name = "btnOK";
        btnOK.Size = new System.Drawing.Size(85, 20);
        btnOK.TabIndex = 9;
        btnOK.Text = "*btnOK";
        btnOK.UseVisualStyleBackColor = true;
        //
        //btnHelp
        //
        btnHelp.Location = new System.Drawing.Point(462, 375);
        btnHelp.Name = "btnHelp";
        btnHelp.Size = new System.Drawing.Size(85, 20);
        btnHelp.TabIndex = 10;
        btnHelp.Text = "*frmOption_NewsManager_btnHelp";
        btnHelp.UseVisualStyleBackColor = true;
        //
        //grpLog
        //
        grpLog.Controls.Add(btnLog);
        grpLog.Controls.Add(txtLogDir);
        grpLog.Controls.Add(chkLog);
        grpLog.Location = new System.Drawing.Point(16, 359);
        grpLog.Name = "grpLog";
        grpLog.Size = new System.Drawing.Size(440, 47);
        grpLog.TabIndex = 11;
        grpLog.TabStop = false;
        grpLog.Text = "*frmOption_NewsManager_grpLog";
        //
        //btnLog
        //
        btnLog.Enabled = false;
        btnLog.Location = new System.Drawing.Point(390, 16);
        btnLog.Name = "btnLog";
        btnLog.Size = new System.Drawing.Size(38, 20);
        btnLog.TabIndex = 19;
        btnLog.Text = "...";
        btnLog.UseVisualStyleBackColor = true;
        //
        //txtLogDir
        //
        txtLogDir.Enabled = false;
        txtLogDir.Location = new System.Drawing.Point(36, 17);
        txtLogDir.Name = "txtLogDir";
        txtLogDir.Size = new System.Drawing.Size(348, 20);
        txtLogDir.TabIndex = 1;
        //
        //chkLog
        //
        chkLog.AutoSize = true;
        chkLog.Location = new System.Drawing.Point(12, 20);
        chkLog.Name = "chkLog";
        chkLog.Size = new System.Drawing.Size(15, 14);
        chkLog.TabIndex = 0;
        chkLog.UseVisualStyleBackColor = true;
        //
        //grpFax
        //
        grpFax.Controls.Add(txtFax);
        grpFax.Location = new System.Drawing.Point(10, 10);
        grpFax.Name = "grpFax";
        grpFax.Size = new System.Drawing.Size(155, 45);
        grpFax.TabIndex = 13;
        grpFax.TabStop = false;
        grpFax.Text = "*frmOption_NewsManager_grpFax";
        //
        //txtFax
        //
        txtFax.Location = new System.Drawing.Point(6, 19);
        txtFax.Name = "txtFax";
        txtFax.Size = new System.Drawing.Size(144, 20);
        txtFax.TabIndex = 0;
        //
        //chkQuitt
        //
        chkQuitt.AutoSize = true;
        chkQuitt.Location = new System.Drawing.Point(10, 10);
        chkQuitt.Name = "chkQuitt";
        chkQuitt.Size = new System.Drawing.Size(196, 17);
        chkQuitt.TabIndex = 14;
        chkQuitt.Text = "*frmOption_NewsManager_chkQuitt";
        chkQuitt.UseVisualStyleBackColor = true;
        //
        //lblCOMPort
        //
        lblCOMPort.AutoSize = true;
        lblCOMPort.Location = new System.Drawing.Point(9, 42);
        lblCOMPort.Name = "lblCOMPort";
        lblCOMPort.Size = new System.Drawing.Size(190, 13);
        lblCOMPort.TabIndex = 15;
        lblCOMPort.Text = "*frmOption_NewsManager_lblCOMPort";
        //
        //cmbCOMPort
        //
        cmbCOMPort.FormattingEnabled = true;
        cmbCOMPort.Location = new System.Drawing.Point(113, 39);
        cmbCOMPort.Name = "cmbCOMPort";
        cmbCOMPort.Size = new System.Drawing.Size(69, 21);
        cmbCOMPort.TabIndex = 16;
        //
        //btnSearchFax
        //
        btnSearchFax.Location = new System.Drawing.Point(10, 65);
        btnSearchFax.Name = "btnSearchFax";
        btnSearchFax.Size = new System.Drawing.Size(155, 31);
        btnSearchFax.TabIndex = 17;
        btnSearchFax.Text = "*frmOption_NewsManager_btnSearchFax";
        btnSearchFax.UseVisualStyleBackColor = true;
        //
        //tabNewsManager
        //
        tabNewsManager.Controls.Add(tabD1);
        tabNewsManager.Controls.Add(tabD2);
        tabNewsManager.Controls.Add(tabEPlus);
        tabNewsManager.Controls.Add(tabEmail);
        tabNewsManager.Controls.Add(tabFax);
        tabNewsManager.Controls.Add(tabNTMsg);
        tabNewsManager.Controls.Add(tabQuitt);
        tabNewsManager.Location = new System.Drawing.Point(12, 12);
        tabNewsManager.Name = "tabNewsManager";
        tabNewsManager.SelectedIndex = 0;
        tabNewsManager.Size = new System.Drawing.Size(665, 325);
        tabNewsManager.TabIndex = 18;
        //
        //tabD1
        //
        tabD1.Controls.Add(grpMaxTriesD1);
        tabD1.Controls.Add(grpD1);
        tabD1.Location = new System.Drawing.Point(4, 22);
        tabD1.Name = "tabD1";
        tabD1.Padding = new System.Windows.Forms.Padding(3);
        tabD1.Size = new System.Drawing.Size(657, 299);
        tabD1.TabIndex = 0;
        tabD1.Text = "*frmOption_NewsManager_tabD1";
        tabD1.UseVisualStyleBackColor = true;
        //
        //grpMaxTriesD1
        //
        grpMaxTriesD1.Controls.Add(btnD1Down);
        grpMaxTriesD1.Controls.Add(txtMaxTriesD1);
        grpMaxTriesD1.Controls.Add(btnD1Up);
        grpMaxTriesD1.Location = new System.Drawing.Point(538, 10);
        grpMaxTriesD1.Name = "grpMaxTriesD1";
        grpMaxTriesD1.Size = new System.Drawing.Size(110, 45);
        grpMaxTriesD1.TabIndex = 14;
        grpMaxTriesD1.TabStop = false;
        grpMaxTriesD1.Text = "*frmOption_NewsManager_grpTryCount";
        //
        //btnD1Down
        //
        btnD1Down.Location = new System.Drawing.Point(79, 25);
        btnD1Down.Name = "btnD1Down";
        btnD1Down.Size = new System.Drawing.Size(19, 13);
        btnD1Down.TabIndex = 8;
        btnD1Down.UseVisualStyleBackColor = true;
        //
        //txtMaxTriesD1
        //
        txtMaxTriesD1.Location = new System.Drawing.Point(6, 19);
        txtMaxTriesD1.Name = "txtMaxTriesD1";
        txtMaxTriesD1.Size = new System.Drawing.Size(65, 20);
        txtMaxTriesD1.TabIndex = 7;
        txtMaxTriesD1.Text = "1";
        txtMaxTriesD1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        //
        //btnD1Up
        //
        btnD1Up.Location = new System.Drawing.Point(79, 12);
        btnD1Up.Name = "btnD1Up";
        btnD1Up.Size = new System.Drawing.Size(19, 13);
        btnD1Up.TabIndex = 7;
        btnD1Up.UseVisualStyleBackColor = true;
        //
        //grpD1
        //
        grpD1.Controls.Add(txtD1);
        grpD1.Location = new System.Drawing.Point(10, 10);
        grpD1.Name = "grpD1";
        grpD1.Size = new System.Drawing.Size(155, 45);
        grpD1.TabIndex = 13;
        grpD1.TabStop = false;
        grpD1.Text = "*frmOption_NewsManager_grpPhoneD1";
        //
        //txtD1
        //
        txtD1.Location = new System.Drawing.Point(6, 19);
        txtD1.Name = "txtD1";
        txtD1.Size = new System.Drawing.Size(144, 20);
        txtD1.TabIndex = 0;
        //
        //tabD2
        //
        tabD2.Controls.Add(grpMaxTriesD2);
        tabD2.Controls.Add(grpD2);
        tabD2.Location = new System.Drawing.Point(4, 22);
        tabD2.Name = "tabD2";
        tabD2.Padding = new System.Windows.Forms.Padding(3);
        tabD2.Size = new System.Drawing.Size(657, 299);
        tabD2.TabIndex = 1;
        tabD2.Text = "*frmOption_NewsManager_tabD2";
        tabD2.UseVisualStyleBackColor = true;
        //
        //grpMaxTriesD2
        //
        grpMaxTriesD2.Controls.Add(btnD2Down);
        grpMaxTriesD2.Controls.Add(txtMaxTriesD2);
        grpMaxTriesD2.Controls.Add(btnD2Up);
        grpMaxTriesD2.Location = new System.Drawing.Point(536, 10);
        grpMaxTriesD2.Name = "grpMaxTriesD2";
        grpMaxTriesD2.Size = new System.Drawing.Size(110, 45);
        grpMaxTriesD2.TabIndex = 15;
        grpMaxTriesD2.TabStop = false;
        grpMaxTriesD2.Text = "*frmOption_NewsManager_grpTryCount";
        //
        //btnD2Down
        //
        btnD2Down.Location = new System.Drawing.Point(79, 25);
        btnD2Down.Name = "btnD2Down";
        btnD2Down.Size = new System.Drawing.Size(19, 13);
        btnD2Down.TabIndex = 8;
        btnD2Down.UseVisualStyleBackColor = true;
        //
        //txtMaxTriesD2
        //
        txtMaxTriesD2.Location = new System.Drawing.Point(6, 19);
        txtMaxTriesD2.Name = "txtMaxTriesD2";
        txtMaxTriesD2.Size = new System.Drawing.Size(65, 20);
        txtMaxTriesD2.TabIndex = 7;
        txtMaxTriesD2.Text = "1";
        txtMaxTriesD2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        //
        //btnD2Up
        //
        btnD2Up.Location = new System.Drawing.Point(79, 12);
        btnD2Up.Name = "btnD2Up";
        btnD2Up.Size = new System.Drawing.Size(19, 13);
        btnD2Up.TabIndex = 7;
        btnD2Up.UseVisualStyleBackColor = true;
        //
        //grpD2
        //
        grpD2.Controls.Add(txtD2);
        grpD2.Location = new System.Drawing.Point(10, 10);
        grpD2.Name = "grpD2";
        grpD2.Size = new System.Drawing.Size(155, 45);
        grpD2.TabIndex = 14;
        grpD2.TabStop = false;
        grpD2.Text = "*frmOption_NewsManager_grpPhoneD2";
        //
        //txtD2
        //
        txtD2.Location = new System.Drawing.Point(6, 19);
        txtD2.Name = "txtD2";
        txtD2.Size = new System.Drawing.Size(144, 20);
        txtD2.TabIndex = 0;
        //
        //tabEPlus
        //
        tabEPlus.Controls.Add(grpMaxTriesEPlus);
        tabEPlus.Controls.Add(grpEPlus);
        tabEPlus.Location = new System.Drawing.Point(4, 22);
        tabEPlus.Name = "tabEPlus";
        tabEPlus.Padding = new System.Windows.Forms.Padding(3);
        tabEPlus.Size = new System.Drawing.Size(657, 299);
        tabEPlus.TabIndex = 2;
        tabEPlus.Text = "*frmOption_NewsManager_tabEPlus";
        tabEPlus.UseVisualStyleBackColor = true;
        //
        //grpMaxTriesEPlus
        //
        grpMaxTriesEPlus.Controls.Add(btnEPlusDown);
        grpMaxTriesEPlus.Controls.Add(txtMaxTriesEPlus);
        grpMaxTriesEPlus.Controls.Add(btnEPlusUp);
        grpMaxTriesEPlus.Location = new System.Drawing.Point(536, 10);
        grpMaxTriesEPlus.Name = "grpMaxTriesEPlus";
        grpMaxTriesEPlus.Size = new System.Drawing.Size(110, 45);
        grpMaxTriesEPlus.TabIndex = 15;
        grpMaxTriesEPlus.TabStop = false;
        grpMaxTriesEPlus.Text = "*frmOption_NewsManager_grpTryCount";
        //
        //btnEPlusDown
        //
        btnEPlusDown.Location = new System.Drawing.Point(79, 25);
        btnEPlusDown.Name = "btnEPlusDown";
        btnEPlusDown.Size = new System.Drawing.Size(19, 13);
        btnEPlusDown.TabIndex = 8;
        btnEPlusDown.UseVisualStyleBackColor = true;
        //
        //txtMaxTriesEPlus
        //
        txtMaxTriesEPlus.Location = new System.Drawing.Point(6, 19);
        txtMaxTriesEPlus.Name = "txtMaxTriesEPlus";
        txtMaxTriesEPlus.Size = new System.Drawing.Size(65, 20);
        txtMaxTriesEPlus.TabIndex = 7;
        txtMaxTriesEPlus.Text = "1";
        txtMaxTriesEPlus.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        //
        //btnEPlusUp
        //
        btnEPlusUp.Location = new System.Drawing.Point(79, 12);
        btnEPlusUp.Name = "btnEPlusUp";
        btnEPlusUp.Size = new System.Drawing.Size(19, 13);
        btnEPlusUp.TabIndex = 7;
        btnEPlusUp.UseVisualStyleBackColor = true;
        //
        //grpEPlus
        //
        grpEPlus.Controls.Add(txtEPlus);
        grpEPlus.Location = new System.Drawing.Point(10, 10);
        grpEPlus.Name = "grpEPlus";
        grpEPlus.Size = new System.Drawing.Size(155, 45);
        grpEPlus.TabIndex = 14;
        grpEPlus.TabStop = false;
        grpEPlus.Text = "*frmOption_NewsManager_grpPhoneEPlus";
        //
        //txtEPlus
        //
        txtEPlus.Location = new System.Drawing.Point(6, 19);
        txtEPlus.Name = "txtEPlus";
        txtEPlus.Size = new System.Drawing.Size(144, 20);
        txtEPlus.TabIndex = 0;
        //
        //tabEmail
        //
        tabEmail.Controls.Add(chkESMTP);
        tabEmail.Controls.Add(grpSMTPServer);
        tabEmail.Controls.Add(grpDFÜ);
        tabEmail.Controls.Add(grpMaxTriesMail);
        tabEmail.Controls.Add(grpPOPPass);
        tabEmail.Controls.Add(grpPOPUser);
        tabEmail.Controls.Add(grpSubject);
        tabEmail.Controls.Add(grpSender);
        tabEmail.Controls.Add(grpPOPServer);
        tabEmail.Location = new System.Drawing.Point(4, 22);
        tabEmail.Name = "tabEmail";
        tabEmail.Padding = new System.Windows.Forms.Padding(3);
        tabEmail.Size = new System.Drawing.Size(657, 299);
        tabEmail.TabIndex = 3;
        tabEmail.Text = "*frmOption_NewsManager_tabEMail";
        tabEmail.UseVisualStyleBackColor = true;
        //
        //chkESMTP
        //
        chkESMTP.AutoSize = true;
        chkESMTP.Location = new System.Drawing.Point(186, 27);
        chkESMTP.Name = "chkESMTP";
        chkESMTP.Size = new System.Drawing.Size(211, 17);
        chkESMTP.TabIndex = 17;
        chkESMTP.Text = "*frmOption_NewsManager_chkESMTP";
        chkESMTP.UseVisualStyleBackColor = true;
        //
        //grpSMTPServer
        //
        grpSMTPServer.Controls.Add(txtSMTPServer);
        grpSMTPServer.Location = new System.Drawing.Point(10, 10);
        grpSMTPServer.Name = "grpSMTPServer";
        grpSMTPServer.Size = new System.Drawing.Size(155, 45);
        grpSMTPServer.TabIndex = 8;
        grpSMTPServer.TabStop = false;
        grpSMTPServer.Text = "*frmOption_NewsManager_grpSMTP";
        //
        //txtSMTPServer
        //
        txtSMTPServer.Location = new System.Drawing.Point(6, 19);
        txtSMTPServer.Name = "txtSMTPServer";
        txtSMTPServer.Size = new System.Drawing.Size(144, 20);
        txtSMTPServer.TabIndex = 0;
        //
        //grpDFÜ
        //
        grpDFÜ.Controls.Add(cmbDFÜConn);
        grpDFÜ.Controls.Add(grpDFÜPass);
        grpDFÜ.Controls.Add(grpDFÜLogin);
        grpDFÜ.Location = new System.Drawing.Point(6, 187);
        grpDFÜ.Name = "grpDFÜ";
        grpDFÜ.Size = new System.Drawing.Size(512, 101);
        grpDFÜ.TabIndex = 16;
        grpDFÜ.TabStop = false;
        grpDFÜ.Text = "*frmOption_NewsManager_grpDFÜ";
        //
        //cmbDFÜConn
        //
        cmbDFÜConn.FormattingEnabled = true;
        cmbDFÜConn.Location = new System.Drawing.Point(6, 19);
        cmbDFÜConn.Name = "cmbDFÜConn";
        cmbDFÜConn.Size = new System.Drawing.Size(500, 21);
        cmbDFÜConn.TabIndex = 8;
        //
        //grpDFÜPass
        //
        grpDFÜPass.Controls.Add(txtDFÜPass);
        grpDFÜPass.Location = new System.Drawing.Point(259, 46);
        grpDFÜPass.Name = "grpDFÜPass";
        grpDFÜPass.Size = new System.Drawing.Size(247, 48);
        grpDFÜPass.TabIndex = 7;
        grpDFÜPass.TabStop = false;
        grpDFÜPass.Text = "*frmOption_NewsManager_grpDFÜPass";
        //
        //txtDFÜPass
        //
        txtDFÜPass.Location = new System.Drawing.Point(6, 19);
        txtDFÜPass.Name = "txtDFÜPass";
        txtDFÜPass.Size = new System.Drawing.Size(235, 20);
        txtDFÜPass.TabIndex = 8;
        //
        //grpDFÜLogin
        //
        grpDFÜLogin.Controls.Add(txtDFÜLogin);
        grpDFÜLogin.Location = new System.Drawing.Point(6, 46);
        grpDFÜLogin.Name = "grpDFÜLogin";
        grpDFÜLogin.Size = new System.Drawing.Size(245, 49);
        grpDFÜLogin.TabIndex = 7;
        grpDFÜLogin.TabStop = false;
        grpDFÜLogin.Text = "*frmOption_NewsManager_grpDFÜLogin";
        //
        //txtDFÜLogin
        //
        txtDFÜLogin.Location = new System.Drawing.Point(6, 19);
        txtDFÜLogin.Name = "txtDFÜLogin";
        txtDFÜLogin.Size = new System.Drawing.Size(233, 20);
        txtDFÜLogin.TabIndex = 7;
        //
        //grpMaxTriesMail
        //
        grpMaxTriesMail.Controls.Add(btnMailDown);
        grpMaxTriesMail.Controls.Add(txtMaxTriesMail);
        grpMaxTriesMail.Controls.Add(btnMailUp);
        grpMaxTriesMail.Location = new System.Drawing.Point(536, 10);
        grpMaxTriesMail.Name = "grpMaxTriesMail";
        grpMaxTriesMail.Size = new System.Drawing.Size(110, 45);
        grpMaxTriesMail.TabIndex = 10;
        grpMaxTriesMail.TabStop = false;
        grpMaxTriesMail.Text = "*frmOption_NewsManager_grpTryCount";
        //
        //btnMailDown
        //
        btnMailDown.Location = new System.Drawing.Point(79, 25);
        btnMailDown.Name = "btnMailDown";
        btnMailDown.Size = new System.Drawing.Size(19, 13);
        btnMailDown.TabIndex = 8;
        btnMailDown.UseVisualStyleBackColor = true;
        //
        //txtMaxTriesMail
        //
        txtMaxTriesMail.Location = new System.Drawing.Point(6, 19);
        txtMaxTriesMail.Name = "txtMaxTriesMail";
        txtMaxTriesMail.Size = new System.Drawing.Size(65, 20);
        txtMaxTriesMail.TabIndex = 7;
        txtMaxTriesMail.Text = "1";
        txtMaxTriesMail.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        //
        //btnMailUp
        //
        btnMailUp.Location = new System.Drawing.Point(79, 12);
        btnMailUp.Name = "btnMailUp";
        btnMailUp.Size = new System.Drawing.Size(19, 13);
        btnMailUp.TabIndex = 7;
        btnMailUp.UseVisualStyleBackColor = true;
        //
        //grpPOPPass
        //
        grpPOPPass.Controls.Add(txtPOPPass);
        grpPOPPass.Location = new System.Drawing.Point(357, 68);
        grpPOPPass.Name = "grpPOPPass";
        grpPOPPass.Size = new System.Drawing.Size(155, 45);
        grpPOPPass.TabIndex = 15;
        grpPOPPass.TabStop = false;
        grpPOPPass.Text = "*frmOption_NewsManager_grpPOPPass";
        //
        //txtPOPPass
        //
        txtPOPPass.Location = new System.Drawing.Point(6, 19);
        txtPOPPass.Name = "txtPOPPass";
        txtPOPPass.Size = new System.Drawing.Size(144, 20);
        txtPOPPass.TabIndex = 7;
        //
        //grpPOPUser
        //
        grpPOPUser.Controls.Add(txtPOPUser);
        grpPOPUser.Location = new System.Drawing.Point(180, 68);
        grpPOPUser.Name = "grpPOPUser";
        grpPOPUser.Size = new System.Drawing.Size(155, 45);
        grpPOPUser.TabIndex = 13;
        grpPOPUser.TabStop = false;
        grpPOPUser.Text = "*frmOption_NewsManager_grpPOPUser";
        //
        //txtPOPUser
        //
        txtPOPUser.Location = new System.Drawing.Point(5, 19);
        txtPOPUser.Name = "txtPOPUser";
        txtPOPUser.Size = new System.Drawing.Size(144, 20);
        txtPOPUser.TabIndex = 7;
        //
        //grpSubject
        //
        grpSubject.Controls.Add(txtSubject);
        grpSubject.Location = new System.Drawing.Point(180, 126);
        grpSubject.Name = "grpSubject";
        grpSubject.Size = new System.Drawing.Size(155, 45);
        grpSubject.TabIndex = 14;
        grpSubject.TabStop = false;
        grpSubject.Text = "*frmOption_NewsManager_grpSubject";
        //
        //txtSubject
        //
        txtSubject.Location = new System.Drawing.Point(5, 19);
        txtSubject.Name = "txtSubject";
        txtSubject.Size = new System.Drawing.Size(144, 20);
        txtSubject.TabIndex = 7;
        //
        //grpSender
        //
        grpSender.Controls.Add(txtSender);
        grpSender.Location = new System.Drawing.Point(6, 126);
        grpSender.Name = "grpSender";
        grpSender.Size = new System.Drawing.Size(155, 45);
        grpSender.TabIndex = 12;
        grpSender.TabStop = false;
        grpSender.Text = "*frmOption_NewsManager_grpSender";
        //
        //txtSender
        //
        txtSender.Location = new System.Drawing.Point(6, 19);
        txtSender.Name = "txtSender";
        txtSender.Size = new System.Drawing.Size(144, 20);
        txtSender.TabIndex = 7;
        //
        //grpPOPServer
        //
        grpPOPServer.Controls.Add(txtPOPServer);
        grpPOPServer.Location = new System.Drawing.Point(10, 68);
        grpPOPServer.Name = "grpPOPServer";
        grpPOPServer.Size = new System.Drawing.Size(155, 45);
        grpPOPServer.TabIndex = 11;
        grpPOPServer.TabStop = false;
        grpPOPServer.Text = "*frmOption_NewsManager_grpPOPServer";
        //
        //txtPOPServer
        //
        txtPOPServer.Location = new System.Drawing.Point(5, 19);
        txtPOPServer.Name = "txtPOPServer";
        txtPOPServer.Size = new System.Drawing.Size(144, 20);
        txtPOPServer.TabIndex = 7;
        //
        //tabFax
        //
        tabFax.Controls.Add(grpMaxTriesFax);
        tabFax.Controls.Add(grpFax);
        tabFax.Controls.Add(btnSearchFax);
        tabFax.Location = new System.Drawing.Point(4, 22);
        tabFax.Name = "tabFax";
        tabFax.Padding = new System.Windows.Forms.Padding(3);
        tabFax.Size = new System.Drawing.Size(657, 299);
        tabFax.TabIndex = 4;
        tabFax.Text = "*frmOption_NewsManager_tabFax";
        tabFax.UseVisualStyleBackColor = true;
        //
        //grpMaxTriesFax
        //
        grpMaxTriesFax.Controls.Add(btnFaxDown);
        grpMaxTriesFax.Controls.Add(txtMaxTriesFax);
        grpMaxTriesFax.Controls.Add(btnFaxUp);
        grpMaxTriesFax.Location = new System.Drawing.Point(536, 10);
        grpMaxTriesFax.Name = "grpMaxTriesFax";
        grpMaxTriesFax.Size = new System.Drawing.Size(110, 45);
        grpMaxTriesFax.TabIndex = 18;
        grpMaxTriesFax.TabStop = false;
        grpMaxTriesFax.Text = "*frmOption_NewsManager_grpTryCount";
        //
        //btnFaxDown
        //
        btnFaxDown.Location = new System.Drawing.Point(79, 25);
        btnFaxDown.Name = "btnFaxDown";
        btnFaxDown.Size = new System.Drawing.Size(19, 13);
        btnFaxDown.TabIndex = 8;
        btnFaxDown.UseVisualStyleBackColor = true;
        //
        //txtMaxTriesFax
        //
        txtMaxTriesFax.Location = new System.Drawing.Point(6, 19);
        txtMaxTriesFax.Name = "txtMaxTriesFax";
        txtMaxTriesFax.Size = new System.Drawing.Size(65, 20);
        txtMaxTriesFax.TabIndex = 7;
        txtMaxTriesFax.Text = "1";
        txtMaxTriesFax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        //
        //btnFaxUp
        //
        btnFaxUp.Location = new System.Drawing.Point(79, 12);
        btnFaxUp.Name = "btnFaxUp";
        btnFaxUp.Size = new System.Drawing.Size(19, 13);
        btnFaxUp.TabIndex = 7;
        btnFaxUp.UseVisualStyleBackColor = true;
        //
        //tabNTMsg
        //
        tabNTMsg.Controls.Add(grpMaxTriesNTMsg);
        tabNTMsg.Location = new System.Drawing.Point(4, 22);
        tabNTMsg.Name = "tabNTMsg";
        tabNTMsg.Padding = new System.Windows.Forms.Padding(3);
        tabNTMsg.Size = new System.Drawing.Size(657, 299);
        tabNTMsg.TabIndex = 5;
        tabNTMsg.Text = "*frmOption_NewsManager_tabNTMsg";
        tabNTMsg.UseVisualStyleBackColor = true;
        //
        //grpMaxTriesNTMsg
        //
        grpMaxTriesNTMsg.Controls.Add(btnNTMsgDown);
        grpMaxTriesNTMsg.Controls.Add(txtMaxTriesNTMsg);
        grpMaxTriesNTMsg.Controls.Add(btnNTMsgUp);
        grpMaxTriesNTMsg.Location = new System.Drawing.Point(536, 10);
        grpMaxTriesNTMsg.Name = "grpMaxTriesNTMsg";
        grpMaxTriesNTMsg.Size = new System.Drawing.Size(110, 45);
        grpMaxTriesNTMsg.TabIndex = 11;
        grpMaxTriesNTMsg.TabStop = false;
        grpMaxTriesNTMsg.Text = "*frmOption_NewsManager_grpTryCount";
        //
        //btnNTMsgDown
        //
        btnNTMsgDown.Location = new System.Drawing.Point(79, 25);
        btnNTMsgDown.Name = "btnNTMsgDown";
        btnNTMsgDown.Size = new System.Drawing.Size(19, 13);
        btnNTMsgDown.TabIndex = 8;
        btnNTMsgDown.UseVisualStyleBackColor = true;
        //
        //txtMaxTriesNTMsg
        //
        txtMaxTriesNTMsg.Location = new System.Drawing.Point(6, 19);
        txtMaxTriesNTMsg.Name = "txtMaxTriesNTMsg";
        txtMaxTriesNTMsg.Size = new System.Drawing.Size(65, 20);
        txtMaxTriesNTMsg.TabIndex = 7;
        txtMaxTriesNTMsg.Text = "1";
        txtMaxTriesNTMsg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        //
        //btnNTMsgUp
        //
        btnNTMsgUp.Location = new System.Drawing.Point(79, 12);
        btnNTMsgUp.Name = "btnNTMsgUp";
        btnNTMsgUp.Size = new System.Drawing.Size(19, 13);
        btnNTMsgUp.TabIndex = 7;
        btnNTMsgUp.UseVisualStyleBackColor = true;
        //
        //tabQuitt
        //
        tabQuitt.Controls.Add(grpMaxTriesQuitt);
        tabQuitt.Controls.Add(chkQuitt);
        tabQuitt.Controls.Add(cmbCOMPort);
        tabQuitt.Controls.Add(lblCOMPort);
        tabQuitt.Location = new System.Drawing.Point(4, 22);
        tabQuitt.Name = "tabQuitt";
        tabQuitt.Padding = new System.Windows.Forms.Padding(3);
        tabQuitt.Size = new System.Drawing.Size(657, 299);
        tabQuitt.TabIndex = 6;
        tabQuitt.Text = "tabQuitt";
        tabQuitt.UseVisualStyleBackColor = true;
        //
        //grpMaxTriesQuitt
        //
        grpMaxTriesQuitt.Controls.Add(btnQuittDown);
        grpMaxTriesQuitt.Controls.Add(txtMaxTriesQuitt);
        grpMaxTriesQuitt.Controls.Add(btnQuittUp);
        grpMaxTriesQuitt.Location = new System.Drawing.Point(536, 10);
        grpMaxTriesQuitt.Name = "grpMaxTriesQuitt";
        grpMaxTriesQuitt.Size = new System.Drawing.Size(110, 45);
        grpMaxTriesQuitt.TabIndex = 17;
        grpMaxTriesQuitt.TabStop = false;
        grpMaxTriesQuitt.Text = "*frmOption_NewsManager_grpTryCount";
        //
        //btnQuittDown
        //
        btnQuittDown.Location = new System.Drawing.Point(79, 25);
        btnQuittDown.Name = "btnQuittDown";
        btnQuittDown.Size = new System.Drawing.Size(19, 13);
        btnQuittDown.TabIndex = 8;
        btnQuittDown.UseVisualStyleBackColor = true;
        //
        //txtMaxTriesQuitt
        //
        txtMaxTriesQuitt.Location = new System.Drawing.Point(6, 19);
        txtMaxTriesQuitt.Name = "txtMaxTriesQuitt";
        txtMaxTriesQuitt.Size = new System.Drawing.Size(65, 20);
        txtMaxTriesQuitt.TabIndex = 7;
        txtMaxTriesQuitt.Text = "1";
        txtMaxTriesQuitt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        //
        //btnQuittUp
        //
        btnQuittUp.Location = new System.Drawing.Point(79, 12);
        btnQuittUp.Name = "btnQuittUp";
        btnQuittUp.Size = new System.Drawing.Size(19, 13);
        btnQuittUp.TabIndex = 7;
        btnQuittUp.UseVisualStyleBackColor = true;
        //
        //frmOption_NewsManager
        //
        AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        ClientSize = new System.Drawing.Size(855, 418);
        Controls.Add(tabNewsManager);
        Controls.Add(grpLog);
        Controls.Add(btnHelp);
        Controls.Add(btnOK);
        Controls.Add(grpModem);
        KeyPreview = true;
        Name = "frmOption_NewsManager";
        Text = "*frmOption_NewsManager";
        grpModem.ResumeLayout(false);
        grpModem.PerformLayout();
        grpLog.ResumeLayout(false);
        grpLog.PerformLayout();
        grpFax.ResumeLayout(false);
        grpFax.PerformLayout();
        tabNewsManager.ResumeLayout(false);
        tabD1.ResumeLayout(false);
        grpMaxTriesD1.ResumeLayout(false);
        grpMaxTriesD1.PerformLayout();
        grpD1.ResumeLayout(false);
        grpD1.PerformLayout();
        tabD2.ResumeLayout(false);
        grpMaxTriesD2.ResumeLayout(false);
        grpMaxTriesD2.PerformLayout();
        grpD2.ResumeLayout(false);
        grpD2.PerformLayout();
        tabEPlus.ResumeLayout(false);
        grpMaxTriesEPlus.ResumeLayout(false);
        grpMaxTriesEPlus.PerformLayout();
        grpEPlus.ResumeLayout(false);
        grpEPlus.PerformLayout();
        tabEmail.ResumeLayout(false);
        tabEmail.PerformLayout();
        grpSMTPServer.ResumeLayout(false);
        grpSMTPServer.PerformLayout();
        grpDFÜ.ResumeLayout(false);
        grpDFÜPass.ResumeLayout(false);
        grpDFÜPass.PerformLayout();
        grpDFÜLogin.ResumeLayout(false);
        grpDFÜLogin.PerformLayout();
        grpMaxTriesMail.ResumeLayout(false);
        grpMaxTriesMail.PerformLayout();
        grpPOPPass.ResumeLayout(false);
        grpPOPPass.PerformLayout();
        grpPOPUser.ResumeLayout(false);
        grpPOPUser.PerformLayout();
        grpSubject.ResumeLayout(false);
        grpSubject.PerformLayout();
        grpSender.ResumeLayout(false);
        grpSender.PerformLayout();
        grpPOPServer.ResumeLayout(false);
        grpPOPServer.PerformLayout();
        tabFax.ResumeLayout(false);
        grpMaxTriesFax.ResumeLayout(false);
        grpMaxTriesFax.PerformLayout();
        tabNTMsg.ResumeLayout(false);
        grpMaxTriesNTMsg.ResumeLayout(false);
        grpMaxTriesNTMsg.PerformLayout();
        tabQuitt.ResumeLayout(false);
        tabQuitt.PerformLayout();
        grpMaxTriesQuitt.ResumeLayout(false);
        grpMaxTriesQuitt.PerformLayout();
        ResumeLayout(false);
    }

    /// <summary>
    /// Saves the form's state through GlobalFile on every close. Nothing here sets e.Cancel, so
    /// closing is never stopped.
    /// </summary>
    private void frmOption_NewsManager_FormClosing(
        object sender,
        System.Windows.Forms.FormClosingEventArgs e
    )
    {
        // Passes the form itself and the same second argument that LoadFormState receives in the
        // Load handler.
        GlobalFile.SaveFormState(this, "");
    }

    /// <summary>
    /// Runs when the user presses F1 on the form or any focused control. It calls the shared help
    /// routine with this form and the fixed number 7450.
    /// </summary>
    private void frmOption_NewsManager_HelpRequested(
        object sender,
        System.Windows.Forms.HelpEventArgs hlpevent
    )
    {
        GlobalFile.CallHelp(this, 7450);
    }

    /// <summary>
    /// Closes the form when Escape is released; all other keys pass through with no effect.
    /// </summary>
    private void frmOption_NewsManager_KeyUp(
        object sender,
        System.Windows.Forms.KeyEventArgs e
    )
    {
        // KeyPreview makes this check work no matter which control has focus, such as a text box
        // on any tab page.
        if (e.KeyCode == System.Windows.Forms.Keys.Escape)
        {
            // Close raises FormClosing, so pressing Escape saves form state the same way OK does.
            Close();
            return;
        }
    }

    /// <summary>
    /// Replaces each Text with the result of GetString, using the current Text (for example
    /// "*btnOK") as the lookup key, and then loads the stored form state.
    /// </summary>
    private void frmOption_NewsManager_Load(object sender, System.EventArgs e)
    {
        // The form caption is translated on its own, before the loops, because Controls only
        // enumerates the children.
        Text = GlobalFile.Language.GetString(Text);

        // Level 0 is the direct children of the form: tabNewsManager, grpLog, btnHelp, btnOK and
        // grpModem.
        foreach (System.Windows.Forms.Control con0 in Controls)
        {
            con0.Text = GlobalFile.Language.GetString(con0.Text);
            // Level 1 reaches the tab pages and the contents of grpLog and grpModem, such as
            // chkLog and lblModem.
            foreach (System.Windows.Forms.Control con1 in con0.Controls)
            {
                con1.Text = GlobalFile.Language.GetString(con1.Text);
                // Level 2 reaches the groups and checkboxes placed on each tab page, such as grpD1
                // or chkQuitt.
                foreach (System.Windows.Forms.Control con2 in con1.Controls)
                {
                    con2.Text = GlobalFile.Language.GetString(con2.Text);
                    // Level 3 is the deepest level translated, for example txtD1 inside grpD1.
                    // Controls in the subgroups of grpDFÜ, such as txtDFÜPass, are not visited.
                    foreach (System.Windows.Forms.Control con3 in con2.Controls)
                    {
                        con3.Text = GlobalFile.Language.GetString(con3.Text);
                    }
                }
            }
        }

        // Runs after the translation pass, so anything it sets on the form is not passed through
        // GetString afterwards.
        GlobalFile.LoadFormState(this, "");
    }

    /// <summary>
    /// Flips the Enabled state of txtLogDir and btnLog on each change, without reading
    /// chkLog.Checked. Both start disabled while the box starts unchecked, so after one check both
    /// are enabled and after unchecking both are disabled again. They stay in step with the box
    /// only while nothing else changes their Enabled state.
    /// </summary>
    private void chkLog_CheckedChanged(object sender, System.EventArgs e)
    {
        // Toggles txtLogDir on its own current state; the same toggle follows for btnLog.
        if (!txtLogDir.Enabled)
        {
            txtLogDir.Enabled = true;
        }
        else
        {
            txtLogDir.Enabled = false;
        }

        if (!btnLog.Enabled)
        {
            btnLog.Enabled = true;
        }
        else
        {
            btnLog.Enabled = false;
        }
    }

    /// <summary>
    /// Only closes the form; this handler does not set DialogResult, and saving form state is left
    /// to FormClosing.
    /// </summary>
    private void btnOK_Click(object sender, System.EventArgs e)
    {
        Close();
    }

    /// <summary>
    /// Lets the user choose the log folder. Only a confirmed choice changes txtLogDir.
    /// </summary>
    private void btnLog_Click(object sender, System.EventArgs e)
    {
        // ShowDialog blocks until the picker closes; Cancel or closing the picker leaves the
        // current path untouched.
        if (fbdLog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
        {
            // Overwrites any text typed into txtLogDir with the selected path.
            txtLogDir.Text = fbdLog.SelectedPath;
        }
    }
}

}
