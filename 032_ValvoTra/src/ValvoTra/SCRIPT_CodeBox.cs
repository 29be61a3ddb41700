/*
 * Builds a code-editor user control: a RichTextBox inside a frame panel, with a line-number panel
 * and splitter docked to its left, a sorted ListBox and a virtual-mode two-column ListView as
 * popup lists, and printing objects. The constructor creates the print objects and timer, runs
 * InitializeComponent, calls InitKeyWords, then passes the DEBUG, CALROZO, VDF and FC keyword
 * arrays to a clsColorRichTextBox color schema wrapped around the editor and calls PrepareSchema.
 * Each control property's setter detaches its handlers from the old control and attaches them to
 * the new one, so assigning a control is what wires its events. When line numbers are shown,
 * scroll, selection and resize events repaint the number panel between LockUpdate calls.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Drawing.Printing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.ColorRichTextBox;

namespace ValvoTra
{
    public partial class SCRIPT_CodeBox : UserControl
    {
        /// <summary>
        /// The ANSI SendMessageA entry point, declared with IntPtr wParam and lParam so pointers
        /// and handles pass at the platform's pointer width.
        /// </summary>
        [DllImport("user32", EntryPoint = "SendMessageA", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true, CallingConvention = CallingConvention.StdCall)]
        private static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, IntPtr lp);

        #region "LANNETEC Syntax"

        // LanneTec Keywords + Description

        public string[] CALROZO_KeyWords = new string[274];
        /// <summary>
        /// The CALROZO arrays run in parallel: index i in keyword, parameter, description and help
        /// topic describes one entry. All four hold 274 slots and must stay the same length.
        /// </summary>
        public string[] CALROZO_Parameter = new string[274];
        public string[] CALROZO_Description = new string[274];
        /// <summary>
        /// Slots that are never assigned stay null in the string arrays and 0 here, so any code
        /// that reads an entry must allow for both.
        /// </summary>
        public int[] CALROZO_HelpTopic = new int[274];

        /// <summary>
        /// Same parallel layout as the CALROZO arrays, with 87 entries each.
        /// </summary>
        public string[] VDF_KeyWords = new string[87];
        public string[] VDF_Parameter = new string[87];
        public string[] VDF_Description = new string[87];
        public int[] VDF_HelpTopic = new int[87];

        /// <summary>
        /// Only three entries, yet the constructor hands this array to the color schema as
        /// DEBUGKeywords, alongside the CALROZO and VDF sets.
        /// </summary>
        private string[] DEBUG_KeyWords = new string[3];
        private int[] DEBUG_HelpTopic = new int[3];


        #endregion

        #region "VISUAL BASIC - Syntax"
        /// <summary>
        /// Of the four VB arrays, the constructor passes only this one to the color schema, as
        /// FCKeywords; the math, plain and error arrays are not given to the schema there.
        /// </summary>
        private string[] VB_FC_KeyWords = new string[108];
        private string[] VB_Math_KeyWords = new string[17];
        private string[] VB_KeyWords = new string[31];
        private string[] VB_Error_Keywords = new string[4];
        #endregion

        #region "TEXTEDITOR - Members of the class

        private int m_SetTabWithInChar = 1;

        // Befehle, Function, Parameter Autoindex
        private string LetzerBefehl = "";

        private int m_Intellisensemode = 0;
        private bool Auto_Flag = false;
        /// <summary>
        /// Holds DateTime ticks, in units of 100 nanoseconds, captured when the instance is
        /// created.
        /// </summary>
        private long OldTime = DateTime.Now.Ticks;
        private bool ÜberF11_Flag = false;

        // Sidebar, 

        private int m_ListBox2MaxBreite = 20;
        private bool m_Sidebar_ShowLineNumbers = false;
        private Color m_Sidebar_BackGroundColor = Color.Gray;
        private Color m_Sidebar_ForeColor = Color.White;
        /// <summary>
        /// The brush holds its own color, set to white here to match m_Sidebar_ForeColor; assigning
        /// the color field alone does not change what this brush paints.
        /// </summary>
        private SolidBrush m_Sidebar_Brush = new SolidBrush(Color.White);
        private Font m_Sidebar_Font = new Font("Verdana", 7);

        // TextEditor
        private Color m_TextEditor_NormalTextColor = Color.Black;
        private Color m_TextEditor_KeywordTextColor = Color.Blue;
        private Color m_TextEditor_CommentTextColor = Color.Green;
        private Font m_TextEditor_Font = new Font("Verdana", 8);
        private string m_TextEditor_KeywordList = "";
        private string m_TextEditor_LANNETECKeywordList = "";
        private string m_TextEditor_KeywordDelimiter = "";
        private string m_TextEditor_CommentCharacter = "";


        private bool m_TextEditor_ColorCode = true;
        #endregion

        /// <summary>
        /// Uses DateAndTime.Now from the Visual Basic runtime, which gives local time, captured at
        /// construction.
        /// </summary>
        private System.DateTime _Lastdate = DateAndTime.Now;
        private int RTF_FirstVisibleLine;
        private string RegexKeywordList;
        private string Listbox1_Keystring;
        private string Listbox2_Keystring;
        private int CurrentPosition;
        private int StartPosition;
        private bool PasteFlag;
        private bool UndoFlag;
        private string UndoHistory;
        private int UndoHistoryPosition;
        /// <summary>
        /// Public and null until the constructor has run InitializeComponent and InitKeyWords,
        /// because the wrapper is built around RTF, which only exists after InitializeComponent.
        /// </summary>
        public ValvoTra.ColorRichTextBox.clsColorRichTextBox m_ColorRTB;

        #region "TextEditor - ColorCode"
        private bool m_Changed = false;
        #endregion

        #region "TextEditor - Private Variables"

        private ListBox _ListBox1;

        /// <summary>
        /// Setter in the event-wiring pattern used by every control property here: the delegates
        /// are built anew on each call, and removal still works because delegates compare equal
        /// when they share the same target and method. Synchronized makes the setter lock on this
        /// instance while it swaps controls.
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
                KeyPressEventHandler keyPressHandler = ListBox1_KeyPress;
                EventHandler doubleClickHandler = ListBox1_DoubleClick;

                if (_ListBox1 != null)
                {
                    _ListBox1.KeyPress -= keyPressHandler;
                    _ListBox1.DoubleClick -= doubleClickHandler;
                }

                _ListBox1 = value;

                if (_ListBox1 != null)
                {
                    _ListBox1.KeyPress += keyPressHandler;
                    _ListBox1.DoubleClick += doubleClickHandler;
                }
            }
        }

        private ListView _ListBox2;

        /// <summary>
        /// ListBox2 is a ListView in VirtualMode, so it holds no items of its own; it shows rows
        /// only through RetrieveVirtualItem, and SearchForVirtualItem answers its searches, which
        /// is why both handlers are wired here.
        /// </summary>
        internal virtual ListView ListBox2
        {
            get
            {
                return _ListBox2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                SearchForVirtualItemEventHandler searchForVirtualItemHandler = ListBox2_SearchForVirtualItem;
                RetrieveVirtualItemEventHandler retrieveVirtualItemHandler = ListBox2_RetrieveVirtualItem;
                EventHandler lostFocusHandler = ListBox2_LostFocus;
                EventHandler gotFocusHandler = ListBox2_GotFocus;
                KeyPressEventHandler keyPressHandler = ListBox2_KeyPress;

                // Remove old Event handler

                if (_ListBox2 != null)
                {
                    _ListBox2.SearchForVirtualItem -= searchForVirtualItemHandler;
                    _ListBox2.RetrieveVirtualItem -= retrieveVirtualItemHandler;
                    _ListBox2.LostFocus -= lostFocusHandler;
                    _ListBox2.GotFocus -= gotFocusHandler;
                    _ListBox2.KeyPress -= keyPressHandler;
                }

                // Apply new _ListBox2 variable

                _ListBox2 = value;

                // Add new Event handler

                if (_ListBox2 != null)
                {
                    _ListBox2.SearchForVirtualItem += searchForVirtualItemHandler;
                    _ListBox2.RetrieveVirtualItem += retrieveVirtualItemHandler;
                    _ListBox2.LostFocus += lostFocusHandler;
                    _ListBox2.GotFocus += gotFocusHandler;
                    _ListBox2.KeyPress += keyPressHandler;
                }
            }
        }

        /// <summary>
        /// Created in the constructor rather than in InitializeComponent: it takes ListBox2's font,
        /// shows red text, and sits hidden inside Panel_Frame.
        /// </summary>
        private TextBox ListboxLabel;

        #endregion
        #region "TextEditor - Default Constructor"
        public SCRIPT_CodeBox()
        {
            // The print document and timer are assigned through their properties before
            // InitializeComponent, so PrintPage, BeginPrint and Tick are already wired when the
            // designer code runs.
            PrintDocument1 = new PrintDocument();
            Timer1 = new Timer();

            pd = new PrintDialog();
            Prev = new PrintPreviewDialog();

            // Code in InitializeComponent() ausführen

            InitializeComponent();

            //ok, add OWNERDRAW support.
            this.SetStyle(ControlStyles.UserPaint, true);
            // UserPaint together with AllPaintingInWmPaint and DoubleBuffer draws the control
            // off-screen in one paint pass to reduce flicker; ResizeRedraw repaints the whole
            // control whenever its size changes.
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.DoubleBuffer, true);
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            // Alle Scripting Keywords instanziieren

            InitKeyWords();

            // This order is required: InitializeComponent has created RTF and InitKeyWords has run
            // before the wrapper and its schema receive the keyword arrays.
            m_ColorRTB = new ColorRichTextBox.clsColorRichTextBox(RTF);

            m_ColorRTB.ColorSchema.DEBUGKeywords = DEBUG_KeyWords;
            m_ColorRTB.ColorSchema.CALROZOKeywords = CALROZO_KeyWords;
            m_ColorRTB.ColorSchema.VDFKeywords = VDF_KeyWords;
            m_ColorRTB.ColorSchema.FCKeywords = VB_FC_KeyWords;
            // PrepareSchema runs only after all four keyword sets are assigned, so any later
            // change to those sets needs the schema prepared again.
            m_ColorRTB.ColorSchema.PrepareSchema();
           

            // Formatierung der Zeilennummernleiste:

            this.Panel_LineNumbers.Font = new Font(this.RTF.Font.Name, this.RTF.Font.Size, FontStyle.Bold | FontStyle.Italic);

            // Listbox für TAB Listbox 2 erzeugen

            ListboxLabel = new TextBox();
            // ListBox2 already exists here because InitializeComponent created it, so its font can
            // be copied.
            ListboxLabel.Font = ListBox2.Font;
            ListboxLabel.ForeColor = Color.Red;
            Panel_Frame.Controls.Add(ListboxLabel);
            ListboxLabel.Visible = false;

            // sonst läßt das Multiline Property sich nicht setzen....

            RTF.Multiline = true;

            // Timer Thread

            Timer1.Enabled = false;
            // 100 milliseconds between ticks, but the timer is disabled here, so Timer1_Tick does
            // not run until Enabled is set to true.
            Timer1.Interval = 100;

            // Goes through the Sidebar_ShowLineNumbers property, not the field, so that property's
            // setter runs once at startup.
            Sidebar_ShowLineNumbers = false;
        }
        #endregion

        #region "Computer generated code"
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// base.Dispose also disposes the child controls in Controls; components is disposed only
        /// when it is not null.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Routes the frame panel's mouse up, down, move, enter and leave events to the Panel_Frame
        /// handlers through the same detach-then-attach pattern.
        /// </summary>
        internal virtual Panel Panel_Frame
        {
            get
            {
                return _Panel_Frame;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler mouseUpHandler = Panel_Frame_MouseUp;
                MouseEventHandler mouseDownHandler = Panel_Frame_MouseDown;
                MouseEventHandler mouseMoveHandler = Panel_Frame_MouseMove;
                EventHandler mouseLeaveHandler = Panel_Frame_MouseLeave;
                EventHandler mouseEnterHandler = Panel_Frame_MouseEnter;

                if (_Panel_Frame != null)
                {
                    _Panel_Frame.MouseUp -= mouseUpHandler;
                    _Panel_Frame.MouseDown -= mouseDownHandler;
                    _Panel_Frame.MouseMove -= mouseMoveHandler;
                    _Panel_Frame.MouseLeave -= mouseLeaveHandler;
                    _Panel_Frame.MouseEnter -= mouseEnterHandler;
                }

                _Panel_Frame = value;

                if (_Panel_Frame != null)
                {
                    _Panel_Frame.MouseUp += mouseUpHandler;
                    _Panel_Frame.MouseDown += mouseDownHandler;
                    _Panel_Frame.MouseMove += mouseMoveHandler;
                    _Panel_Frame.MouseLeave += mouseLeaveHandler;
                    _Panel_Frame.MouseEnter += mouseEnterHandler;
                }
            }
        }
        private Panel _Panel_Frame;

        internal virtual Splitter Splitter
        {
            get
            {
                return _Splitter;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler handler = Splitter_MouseMove;

                if (_Splitter != null)
                {
                    _Splitter.MouseMove -= handler;
                }

                _Splitter = value;

                if (_Splitter != null)
                {
                    _Splitter.MouseMove += handler;
                }
            }
        }
        private Splitter _Splitter;


        /// <summary>
        /// Its Paint handler draws the line numbers; the scroll, selection and resize handlers
        /// invalidate this panel to make it repaint.
        /// </summary>
        internal virtual Panel Panel_LineNumbers
        {
            get
            {
                return _Panel_LineNumbers;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                PaintEventHandler handler = Panel_LineNumbers_Paint;

                if (_Panel_LineNumbers != null)
                {
                    _Panel_LineNumbers.Paint -= handler;
                }

                _Panel_LineNumbers = value;

                if (_Panel_LineNumbers != null)
                {
                    _Panel_LineNumbers.Paint += handler;
                }
            }
        }
        private Panel _Panel_LineNumbers;

        /// <summary>
        /// Wires twelve editor events, so replacing RTF moves all keyboard, mouse, text, scroll and
        /// resize handling to the new box at once.
        /// </summary>
        internal virtual RichTextBox RTF
        {
            get
            {
                return _RTF;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler mouseUpHandler = RTF_MouseUp;
                MouseEventHandler mouseDownHandler = RTF_MouseDown;
                MouseEventHandler mouseMoveHandler = RTF_MouseMove;
                EventHandler mouseLeaveHandler = RTF_MouseLeave;
                EventHandler mouseEnterHandler = RTF_MouseEnter;
                EventHandler textChangedHandler = RTF_TextChanged;
                KeyEventHandler keyUpHandler = RTF_KeyUp;
                KeyPressEventHandler keyPressHandler = RTF_KeyPress;
                KeyEventHandler keyDownHandler = RTF_KeyDown;
                EventHandler resizeHandler = RTF_Resize;
                EventHandler selectionChangedHandler = RTF_SelectionChanged;
                EventHandler vScrollHandler = RTF_VScroll;

                if (_RTF != null)
                {
                    _RTF.MouseUp -= mouseUpHandler;
                    _RTF.MouseDown -= mouseDownHandler;
                    _RTF.MouseMove -= mouseMoveHandler;
                    _RTF.MouseLeave -= mouseLeaveHandler;
                    _RTF.MouseEnter -= mouseEnterHandler;
                    _RTF.TextChanged -= textChangedHandler;
                    _RTF.KeyUp -= keyUpHandler;
                    _RTF.KeyPress -= keyPressHandler;
                    _RTF.KeyDown -= keyDownHandler;
                    _RTF.Resize -= resizeHandler;
                    _RTF.SelectionChanged -= selectionChangedHandler;
                    _RTF.VScroll -= vScrollHandler;
                }

                _RTF = value;

                if (_RTF != null)
                {
                    _RTF.MouseUp += mouseUpHandler;
                    _RTF.MouseDown += mouseDownHandler;
                    _RTF.MouseMove += mouseMoveHandler;
                    _RTF.MouseLeave += mouseLeaveHandler;
                    _RTF.MouseEnter += mouseEnterHandler;
                    _RTF.TextChanged += textChangedHandler;
                    _RTF.KeyUp += keyUpHandler;
                    _RTF.KeyPress += keyPressHandler;
                    _RTF.KeyDown += keyDownHandler;
                    _RTF.Resize += resizeHandler;
                    _RTF.SelectionChanged += selectionChangedHandler;
                    _RTF.VScroll += vScrollHandler;
                }
            }
        }
        private RichTextBox _RTF;

        private Timer _Timer1;

        /// <summary>
        /// Private, unlike the control properties, but it uses the same pattern so that assigning a
        /// timer attaches Timer1_Tick.
        /// </summary>
        private Timer Timer1
        {
            get
            {
                return _Timer1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = Timer1_Tick;
                if (_Timer1 != null)
                {
                    _Timer1.Tick -= handler;
                }
                _Timer1 = value;
                if (_Timer1 != null)
                {
                    _Timer1.Tick += handler;
                }
            }
        }

        /// <summary>
        /// DebuggerStepThrough makes the debugger step over this designer method. Docking follows
        /// the order of Controls.Add: Panel_LineNumbers, added last, docks left first, then the
        /// Splitter (docked left by default), and RTF fills the rest. ListBox2 goes into the user
        /// control itself while ListBox1 goes into Panel_Frame, and both start hidden.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.Panel_Frame = new Panel();
            this.ListBox1 = new ListBox();
            this.ListBox2 = new ListView();
            this.RTF = new RichTextBox();
            this.Splitter = new Splitter();
            this.Panel_LineNumbers = new Panel();
            this.Panel_Frame.SuspendLayout();
            this.SuspendLayout();
            //
            // Panel_Frame
            //
            this.Panel_Frame.Controls.Add(this.ListBox1);
            this.Panel_Frame.Controls.Add(this.RTF);
            this.Panel_Frame.Controls.Add(this.Splitter);
            this.Panel_Frame.Controls.Add(this.Panel_LineNumbers);
            this.Panel_Frame.Dock = DockStyle.Fill;
            this.Panel_Frame.Location = new Point(0, 0);
            this.Panel_Frame.Name = "Panel_Frame";
            this.Panel_Frame.Size = new Size(150, 150);
            this.Panel_Frame.TabIndex = 6;
            //
            // ListBox1
            //
            this.ListBox1.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ListBox1.FormattingEnabled = true;
            this.ListBox1.ItemHeight = 20;
            this.ListBox1.Location = new Point(96, 32);
            this.ListBox1.Name = "ListBox1";
            this.ListBox1.Size = new Size(41, 64);
            this.ListBox1.Sorted = true;
            this.ListBox1.TabIndex = 3;
            this.ListBox1.Visible = false;
            //
            // ListBox2
            //
            this.ListBox2.Font = new Font("Courier New", 12F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.ListBox2.Location = new Point(96, 32);
            this.ListBox2.Name = "ListBox2";
            this.ListBox2.Size = new Size(41, 64);
            this.ListBox2.VirtualMode = true;
            this.ListBox2.View = View.Details;
            this.ListBox2.HeaderStyle = ColumnHeaderStyle.None;
            this.ListBox2.Columns.Add("EINS", 200, HorizontalAlignment.Left);
            this.ListBox2.Columns.Add("Zwei", 250, HorizontalAlignment.Left);
            this.ListBox2.TabIndex = 32;
            this.ListBox2.Visible = false;
            //
            // RTF
            //
            this.RTF.AcceptsTab = true;
            this.RTF.AutoWordSelection = true;
            this.RTF.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.RTF.Dock = DockStyle.Fill;
            this.RTF.Font = new Font("Verdana", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.RTF.Location = new Point(44, 0);
            this.RTF.Name = "RTF";
            this.RTF.Size = new Size(116, 150);
            this.RTF.TabIndex = 2;
            this.RTF.Text = "";
            this.RTF.WordWrap = false;
            //
            // Splitter
            //
            this.Splitter.BackColor = SystemColors.AppWorkspace;
            this.Splitter.Location = new Point(42, 0);
            this.Splitter.Name = "Splitter";
            this.Splitter.Size = new Size(2, 150);
            this.Splitter.TabIndex = 1;
            this.Splitter.TabStop = false;
            //
            // Panel_LineNumbers
            //
            this.Panel_LineNumbers.BackColor = Color.Gray;
            this.Panel_LineNumbers.Dock = DockStyle.Left;
            this.Panel_LineNumbers.Font = new Font("Verdana", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            this.Panel_LineNumbers.Location = new Point(0, 0);
            this.Panel_LineNumbers.Name = "Panel_LineNumbers";
            this.Panel_LineNumbers.Size = new Size(42, 150);
            this.Panel_LineNumbers.TabIndex = 0;
            //
            // SCRIPT_CodeBox
            //
            this.Controls.Add(this.Panel_Frame);
            this.Controls.Add(this.ListBox2);
            this.Name = "mkc_CodeBox";
            this.Panel_Frame.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion

        #region "TextEditor - Properties"
        private PageSetupDialog PageSetupDialog1 = new PageSetupDialog();

        private PrintDocument _PrintDocument1;

        /// <summary>
        /// Starts true and is not changed in any of the code here.
        /// </summary>
        private bool PDFirstLoad = true;

        private PrintDocument PrintDocument1
        {
            get
            {
                return _PrintDocument1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                PrintPageEventHandler printPageHandler = PrintDocument1_PrintPage;
                PrintEventHandler beginPrintHandler = PrintDocument1_BeginPrint;

                if (_PrintDocument1 != null)
                {
                    _PrintDocument1.PrintPage -= printPageHandler;
                    _PrintDocument1.BeginPrint -= beginPrintHandler;
                }

                _PrintDocument1 = value;

                if (_PrintDocument1 != null)
                {
                    _PrintDocument1.PrintPage += printPageHandler;
                    _PrintDocument1.BeginPrint += beginPrintHandler;
                }
            }
        }

        #endregion
        #region "TextEditor - PrintFunction"
        private int CheckPrint;
        private const int TabSpaces = 4;
        /// <summary>
        /// 14.4 × 100 = 1440, the number of twips in an inch, so a length in hundredths of an inch
        /// multiplied by this constant gives twips.
        /// </summary>
        private const double AnInch = 14.4; // approximately 1 inch when converted to Pixels
        private const int WM_USER = 1024;
        /// <summary>
        /// 1024 + 57 = 1081, the rich edit message that formats a range of text for an output
        /// device such as a printer.
        /// </summary>
        private const int EM_FORMATRANGE = WM_USER + 57;

        private string printer;

        #endregion

        #region "TextEditor - eventhandler"

        /// <summary>
        /// Does nothing while line numbers are hidden; otherwise it invalidates the number panel so
        /// Panel_LineNumbers_Paint redraws the numbers for the new scroll position, with LockUpdate
        /// called on the editor's handle before and after.
        /// </summary>
        private void RTF_VScroll(System.Object sender, EventArgs e)
        {
            if (m_Sidebar_ShowLineNumbers == true)
            {
                // Funktion die das weg-blinken der Linenumbers unterbindet
                modRTF_Net.LockUpdate(true, RTF.Handle.ToInt32());
                Panel_LineNumbers.Invalidate();
                modRTF_Net.LockUpdate(false, RTF.Handle.ToInt32());
            }
        }
        /// <summary>
        /// RTF_FirstVisibleLine starts at 0, so this branch runs only after it has been set
        /// negative; it then clamps the value to 0 and repaints the numbers.
        /// </summary>
        private void RTF_SelectionChanged(object sender, System.EventArgs e)
        {
            if (RTF_FirstVisibleLine < 0)
            {
                RTF_FirstVisibleLine = 0;
                if (m_Sidebar_ShowLineNumbers == true)
                {
                    // Funktion die das weg-blinken der Linenumbers unterbindet
                    modRTF_Net.LockUpdate(true, RTF.Handle.ToInt32());
                    Panel_LineNumbers.Invalidate();
                    modRTF_Net.LockUpdate(false, RTF.Handle.ToInt32());
                }
            }
        }
        /// <summary>
        /// After the number panel is invalidated, OnResize raises this user control's own Resize
        /// event with the same arguments, so the host also sees a resize of the editor.
        /// </summary>
        private void RTF_Resize(object sender, System.EventArgs e)
        {
            if (m_Sidebar_ShowLineNumbers == true)
            {
                // Funktion die das weg-blinken der Linenumbers unterbindet
                modRTF_Net.LockUpdate(true, RTF.Handle.ToInt32());
                Panel_LineNumbers.Invalidate();
                modRTF_Net.LockUpdate(false, RTF.Handle.ToInt32());
            }
            OnResize(e);
        }
        /// <summary>
        /// Starts at -1.
        /// </summary>
        private int Virtuell_IZ = -1;
        #endregion
    }
}
