#pragma warning disable CS1591

namespace ValvoTra
{
    public partial class frmLanneTecPaint : global::WeifenLuo.WinFormsUI.Docking.DockContent
    {
        private System.Windows.Forms.GroupBox _grpColorSelection;
        private System.Windows.Forms.NumericUpDown _nudG;
        private System.Windows.Forms.NumericUpDown _nudB;
        private System.Windows.Forms.NumericUpDown _nudA;
        private System.Windows.Forms.NumericUpDown _nudR;
        private System.Windows.Forms.Label _lblColor28;
        private System.Windows.Forms.Label _lblColor14;
        private System.Windows.Forms.Label _lblColor27;
        private System.Windows.Forms.Label _lblColor13;
        private System.Windows.Forms.Label _lblColor26;
        private System.Windows.Forms.Label _lblColor12;
        private System.Windows.Forms.Label _lblColor25;
        private System.Windows.Forms.Label _lblColor11;
        private System.Windows.Forms.Label _lblColor24;
        private System.Windows.Forms.Label _lblColor10;
        private System.Windows.Forms.Label _lblColor23;
        private System.Windows.Forms.Label _lblColor9;
        private System.Windows.Forms.Label _lblColor22;
        private System.Windows.Forms.Label _lblColor8;
        private System.Windows.Forms.Label _lblColor21;
        private System.Windows.Forms.Label _lblColor7;
        private System.Windows.Forms.Label _lblColor20;
        private System.Windows.Forms.Label _lblColor6;
        private System.Windows.Forms.Label _lblColor19;
        private System.Windows.Forms.Label _lblColor5;
        private System.Windows.Forms.Label _lblColor18;
        private System.Windows.Forms.Label _lblColor4;
        private System.Windows.Forms.Label _lblColor17;
        private System.Windows.Forms.Label _lblColor3;
        private System.Windows.Forms.Label _lblColor16;
        private System.Windows.Forms.Label _lblColor2;
        private System.Windows.Forms.Label _lblColor15;
        private System.Windows.Forms.Label _lblColor1;
        private System.Windows.Forms.Label _lblPrimaryColor;
        private System.Windows.Forms.Label _lblSecondaryColor;
        private System.Windows.Forms.GroupBox _grpBorderFilling;
        private System.Windows.Forms.RadioButton _rdbFilling;
        private System.Windows.Forms.RadioButton _rdbBorderFilling;
        private System.Windows.Forms.RadioButton _rdbBorder;
        private System.Windows.Forms.GroupBox _grpPenSize;
        private System.Windows.Forms.NumericUpDown _nudLineWidth;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator4;
        private System.Windows.Forms.ToolStripButton _tlbUndo;
        private System.Windows.Forms.GroupBox _grpColorGradient;
        private System.Windows.Forms.RadioButton _rdbGradientDiagonal2;
        private System.Windows.Forms.RadioButton _rdbGradientDiagonal1;
        private System.Windows.Forms.RadioButton _rdbGradientVertical;
        private System.Windows.Forms.RadioButton _rdbGradientHorizontal;
        private System.Windows.Forms.ToolStripButton _tlbRedo;
        private System.Windows.Forms.ToolStripButton _tlbDiscard;
        private System.Windows.Forms.ToolStripButton _tlbRubber;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator3;
        private System.Windows.Forms.ToolStripButton _tlbPipette;
        private System.Windows.Forms.ToolStripButton _tlbBucket;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator1;
        private System.Windows.Forms.ToolStripButton _tlbEllipse;
        private System.Windows.Forms.ToolStripButton _tlbRectangle;
        private System.Windows.Forms.ToolStripButton _tlbPolygon;
        private System.Windows.Forms.ToolStripButton _tlbLine;
        private LanneTecToolStrip _tlsPaintingTools;
        private System.Windows.Forms.ToolStripButton _tlbPen;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator2;
        private static frmLanneTecPaint _instance;
        private ValvoTra.LanneTecPaint.ControlAlignment _controlAlignment;
        private System.Drawing.Point _floatLocation;
        private WeifenLuo.WinFormsUI.Docking.DockState _lastDockState;
        private double _PreviousDockLeftPortion;
        private double _PreviousDockRightPortion;
        private double _PreviousDockTopPortion;
        private double _PreviousDockBottomPortion;
        private System.Windows.Forms.Cursor _cursor;
        private bool _RasterWasActive;
        private bool _changeFlagBefore;
        private string _prjPath;
        private FrmBild _pic;
        private System.Drawing.Image _BackupImage;
        private System.Collections.Generic.List<System.Drawing.Point> _pointList;
        private System.Drawing.Graphics _imgGraphics;
        private System.Windows.Forms.PictureBox _Selection;
        private System.Drawing.Point _offset;
        private bool _FirstSelectionMove;
        private int _SelectionSourcePicture;
        private double _dashoffset;
        private System.Drawing.Color _selectionColor;
        private bool _selectionMouseDown;
        private System.Drawing.Point _lastPoint;
        private System.Drawing.Point _currentPoint;
        private ValvoTra.LanneTecPaint.PaintItem _selectedTool;
        private ValvoTra.LanneTecPaint.PaintItem _lastSelectedTool;
        private System.Collections.Stack _UndoStack;
        private System.Collections.Stack _RedoStack;
        private System.Drawing.Point _startPoint;
        private System.Drawing.Point _endPoint;
        private ValvoTra.LanneTecPaint.LanneTecTextBox _vtb;
        private System.IO.FileStream _imgStream;
        private System.Drawing.Point _startPointRelativeToPic;
        private System.Drawing.Point _endPointOldRelativeToPic;
        private string _imgImportPath;
        private bool _imgImportAdjustSelection;
        private bool _imgImportKeepAspectRatio;
        private bool _imgimportWidthHeight;
        private System.Windows.Forms.ToolStripButton _tlbRectangleSelect;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator5;
        private System.Windows.Forms.ToolStripButton _tlbFreeHandSelect;
        private System.Windows.Forms.ContextMenuStrip _SelectionMenu;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ToolStripMenuItem _CopyToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _CutToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _DeleteToolStripMenuItem;
        private System.Windows.Forms.ContextMenuStrip _ImageMenu;
        private System.Windows.Forms.ToolStripMenuItem _PasteToolStripMenuItem1;
        private System.Windows.Forms.ToolTip _DescToolTip;
        private System.Windows.Forms.RadioButton _rdbGradientNone;
        private System.Windows.Forms.Timer _tmrSelection;
        private System.Windows.Forms.ToolStripButton _tlbText;
        private System.Windows.Forms.GroupBox _grpFont;
        private System.Windows.Forms.ComboBox _cmbFont;
        private System.Windows.Forms.CheckBox _chkUnderlined;
        private System.Windows.Forms.CheckBox _chkItalic;
        private System.Windows.Forms.CheckBox _chkBold;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator6;
        private System.Windows.Forms.ToolStripMenuItem _HorizontalToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _VertikalToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator7;
        private System.Windows.Forms.ToolStripMenuItem _RotateToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _Rotate90;
        private System.Windows.Forms.ToolStripMenuItem _Rotate180;
        private System.Windows.Forms.ToolStripMenuItem _Rotate270;
        private System.Windows.Forms.CheckBox _chkDropShadow;
        private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator8;
        private System.Windows.Forms.ToolStripButton _tlbZoomNone;
        private System.Windows.Forms.ToolStripButton _tlbZoom2X;
        private System.Windows.Forms.ToolStripButton _tlbZoom4X;
        private System.Windows.Forms.ToolStripButton _tlbImageImport;
        private ImageComboBox _cmbTexture;
        private System.Windows.Forms.ToolStripButton _tlbReplaceColor;
        private ImageComboBox _cmbImageTexture;
        private System.Drawing.Point _endPointNewRelativeToPic;
        private WeifenLuo.WinFormsUI.Docking.DockState _PropertyDockState;
        private WeifenLuo.WinFormsUI.Docking.DockState _ToolBoxDockState;
        private WeifenLuo.WinFormsUI.Docking.DockState _FieldExplorerDockState;
        private bool _MouseDown;
        private System.Drawing.Point _LastLinePoint;
        private int _SelectionX;
        private int _SelectionY;
        private ZoomedImage _zoomedImg;
        private System.Drawing.Graphics _zoomedGraphics;
        private const int SRCCOPY = 13369376;
        private int _zoomfactor;
        private int _undoCount;

        [System.Runtime.InteropServices.DllImport("gdi32", EntryPoint = "CreateCompatibleDC", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        private static extern System.IntPtr CreateCompatibleDC(System.IntPtr hdc);

        [System.Runtime.InteropServices.DllImport("gdi32", EntryPoint = "CreateDIBSection", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        private static extern System.IntPtr CreateDIBSection(System.IntPtr hdc, ref frmLanneTecPaint.BITMAPINFOHEADER pBitmapInfo, int un, ref System.IntPtr lplpVoid, int handle, int dw);

        [System.Runtime.InteropServices.DllImport("gdi32", EntryPoint = "BitBlt", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        private static extern int BitBlt(System.IntPtr hDestDC, int x, int y, int nWidth, int nHeight, System.IntPtr hSrcDC, int xSrc, int ySrc, int dwRop);

        [System.Runtime.InteropServices.DllImport("gdi32", EntryPoint = "ExtFloodFill", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        private static extern int ExtFloodFill(System.IntPtr hdc, int X, int Y, int crColor, int wFillType);

        [System.Runtime.InteropServices.DllImport("gdi32", EntryPoint = "CreateSolidBrush", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        private static extern System.IntPtr CreateSolidBrush(int crColor);

        [System.Runtime.InteropServices.DllImport("gdi32", EntryPoint = "SelectObject", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        private static extern System.IntPtr SelectObject(System.IntPtr hdc, System.IntPtr hObject);

        [System.Runtime.InteropServices.DllImport("gdi32", EntryPoint = "DeleteObject", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        private static extern int DeleteObject(System.IntPtr hObject);

        [System.Runtime.InteropServices.DllImport("gdi32", EntryPoint = "DeleteDC", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        private static extern int DeleteDC(System.IntPtr hdc);

        [System.Runtime.InteropServices.DllImport("gdi32", EntryPoint = "GdiFlush", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        private static extern int GdiFlush();

        internal virtual System.Windows.Forms.GroupBox grpColorSelection
        {
            get { return _grpColorSelection; }
            set { _grpColorSelection = value; }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudG
        {
            get { return _nudG; }
            set { _nudG = value; }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudB
        {
            get { return _nudB; }
            set { _nudB = value; }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudA
        {
            get { return _nudA; }
            set { _nudA = value; }
        }

        internal virtual System.Windows.Forms.NumericUpDown nudR
        {
            get { return _nudR; }
            set { _nudR = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor28
        {
            get { return _lblColor28; }
            set { _lblColor28 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor14
        {
            get { return _lblColor14; }
            set { _lblColor14 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor27
        {
            get { return _lblColor27; }
            set { _lblColor27 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor13
        {
            get { return _lblColor13; }
            set { _lblColor13 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor26
        {
            get { return _lblColor26; }
            set { _lblColor26 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor12
        {
            get { return _lblColor12; }
            set { _lblColor12 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor25
        {
            get { return _lblColor25; }
            set { _lblColor25 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor11
        {
            get { return _lblColor11; }
            set { _lblColor11 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor24
        {
            get { return _lblColor24; }
            set { _lblColor24 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor10
        {
            get { return _lblColor10; }
            set { _lblColor10 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor23
        {
            get { return _lblColor23; }
            set { _lblColor23 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor9
        {
            get { return _lblColor9; }
            set { _lblColor9 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor22
        {
            get { return _lblColor22; }
            set { _lblColor22 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor8
        {
            get { return _lblColor8; }
            set { _lblColor8 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor21
        {
            get { return _lblColor21; }
            set { _lblColor21 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor7
        {
            get { return _lblColor7; }
            set { _lblColor7 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor20
        {
            get { return _lblColor20; }
            set { _lblColor20 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor6
        {
            get { return _lblColor6; }
            set { _lblColor6 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor19
        {
            get { return _lblColor19; }
            set { _lblColor19 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor5
        {
            get { return _lblColor5; }
            set { _lblColor5 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor18
        {
            get { return _lblColor18; }
            set { _lblColor18 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor4
        {
            get { return _lblColor4; }
            set { _lblColor4 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor17
        {
            get { return _lblColor17; }
            set { _lblColor17 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor3
        {
            get { return _lblColor3; }
            set { _lblColor3 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor16
        {
            get { return _lblColor16; }
            set { _lblColor16 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor2
        {
            get { return _lblColor2; }
            set { _lblColor2 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor15
        {
            get { return _lblColor15; }
            set { _lblColor15 = value; }
        }

        internal virtual System.Windows.Forms.Label lblColor1
        {
            get { return _lblColor1; }
            set { _lblColor1 = value; }
        }

        internal virtual System.Windows.Forms.Label lblPrimaryColor
        {
            get { return _lblPrimaryColor; }
            set { _lblPrimaryColor = value; }
        }

        internal virtual System.Windows.Forms.Label lblSecondaryColor
        {
            get { return _lblSecondaryColor; }
            set { _lblSecondaryColor = value; }
        }

        internal virtual System.Windows.Forms.GroupBox grpBorderFilling
        {
            get { return _grpBorderFilling; }
            set { _grpBorderFilling = value; }
        }

        internal virtual System.Windows.Forms.RadioButton rdbFilling
        {
            get { return _rdbFilling; }
            set
            {
                System.EventHandler handler = new System.EventHandler(rdbBorderStyle_Click);
                if (_rdbFilling != null)
                {
                    _rdbFilling.Click -= handler;
                }
                _rdbFilling = value;
                if (_rdbFilling != null)
                {
                    _rdbFilling.Click += handler;
                }
            }
        }

        // Für Designerunterstützung erforderlich
        internal frmLanneTecPaint()
        {
            InitializeComponent();
            AddColorHandlers();
            _zoomfactor = 1;
            _UndoStack = new System.Collections.Stack();
            _RedoStack = new System.Collections.Stack();
        }

        // Malfenster für das Bild pic (ohne Bild: bis SetImage eines setzt).
        internal frmLanneTecPaint(ref FrmBild pic) : this()
        {
            if (pic != null)
                SetImage(ref pic);
        }

        // Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        // Sie kann mit dem Windows Form-Designer modifiziert werden.
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this._tmrSelection = new System.Windows.Forms.Timer(this.components);
            this._grpColorSelection = new System.Windows.Forms.GroupBox();
            this._nudG = new System.Windows.Forms.NumericUpDown();
            this._nudB = new System.Windows.Forms.NumericUpDown();
            this._nudA = new System.Windows.Forms.NumericUpDown();
            this._nudR = new System.Windows.Forms.NumericUpDown();
            this._lblColor28 = new System.Windows.Forms.Label();
            this._lblPrimaryColor = new System.Windows.Forms.Label();
            this._lblSecondaryColor = new System.Windows.Forms.Label();
            this._lblColor14 = new System.Windows.Forms.Label();
            this._lblColor27 = new System.Windows.Forms.Label();
            this._lblColor13 = new System.Windows.Forms.Label();
            this._lblColor26 = new System.Windows.Forms.Label();
            this._lblColor12 = new System.Windows.Forms.Label();
            this._lblColor25 = new System.Windows.Forms.Label();
            this._lblColor11 = new System.Windows.Forms.Label();
            this._lblColor24 = new System.Windows.Forms.Label();
            this._lblColor10 = new System.Windows.Forms.Label();
            this._lblColor23 = new System.Windows.Forms.Label();
            this._lblColor9 = new System.Windows.Forms.Label();
            this._lblColor22 = new System.Windows.Forms.Label();
            this._lblColor8 = new System.Windows.Forms.Label();
            this._lblColor21 = new System.Windows.Forms.Label();
            this._lblColor7 = new System.Windows.Forms.Label();
            this._lblColor20 = new System.Windows.Forms.Label();
            this._lblColor6 = new System.Windows.Forms.Label();
            this._lblColor19 = new System.Windows.Forms.Label();
            this._lblColor5 = new System.Windows.Forms.Label();
            this._lblColor18 = new System.Windows.Forms.Label();
            this._lblColor4 = new System.Windows.Forms.Label();
            this._lblColor17 = new System.Windows.Forms.Label();
            this._lblColor3 = new System.Windows.Forms.Label();
            this._lblColor16 = new System.Windows.Forms.Label();
            this._lblColor2 = new System.Windows.Forms.Label();
            this._lblColor15 = new System.Windows.Forms.Label();
            this._lblColor1 = new System.Windows.Forms.Label();
            this._grpBorderFilling = new System.Windows.Forms.GroupBox();
            this._rdbFilling = new System.Windows.Forms.RadioButton();
            this._rdbFilling.Click += new System.EventHandler(this.rdbBorderStyle_Click);
            this._rdbBorderFilling = new System.Windows.Forms.RadioButton();
            this._rdbBorderFilling.Click += new System.EventHandler(this.rdbBorderStyle_Click);
            this._rdbBorder = new System.Windows.Forms.RadioButton();
            this._rdbBorder.Click += new System.EventHandler(this.rdbBorderStyle_Click);
            this._grpPenSize = new System.Windows.Forms.GroupBox();
            this._nudLineWidth = new System.Windows.Forms.NumericUpDown();
            this._SelectionMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this._CopyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._CutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._DeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._grpColorGradient = new System.Windows.Forms.GroupBox();
            this._rdbGradientNone = new System.Windows.Forms.RadioButton();
            this._rdbGradientDiagonal2 = new System.Windows.Forms.RadioButton();
            this._rdbGradientDiagonal1 = new System.Windows.Forms.RadioButton();
            this._rdbGradientVertical = new System.Windows.Forms.RadioButton();
            this._rdbGradientHorizontal = new System.Windows.Forms.RadioButton();
            this._grpFont = new System.Windows.Forms.GroupBox();
            this._cmbFont = new System.Windows.Forms.ComboBox();
            this._chkUnderlined = new System.Windows.Forms.CheckBox();
            this._chkItalic = new System.Windows.Forms.CheckBox();
            this._chkBold = new System.Windows.Forms.CheckBox();
            this._ImageMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this._HorizontalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._VertikalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._ToolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this._RotateToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._Rotate90 = new System.Windows.Forms.ToolStripMenuItem();
            this._Rotate180 = new System.Windows.Forms.ToolStripMenuItem();
            this._Rotate270 = new System.Windows.Forms.ToolStripMenuItem();
            this._ToolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this._CopyToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this._CutToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this._PasteToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this._DeleteToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this._chkDropShadow = new System.Windows.Forms.CheckBox();
            this._DescToolTip = new System.Windows.Forms.ToolTip(this.components);
            this._cmbTexture = new ImageComboBox();
            this._cmbImageTexture = new ImageComboBox();
            this.tlbRedo = new System.Windows.Forms.ToolStripButton();
            this.tlbDiscard = new System.Windows.Forms.ToolStripButton();
            this.tlbRubber = new System.Windows.Forms.ToolStripButton();
            this.tlbUndo = new System.Windows.Forms.ToolStripButton();
            this._ToolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.tlbFreeHandSelect = new System.Windows.Forms.ToolStripButton();
            this.tlbRectangleSelect = new System.Windows.Forms.ToolStripButton();
            this._ToolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.tlbPipette = new System.Windows.Forms.ToolStripButton();
            this.tlbBucket = new System.Windows.Forms.ToolStripButton();
            this._ToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.tlbText = new System.Windows.Forms.ToolStripButton();
            this.tlbImageImport = new System.Windows.Forms.ToolStripButton();
            this._ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tlbPen = new System.Windows.Forms.ToolStripButton();
            this.tlbLine = new System.Windows.Forms.ToolStripButton();
            this.tlbPolygon = new System.Windows.Forms.ToolStripButton();
            this.tlbRectangle = new System.Windows.Forms.ToolStripButton();
            this.tlbEllipse = new System.Windows.Forms.ToolStripButton();
            this._ToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tlbReplaceColor = new System.Windows.Forms.ToolStripButton();
            this._ToolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
            this.tlbZoomNone = new System.Windows.Forms.ToolStripButton();
            this.tlbZoom2X = new System.Windows.Forms.ToolStripButton();
            this.tlbZoom4X = new System.Windows.Forms.ToolStripButton();
            this._tlsPaintingTools = new LanneTecToolStrip();
            this._tlsPaintingTools.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this._tlsPaintingTools.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this._tlbPen, this._ToolStripSeparator2, this._tlbRectangleSelect, this._tlbFreeHandSelect, this._ToolStripSeparator5, this._tlbLine, this._tlbRectangle, this._tlbEllipse, this._tlbPolygon, this._ToolStripSeparator1, this._tlbText, this._tlbImageImport, this._tlbBucket, this._tlbReplaceColor, this._tlbPipette, this._ToolStripSeparator3, this._tlbRubber, this._tlbDiscard, this._tlbRedo, this._tlbUndo, this._ToolStripSeparator4, this._ToolStripSeparator8, this._tlbZoomNone, this._tlbZoom2X, this._tlbZoom4X });
            this._rdbGradientNone.Click += new System.EventHandler(this.rdbGradientStyle_Click);
            this._rdbGradientDiagonal2.Click += new System.EventHandler(this.rdbGradientStyle_Click);
            this._rdbGradientDiagonal1.Click += new System.EventHandler(this.rdbGradientStyle_Click);
            this._rdbGradientVertical.Click += new System.EventHandler(this.rdbGradientStyle_Click);
            this._rdbGradientHorizontal.Click += new System.EventHandler(this.rdbGradientStyle_Click);
            this.picBild.Location = new System.Drawing.Point(0, 0);
            this.picBild.MouseDown += new System.Windows.Forms.MouseEventHandler(this.picBild_MouseDown);
            this.picBild.MouseMove += new System.Windows.Forms.MouseEventHandler(this.picBild_MouseMove);
            this.picBild.MouseUp += new System.Windows.Forms.MouseEventHandler(this.picBild_MouseUp);
            // 
            // _tmrSelection
            // 
            this._tmrSelection.Interval = 500;
            this._tmrSelection.Tick += new System.EventHandler(this.tmrSelection_Tick);
            // 
            // pnlTools
            // 
            this.pnlTools.Name = "pnlTools";
            this.pnlTools.Controls.AddRange(new System.Windows.Forms.Control[] { this._grpColorSelection, this._grpBorderFilling, this._grpPenSize, this._grpColorGradient, this._grpFont, this._chkDropShadow, this._tlsPaintingTools });
            this.pnlTools.AutoScroll = false;
            this.pnlTools.VerticalScroll.Enabled = false;
            this.pnlTools.VerticalScroll.Maximum = 0;
            this.pnlTools.VerticalScroll.Minimum = 0;
            this.pnlTools.VerticalScroll.Visible = false;
            this.pnlTools.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Controls.Add(this.pnlTools);
            // 
            // _grpColorSelection
            // 
            this._grpColorSelection.Controls.AddRange(new System.Windows.Forms.Control[] { this._lblPrimaryColor, this._lblSecondaryColor, this._nudG, this._nudB, this._nudA, this._nudR, this._lblColor28, this._lblColor14, this._lblColor27, this._lblColor13, this._lblColor26, this._lblColor12, this._lblColor25, this._lblColor11, this._lblColor24, this._lblColor10, this._lblColor23, this._lblColor9, this._lblColor22, this._lblColor8, this._lblColor21, this._lblColor7, this._lblColor20, this._lblColor6, this._lblColor19, this._lblColor5, this._lblColor18, this._lblColor4, this._lblColor17, this._lblColor3, this._lblColor16, this._lblColor2, this._lblColor15, this._lblColor1 });
            this._grpColorSelection.Location = new System.Drawing.Point(2, 2);
            this._grpColorSelection.Name = "_grpColorSelection";
            this._grpColorSelection.Size = new System.Drawing.Size(148, 64);
            this._grpColorSelection.TabIndex = 1;
            this._grpColorSelection.TabStop = false;
            this._grpColorSelection.Text = "Standard Colors";
            // 
            // _nudG
            // 
            this._nudG.Location = new System.Drawing.Point(93, 32);
            this._nudG.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            this._nudG.Name = "_nudG";
            this._nudG.Size = new System.Drawing.Size(44, 20);
            this._nudG.TabIndex = 1;
            // 
            // _nudB
            // 
            this._nudB.Location = new System.Drawing.Point(93, 54);
            this._nudB.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            this._nudB.Name = "_nudB";
            this._nudB.Size = new System.Drawing.Size(44, 20);
            this._nudB.TabIndex = 2;
            // 
            // _nudA
            // 
            this._nudA.Location = new System.Drawing.Point(93, 10);
            this._nudA.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            this._nudA.Name = "_nudA";
            this._nudA.Size = new System.Drawing.Size(44, 20);
            this._nudA.TabIndex = 0;
            // 
            // _nudR
            // 
            this._nudR.Location = new System.Drawing.Point(93, 76);
            this._nudR.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            this._nudR.Name = "_nudR";
            this._nudR.Size = new System.Drawing.Size(44, 20);
            this._nudR.TabIndex = 3;
            // 
            // lblColor28
            // 
            this._lblColor28.BackColor = System.Drawing.Color.FromArgb(255, 128, 64);
            this._lblColor28.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor28.Location = new System.Drawing.Point(112, 48);
            this._lblColor28.Name = "lblColor28";
            this._lblColor28.Size = new System.Drawing.Size(16, 16);
            this._lblColor28.TabIndex = 0;
            this._lblColor28.Tag = "28";
            // 
            // lblPrimaryColor
            // 
            this._lblPrimaryColor.BackColor = System.Drawing.Color.Black;
            this._lblPrimaryColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblPrimaryColor.Location = new System.Drawing.Point(696, 20);
            this._lblPrimaryColor.Name = "lblPrimaryColor";
            this._lblPrimaryColor.Size = new System.Drawing.Size(24, 24);
            this._lblPrimaryColor.TabIndex = 0;
            // 
            // lblSecondaryColor
            // 
            this._lblSecondaryColor.BackColor = System.Drawing.Color.White;
            this._lblSecondaryColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblSecondaryColor.Location = new System.Drawing.Point(724, 28);
            this._lblSecondaryColor.Name = "lblSecondaryColor";
            this._lblSecondaryColor.Size = new System.Drawing.Size(24, 24);
            this._lblSecondaryColor.TabIndex = 0;
            // 
            // lblColor14
            // 
            this._lblColor14.BackColor = System.Drawing.Color.FromArgb(128, 64, 0);
            this._lblColor14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor14.Location = new System.Drawing.Point(95, 16);
            this._lblColor14.Name = "lblColor14";
            this._lblColor14.Size = new System.Drawing.Size(16, 16);
            this._lblColor14.TabIndex = 0;
            this._lblColor14.Tag = "14";
            // 
            // lblColor27
            // 
            this._lblColor27.BackColor = System.Drawing.Color.FromArgb(255, 0, 128);
            this._lblColor27.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor27.Location = new System.Drawing.Point(96, 48);
            this._lblColor27.Name = "lblColor27";
            this._lblColor27.Size = new System.Drawing.Size(16, 16);
            this._lblColor27.TabIndex = 0;
            this._lblColor27.Tag = "27";
            // 
            // lblColor13
            // 
            this._lblColor13.BackColor = System.Drawing.Color.FromArgb(128, 0, 255);
            this._lblColor13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor13.Location = new System.Drawing.Point(96, 0);
            this._lblColor13.Name = "lblColor13";
            this._lblColor13.Size = new System.Drawing.Size(16, 16);
            this._lblColor13.TabIndex = 0;
            this._lblColor13.Tag = "13";
            // 
            // lblColor26
            // 
            this._lblColor26.BackColor = System.Drawing.Color.FromArgb(128, 128, 255);
            this._lblColor26.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor26.Location = new System.Drawing.Point(80, 48);
            this._lblColor26.Name = "lblColor26";
            this._lblColor26.Size = new System.Drawing.Size(16, 16);
            this._lblColor26.TabIndex = 0;
            this._lblColor26.Tag = "26";
            // 
            // lblColor12
            // 
            this._lblColor12.BackColor = System.Drawing.Color.FromArgb(0, 64, 128);
            this._lblColor12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor12.Location = new System.Drawing.Point(80, 0);
            this._lblColor12.Name = "lblColor12";
            this._lblColor12.Size = new System.Drawing.Size(16, 16);
            this._lblColor12.TabIndex = 0;
            this._lblColor12.Tag = "12";
            // 
            // lblColor25
            // 
            this._lblColor25.BackColor = System.Drawing.Color.FromArgb(128, 255, 255);
            this._lblColor25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor25.Location = new System.Drawing.Point(64, 48);
            this._lblColor25.Name = "lblColor25";
            this._lblColor25.Size = new System.Drawing.Size(16, 16);
            this._lblColor25.TabIndex = 0;
            this._lblColor25.Tag = "25";
            // 
            // lblColor11
            // 
            this._lblColor11.BackColor = System.Drawing.Color.FromArgb(0, 128, 255);
            this._lblColor11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor11.Location = new System.Drawing.Point(64, 0);
            this._lblColor11.Name = "lblColor11";
            this._lblColor11.Size = new System.Drawing.Size(16, 16);
            this._lblColor11.TabIndex = 0;
            this._lblColor11.Tag = "11";
            // 
            // lblColor24
            // 
            this._lblColor24.BackColor = System.Drawing.Color.FromArgb(0, 255, 128);
            this._lblColor24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor24.Location = new System.Drawing.Point(48, 48);
            this._lblColor24.Name = "lblColor24";
            this._lblColor24.Size = new System.Drawing.Size(16, 16);
            this._lblColor24.TabIndex = 0;
            this._lblColor24.Tag = "24";
            // 
            // lblColor10
            // 
            this._lblColor10.BackColor = System.Drawing.Color.FromArgb(0, 64, 64);
            this._lblColor10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor10.Location = new System.Drawing.Point(48, 0);
            this._lblColor10.Name = "lblColor10";
            this._lblColor10.Size = new System.Drawing.Size(16, 16);
            this._lblColor10.TabIndex = 0;
            this._lblColor10.Tag = "10";
            // 
            // lblColor23
            // 
            this._lblColor23.BackColor = System.Drawing.Color.FromArgb(255, 255, 128);
            this._lblColor23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor23.Location = new System.Drawing.Point(32, 48);
            this._lblColor23.Name = "lblColor23";
            this._lblColor23.Size = new System.Drawing.Size(16, 16);
            this._lblColor23.TabIndex = 0;
            this._lblColor23.Tag = "23";
            // 
            // lblColor9
            // 
            this._lblColor9.BackColor = System.Drawing.Color.FromArgb(128, 128, 64);
            this._lblColor9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor9.Location = new System.Drawing.Point(32, 0);
            this._lblColor9.Name = "lblColor9";
            this._lblColor9.Size = new System.Drawing.Size(16, 16);
            this._lblColor9.TabIndex = 0;
            this._lblColor9.Tag = "9";
            // 
            // lblColor22
            // 
            this._lblColor22.BackColor = System.Drawing.Color.Fuchsia;
            this._lblColor22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor22.Location = new System.Drawing.Point(16, 48);
            this._lblColor22.Name = "lblColor22";
            this._lblColor22.Size = new System.Drawing.Size(16, 16);
            this._lblColor22.TabIndex = 0;
            this._lblColor22.Tag = "22";
            // 
            // lblColor8
            // 
            this._lblColor8.BackColor = System.Drawing.Color.Purple;
            this._lblColor8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor8.Location = new System.Drawing.Point(16, 0);
            this._lblColor8.Name = "lblColor8";
            this._lblColor8.Size = new System.Drawing.Size(16, 16);
            this._lblColor8.TabIndex = 0;
            this._lblColor8.Tag = "8";
            // 
            // lblColor21
            // 
            this._lblColor21.BackColor = System.Drawing.Color.Blue;
            this._lblColor21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor21.Location = new System.Drawing.Point(0, 48);
            this._lblColor21.Name = "lblColor21";
            this._lblColor21.Size = new System.Drawing.Size(16, 16);
            this._lblColor21.TabIndex = 0;
            this._lblColor21.Tag = "21";
            // 
            // lblColor7
            // 
            this._lblColor7.BackColor = System.Drawing.Color.Navy;
            this._lblColor7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor7.Location = new System.Drawing.Point(0, 0);
            this._lblColor7.Name = "lblColor7";
            this._lblColor7.Size = new System.Drawing.Size(16, 16);
            this._lblColor7.TabIndex = 0;
            this._lblColor7.Tag = "7";
            // 
            // lblColor20
            // 
            this._lblColor20.BackColor = System.Drawing.Color.Cyan;
            this._lblColor20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor20.Location = new System.Drawing.Point(112, 32);
            this._lblColor20.Name = "lblColor20";
            this._lblColor20.Size = new System.Drawing.Size(16, 16);
            this._lblColor20.TabIndex = 0;
            this._lblColor20.Tag = "20";
            // 
            // lblColor6
            // 
            this._lblColor6.BackColor = System.Drawing.Color.Teal;
            this._lblColor6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor6.Location = new System.Drawing.Point(112, 16);
            this._lblColor6.Name = "lblColor6";
            this._lblColor6.Size = new System.Drawing.Size(16, 16);
            this._lblColor6.TabIndex = 0;
            this._lblColor6.Tag = "6";
            // 
            // lblColor19
            // 
            this._lblColor19.BackColor = System.Drawing.Color.Lime;
            this._lblColor19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor19.Location = new System.Drawing.Point(96, 32);
            this._lblColor19.Name = "lblColor19";
            this._lblColor19.Size = new System.Drawing.Size(16, 16);
            this._lblColor19.TabIndex = 0;
            this._lblColor19.Tag = "19";
            // 
            // lblColor5
            // 
            this._lblColor5.BackColor = System.Drawing.Color.Green;
            this._lblColor5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor5.Location = new System.Drawing.Point(96, 16);
            this._lblColor5.Name = "lblColor5";
            this._lblColor5.Size = new System.Drawing.Size(16, 16);
            this._lblColor5.TabIndex = 0;
            this._lblColor5.Tag = "5";
            // 
            // lblColor18
            // 
            this._lblColor18.BackColor = System.Drawing.Color.Yellow;
            this._lblColor18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor18.Location = new System.Drawing.Point(80, 32);
            this._lblColor18.Name = "lblColor18";
            this._lblColor18.Size = new System.Drawing.Size(16, 16);
            this._lblColor18.TabIndex = 0;
            this._lblColor18.Tag = "18";
            // 
            // lblColor4
            // 
            this._lblColor4.BackColor = System.Drawing.Color.Olive;
            this._lblColor4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor4.Location = new System.Drawing.Point(80, 16);
            this._lblColor4.Name = "lblColor4";
            this._lblColor4.Size = new System.Drawing.Size(16, 16);
            this._lblColor4.TabIndex = 0;
            this._lblColor4.Tag = "4";
            // 
            // lblColor17
            // 
            this._lblColor17.BackColor = System.Drawing.Color.Red;
            this._lblColor17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor17.Location = new System.Drawing.Point(64, 32);
            this._lblColor17.Name = "lblColor17";
            this._lblColor17.Size = new System.Drawing.Size(16, 16);
            this._lblColor17.TabIndex = 0;
            this._lblColor17.Tag = "17";
            // 
            // lblColor3
            // 
            this._lblColor3.BackColor = System.Drawing.Color.Maroon;
            this._lblColor3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor3.Location = new System.Drawing.Point(64, 16);
            this._lblColor3.Name = "lblColor3";
            this._lblColor3.Size = new System.Drawing.Size(16, 16);
            this._lblColor3.TabIndex = 0;
            this._lblColor3.Tag = "3";
            // 
            // lblColor16
            // 
            this._lblColor16.BackColor = System.Drawing.Color.Silver;
            this._lblColor16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor16.Location = new System.Drawing.Point(48, 32);
            this._lblColor16.Name = "lblColor16";
            this._lblColor16.Size = new System.Drawing.Size(16, 16);
            this._lblColor16.TabIndex = 0;
            this._lblColor16.Tag = "16";
            // 
            // lblColor2
            // 
            this._lblColor2.BackColor = System.Drawing.Color.Gray;
            this._lblColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor2.Location = new System.Drawing.Point(48, 16);
            this._lblColor2.Name = "lblColor2";
            this._lblColor2.Size = new System.Drawing.Size(16, 16);
            this._lblColor2.TabIndex = 0;
            this._lblColor2.Tag = "2";
            // 
            // lblColor15
            // 
            this._lblColor15.BackColor = System.Drawing.Color.White;
            this._lblColor15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor15.Location = new System.Drawing.Point(32, 32);
            this._lblColor15.Name = "lblColor15";
            this._lblColor15.Size = new System.Drawing.Size(16, 16);
            this._lblColor15.TabIndex = 0;
            this._lblColor15.Tag = "15";
            // 
            // lblColor1
            // 
            this._lblColor1.BackColor = System.Drawing.Color.Black;
            this._lblColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._lblColor1.Location = new System.Drawing.Point(32, 16);
            this._lblColor1.Name = "lblColor1";
            this._lblColor1.Size = new System.Drawing.Size(16, 16);
            this._lblColor1.TabIndex = 0;
            this._lblColor1.Tag = "1";
            // 
            // _grpBorderFilling
            // 
            this._grpBorderFilling.Controls.AddRange(new System.Windows.Forms.Control[] { this._rdbFilling, this._rdbBorderFilling, this._rdbBorder });
            this._grpBorderFilling.Location = new System.Drawing.Point(2, 66);
            this._grpBorderFilling.Name = "_grpBorderFilling";
            this._grpBorderFilling.Size = new System.Drawing.Size(148, 76);
            this._grpBorderFilling.TabIndex = 1;
            this._grpBorderFilling.TabStop = false;
            this._grpBorderFilling.Text = "Border and Filling Style";
            // 
            // _rdbFilling
            // 
            this._rdbFilling.Checked = true;
            this._rdbFilling.Location = new System.Drawing.Point(48, 32);
            this._rdbFilling.Name = "_rdbFilling";
            this._rdbFilling.Size = new System.Drawing.Size(64, 16);
            this._rdbFilling.TabIndex = 0;
            this._rdbFilling.TabStop = true;
            this._rdbFilling.Text = "Filling";
            // 
            // _rdbBorderFilling
            // 
            this._rdbBorderFilling.Location = new System.Drawing.Point(48, 48);
            this._rdbBorderFilling.Name = "_rdbBorderFilling";
            this._rdbBorderFilling.Size = new System.Drawing.Size(88, 16);
            this._rdbBorderFilling.TabIndex = 0;
            this._rdbBorderFilling.Text = "Border + Filling";
            // 
            // _rdbBorder
            // 
            this._rdbBorder.Location = new System.Drawing.Point(48, 16);
            this._rdbBorder.Name = "_rdbBorder";
            this._rdbBorder.Size = new System.Drawing.Size(56, 16);
            this._rdbBorder.TabIndex = 0;
            this._rdbBorder.Text = "Border";
            // 
            // _grpPenSize
            // 
            this._grpPenSize.Controls.AddRange(new System.Windows.Forms.Control[] { this._nudLineWidth });
            this._grpPenSize.Location = new System.Drawing.Point(2, 142);
            this._grpPenSize.Name = "_grpPenSize";
            this._grpPenSize.Size = new System.Drawing.Size(148, 44);
            this._grpPenSize.TabIndex = 0;
            this._grpPenSize.TabStop = false;
            this._grpPenSize.Text = "Pen Size";
            // 
            // _nudLineWidth
            // 
            this._nudLineWidth.Location = new System.Drawing.Point(85, 16);
            this._nudLineWidth.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this._nudLineWidth.Name = "_nudLineWidth";
            this._nudLineWidth.Size = new System.Drawing.Size(56, 20);
            this._nudLineWidth.TabIndex = 0;
            this._nudLineWidth.Value = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // _SelectionMenu
            // 
            this._SelectionMenu.ImageScalingSize = new System.Drawing.Size(24, 24);
            this._SelectionMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this._CopyToolStripMenuItem, this._CutToolStripMenuItem, this._DeleteToolStripMenuItem });
            this._SelectionMenu.Name = "_MenuSelection";
            this._SelectionMenu.Size = new System.Drawing.Size(94, 70);
            // 
            // _CopyToolStripMenuItem
            // 
            this._CopyToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._CopyToolStripMenuItem.Image = global::ValvoTra.Properties.Resources.Copy;
            this._CopyToolStripMenuItem.Name = "CopyToolStripMenuItem";
            this._CopyToolStripMenuItem.Size = new System.Drawing.Size(93, 22);
            this._CopyToolStripMenuItem.Text = "Copy";
            // 
            // _CutToolStripMenuItem
            // 
            this._CutToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._CutToolStripMenuItem.Image = global::ValvoTra.Properties.Resources.Cut;
            this._CutToolStripMenuItem.Name = "CutToolStripMenuItem";
            this._CutToolStripMenuItem.Size = new System.Drawing.Size(93, 22);
            this._CutToolStripMenuItem.Text = "Cut";
            // 
            // _DeleteToolStripMenuItem
            // 
            this._DeleteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._DeleteToolStripMenuItem.Image = global::ValvoTra.Properties.Resources.Delete;
            this._DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem";
            this._DeleteToolStripMenuItem.Size = new System.Drawing.Size(93, 22);
            this._DeleteToolStripMenuItem.Text = "Löschen";
            // 
            // _grpColorGradient
            // 
            this._grpColorGradient.Controls.AddRange(new System.Windows.Forms.Control[] { this._rdbGradientNone, this._rdbGradientDiagonal2, this._rdbGradientDiagonal1, this._rdbGradientVertical, this._rdbGradientHorizontal });
            this._grpColorGradient.Location = new System.Drawing.Point(2, 190);
            this._grpColorGradient.Name = "_grpColorGradient";
            this._grpColorGradient.Size = new System.Drawing.Size(148, 92);
            this._grpColorGradient.TabIndex = 1;
            this._grpColorGradient.TabStop = false;
            this._grpColorGradient.Text = "Color Gradients";
            // 
            // _rdbGradientNone
            // 
            this._rdbGradientNone.Checked = true;
            this._rdbGradientNone.Location = new System.Drawing.Point(40, 16);
            this._rdbGradientNone.Name = "_rdbGradientNone";
            this._rdbGradientNone.Size = new System.Drawing.Size(72, 16);
            this._rdbGradientNone.TabIndex = 0;
            this._rdbGradientNone.TabStop = true;
            this._rdbGradientNone.Text = "No Gradient";
            // 
            // _rdbGradientDiagonal2
            // 
            this._rdbGradientDiagonal2.Location = new System.Drawing.Point(40, 72);
            this._rdbGradientDiagonal2.Name = "_rdbGradientDiagonal2";
            this._rdbGradientDiagonal2.Size = new System.Drawing.Size(72, 16);
            this._rdbGradientDiagonal2.TabIndex = 0;
            this._rdbGradientDiagonal2.Text = "Diagonal 2";
            // 
            // _rdbGradientDiagonal1
            // 
            this._rdbGradientDiagonal1.Location = new System.Drawing.Point(40, 56);
            this._rdbGradientDiagonal1.Name = "_rdbGradientDiagonal1";
            this._rdbGradientDiagonal1.Size = new System.Drawing.Size(72, 16);
            this._rdbGradientDiagonal1.TabIndex = 0;
            this._rdbGradientDiagonal1.Text = "Diagonal 1";
            // 
            // _rdbGradientVertical
            // 
            this._rdbGradientVertical.Location = new System.Drawing.Point(40, 40);
            this._rdbGradientVertical.Name = "_rdbGradientVertical";
            this._rdbGradientVertical.Size = new System.Drawing.Size(64, 16);
            this._rdbGradientVertical.TabIndex = 0;
            this._rdbGradientVertical.Text = "Vertical";
            // 
            // _rdbGradientHorizontal
            // 
            this._rdbGradientHorizontal.Location = new System.Drawing.Point(40, 24);
            this._rdbGradientHorizontal.Name = "_rdbGradientHorizontal";
            this._rdbGradientHorizontal.Size = new System.Drawing.Size(72, 16);
            this._rdbGradientHorizontal.TabIndex = 1;
            this._rdbGradientHorizontal.TabStop = true;
            this._rdbGradientHorizontal.Text = "Horizontal";
            // 
            // _grpFont
            // 
            this._grpFont.Controls.AddRange(new System.Windows.Forms.Control[] { this._cmbFont, this._chkUnderlined, this._chkItalic, this._chkBold });
            this._grpFont.Location = new System.Drawing.Point(4, 284);
            this._grpFont.Name = "_grpFont";
            this._grpFont.Size = new System.Drawing.Size(148, 112);
            this._grpFont.TabIndex = 1;
            this._grpFont.TabStop = false;
            this._grpFont.Text = "Font";
            // 
            // _cmbFont
            // 
            this._cmbFont.Location = new System.Drawing.Point(24, 16);
            this._cmbFont.Name = "_cmbFont";
            this._cmbFont.Size = new System.Drawing.Size(112, 21);
            this._cmbFont.TabIndex = 2;
            // 
            // _chkUnderlined
            // 
            this._chkUnderlined.Location = new System.Drawing.Point(24, 88);
            this._chkUnderlined.Name = "_chkUnderlined";
            this._chkUnderlined.Size = new System.Drawing.Size(94, 16);
            this._chkUnderlined.TabIndex = 0;
            this._chkUnderlined.Text = "Underline";
            // 
            // _chkItalic
            // 
            this._chkItalic.Location = new System.Drawing.Point(24, 56);
            this._chkItalic.Name = "_chkItalic";
            this._chkItalic.Size = new System.Drawing.Size(88, 24);
            this._chkItalic.TabIndex = 0;
            this._chkItalic.Text = "Italic";
            // 
            // _chkBold
            // 
            this._chkBold.Location = new System.Drawing.Point(24, 40);
            this._chkBold.Name = "_chkBold";
            this._chkBold.Size = new System.Drawing.Size(88, 16);
            this._chkBold.TabIndex = 0;
            this._chkBold.Text = "Bold";
            // 
            // _ImageMenu
            // 
            this._ImageMenu.ImageScalingSize = new System.Drawing.Size(24, 24);
            this._ImageMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this._HorizontalToolStripMenuItem, this._VertikalToolStripMenuItem, this._ToolStripSeparator6, this._RotateToolStripMenuItem, this._ToolStripSeparator7, this._CopyToolStripMenuItem1, this._CutToolStripMenuItem1, this._PasteToolStripMenuItem1, this._DeleteToolStripMenuItem1 });
            this._ImageMenu.Name = "_MenuTransform";
            this._ImageMenu.Size = new System.Drawing.Size(140, 154);
            // 
            // HorizontalToolStripMenuItem
            // 
            this._HorizontalToolStripMenuItem.Image = global::ValvoTra.Properties.Resources.FlipH;
            this._HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem";
            this._HorizontalToolStripMenuItem.Size = new System.Drawing.Size(139, 22);
            this._HorizontalToolStripMenuItem.Text = "Horizontal";
            // 
            // VertikalToolStripMenuItem
            // 
            this._VertikalToolStripMenuItem.Image = global::ValvoTra.Properties.Resources.FlipV;
            this._VertikalToolStripMenuItem.Name = "VertikalToolStripMenuItem";
            this._VertikalToolStripMenuItem.Size = new System.Drawing.Size(139, 22);
            this._VertikalToolStripMenuItem.Text = "Vertical";
            // 
            // _ToolStripSeparator6
            // 
            this._ToolStripSeparator6.Name = "ToolStripSeparator6";
            this._ToolStripSeparator6.Size = new System.Drawing.Size(136, 6);
            // 
            // RotateToolStripMenuItem
            // 
            this._RotateToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this._Rotate90, this._Rotate180, this._Rotate270 });
            this._RotateToolStripMenuItem.Name = "RotateToolStripMenuItem";
            this._RotateToolStripMenuItem.Size = new System.Drawing.Size(139, 22);
            this._RotateToolStripMenuItem.Text = "Rotate";
            // 
            // _Rotate90
            // 
            this._Rotate90.Tag = "90";
            this._Rotate90.Name = "Rotate90";
            this._Rotate90.Size = new System.Drawing.Size(102, 22);
            this._Rotate90.Text = "90°";
            // 
            // _Rotate180
            // 
            this._Rotate180.Tag = "180";
            this._Rotate180.Name = "Rotate180";
            this._Rotate180.Size = new System.Drawing.Size(102, 22);
            this._Rotate180.Text = "180°";
            // 
            // Rotate270
            // 
            this._Rotate270.Tag = "270";
            this._Rotate270.Name = "Rotate270";
            this._Rotate270.Size = new System.Drawing.Size(102, 22);
            this._Rotate270.Text = "270°";
            // 
            // _ToolStripSeparator7
            // 
            this._ToolStripSeparator7.Name = "ToolStripSeparator7";
            this._ToolStripSeparator7.Size = new System.Drawing.Size(136, 6);
            // 
            // _CopyToolStripMenuItem1
            // 
            this._CopyToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._CopyToolStripMenuItem1.Image = global::ValvoTra.Properties.Resources.Copy;
            this._CopyToolStripMenuItem1.Name = "CopyToolStripMenuItem1";
            this._CopyToolStripMenuItem1.Size = new System.Drawing.Size(139, 22);
            this._CopyToolStripMenuItem1.Text = "Copy";
            // 
            // _CutToolStripMenuItem1
            // 
            this._CutToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._CutToolStripMenuItem1.Image = global::ValvoTra.Properties.Resources.Cut;
            this._CutToolStripMenuItem1.Name = "CutToolStripMenuItem1";
            this._CutToolStripMenuItem1.Size = new System.Drawing.Size(139, 22);
            this._CutToolStripMenuItem1.Text = "Cut";
            // 
            // _PasteToolStripMenuItem1
            // 
            this._PasteToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._PasteToolStripMenuItem1.Image = global::ValvoTra.Properties.Resources.Paste;
            this._PasteToolStripMenuItem1.Name = "PasteToolStripMenuItem1";
            this._PasteToolStripMenuItem1.Size = new System.Drawing.Size(139, 22);
            this._PasteToolStripMenuItem1.Text = "Paste";
            // 
            // _DeleteToolStripMenuItem1
            // 
            this._DeleteToolStripMenuItem1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this._DeleteToolStripMenuItem1.Image = global::ValvoTra.Properties.Resources.Delete;
            this._DeleteToolStripMenuItem1.Name = "DeleteToolStripMenuItem1";
            this._DeleteToolStripMenuItem1.Size = new System.Drawing.Size(139, 22);
            this._DeleteToolStripMenuItem1.Text = "Löschen";
            // 
            // _chkDropShadow
            // 
            this._chkDropShadow.Location = new System.Drawing.Point(6, 408);
            this._chkDropShadow.Name = "_chkDropShadow";
            this._chkDropShadow.Size = new System.Drawing.Size(148, 16);
            this._chkDropShadow.TabIndex = 0;
            this._chkDropShadow.Text = "Drop Shadow";
            // 
            // CmbTexture
            // 
            this._cmbTexture.Location = new System.Drawing.Point(507, 312);
            this._cmbTexture.Name = "_cmbTexture";
            this._cmbTexture.Size = new System.Drawing.Size(44, 32);
            this._cmbTexture.TabIndex = 33;
            this._DescToolTip.SetToolTip(this._cmbTexture, "Definiert die für CSET.DIKy.ColorInfo verwendeten Fill-Effekte (siehe Eigenschaften des Elements), sowie die im Connectivity (IO, Monitoring, State) verwendete STATE_ID");
            // 
            // CmbImageTexture
            // 
            this._cmbImageTexture.Location = new System.Drawing.Point(555, 312);
            this._cmbImageTexture.Name = "_cmbImageTexture";
            this._cmbImageTexture.Size = new System.Drawing.Size(44, 32);
            this._cmbImageTexture.TabIndex = 34;
            this._DescToolTip.SetToolTip(this._cmbImageTexture, "Definiert das für CSET.DIKy.AnimationSetting verwendete Texturebild (siehe Eigenschaften des Elements)");
            // 
            // tlbRedo
            // 
            this._tlbRedo.Image = global::ValvoTra.Properties.Resources.Redo;
            this._tlbRedo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbRedo.Name = "_tlbRedo";
            this._tlbRedo.Size = new System.Drawing.Size(23, 14);
            this._tlbRedo.Text = "Redo";
            this._tlbRedo.ToolTipText = "Redo";
            // 
            // tlbDiscard
            // 
            this._tlbDiscard.Image = global::ValvoTra.Properties.Resources.Discard;
            this._tlbDiscard.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbDiscard.Name = "_tlbDiscard";
            this._tlbDiscard.Size = new System.Drawing.Size(23, 14);
            this._tlbDiscard.Text = "Discard";
            this._tlbDiscard.ToolTipText = "Discard last painting operation";
            // 
            // tlbRubber
            // 
            this._tlbRubber.Image = global::ValvoTra.Properties.Resources.Rubber;
            this._tlbRubber.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbRubber.Name = "_tlbRubber";
            this._tlbRubber.Size = new System.Drawing.Size(23, 14);
            this._tlbRubber.Text = "Rubber";
            this._tlbRubber.ToolTipText = "Rubber";
            // 
            // tlbUndo
            // 
            this._tlbUndo.Image = global::ValvoTra.Properties.Resources.Undo;
            this._tlbUndo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbUndo.Name = "_tlbUndo";
            this._tlbUndo.Size = new System.Drawing.Size(23, 14);
            this._tlbUndo.Text = "Undo";
            this._tlbUndo.ToolTipText = "Undo";
            // 
            // _ToolStripSeparator5
            // 
            this._ToolStripSeparator5.Name = "_ToolStripSeparator5";
            this._ToolStripSeparator5.Size = new System.Drawing.Size(21, 17);
            // 
            // tlbFreeHandSelect
            // 
            this._tlbFreeHandSelect.Image = global::ValvoTra.Properties.Resources.FreeHandSelect;
            this._tlbFreeHandSelect.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbFreeHandSelect.Name = "_tlbFreeHandSelect";
            this._tlbFreeHandSelect.Size = new System.Drawing.Size(23, 14);
            this._tlbFreeHandSelect.Text = "Free Hand Select";
            this._tlbFreeHandSelect.ToolTipText = "Free hand select";
            // 
            // tlbRectangleSelect
            // 
            this._tlbRectangleSelect.Image = global::ValvoTra.Properties.Resources.RectangleSelect;
            this._tlbRectangleSelect.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbRectangleSelect.Name = "_tlbRectangleSelect";
            this._tlbRectangleSelect.Size = new System.Drawing.Size(23, 14);
            this._tlbRectangleSelect.Text = "Rectangle Select";
            this._tlbRectangleSelect.ToolTipText = "Rectangle select";
            // 
            // _ToolStripSeparator4
            // 
            this._ToolStripSeparator4.Name = "_ToolStripSeparator4";
            this._ToolStripSeparator4.Size = new System.Drawing.Size(21, 17);
            // 
            // tlbPipette
            // 
            this._tlbPipette.Image = global::ValvoTra.Properties.Resources.Pipette;
            this._tlbPipette.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbPipette.Name = "_tlbPipette";
            this._tlbPipette.Size = new System.Drawing.Size(23, 14);
            this._tlbPipette.Text = "Color Picker \"Pipette\"";
            this._tlbPipette.ToolTipText = "Pick up color from the image";
            // 
            // tlbBucket
            // 
            this._tlbBucket.Image = global::ValvoTra.Properties.Resources.Bucket;
            this._tlbBucket.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbBucket.Name = "_tlbBucket";
            this._tlbBucket.Size = new System.Drawing.Size(23, 14);
            this._tlbBucket.Text = "Bucket";
            this._tlbBucket.ToolTipText = "Fill structure with selected color";
            // 
            // _ToolStripSeparator3
            // 
            this._ToolStripSeparator3.Name = "_ToolStripSeparator3";
            this._ToolStripSeparator3.Size = new System.Drawing.Size(21, 17);
            // 
            // tlbText
            // 
            this._tlbText.Image = global::ValvoTra.Properties.Resources.Text;
            this._tlbText.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbText.Name = "_tlbText";
            this._tlbText.Size = new System.Drawing.Size(23, 14);
            this._tlbText.Text = "Text";
            this._tlbText.ToolTipText = "Write text on image";
            // 
            // tlbImageImport
            // 
            this._tlbImageImport.Image = global::ValvoTra.Properties.Resources.Import;
            this._tlbImageImport.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbImageImport.Name = "_tlbImageImport";
            this._tlbImageImport.Size = new System.Drawing.Size(23, 14);
            this._tlbImageImport.Text = "Import";
            this._tlbImageImport.ToolTipText = "Import values of the active state from lannetec item and select the state";
            // 
            // _ToolStripSeparator2
            // 
            this._ToolStripSeparator2.Name = "_ToolStripSeparator2";
            this._ToolStripSeparator2.Size = new System.Drawing.Size(21, 17);
            // 
            // _tlbPen
            // 
            this._tlbPen.Image = global::ValvoTra.Properties.Resources.Pen;
            this._tlbPen.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbPen.Name = "_tlbPen";
            this._tlbPen.Size = new System.Drawing.Size(23, 14);
            this._tlbPen.Text = "Pen";
            this._tlbPen.ToolTipText = "Pen";
            // 
            // tlbLine
            // 
            this._tlbLine.Image = global::ValvoTra.Properties.Resources.Line;
            this._tlbLine.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbLine.Name = "_tlbLine";
            this._tlbLine.Size = new System.Drawing.Size(23, 14);
            this._tlbLine.Text = "Line";
            this._tlbLine.ToolTipText = "Line";
            // 
            // tlbPolygon
            // 
            this._tlbPolygon.Image = global::ValvoTra.Properties.Resources.Polygon;
            this._tlbPolygon.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbPolygon.Name = "_tlbPolygon";
            this._tlbPolygon.Size = new System.Drawing.Size(23, 14);
            this._tlbPolygon.Text = "Polygon";
            this._tlbPolygon.ToolTipText = "Polygon";
            // 
            // tlbRectangle
            // 
            this._tlbRectangle.Image = global::ValvoTra.Properties.Resources.Rectangle;
            this._tlbRectangle.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbRectangle.Name = "_tlbRectangle";
            this._tlbRectangle.Size = new System.Drawing.Size(23, 14);
            this._tlbRectangle.Text = "Rectangle";
            this._tlbRectangle.ToolTipText = "Rectangle";
            // 
            // tlbEllipse
            // 
            this._tlbEllipse.Image = global::ValvoTra.Properties.Resources.Ellipse;
            this._tlbEllipse.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbEllipse.Name = "_tlbEllipse";
            this._tlbEllipse.Size = new System.Drawing.Size(23, 14);
            this._tlbEllipse.Text = "Ellipse";
            this._tlbEllipse.ToolTipText = "Ellipse";
            // 
            // _ToolStripSeparator1
            // 
            this._ToolStripSeparator1.Name = "_ToolStripSeparator1";
            this._ToolStripSeparator1.Size = new System.Drawing.Size(21, 17);
            // 
            // tlbReplaceColor
            // 
            this._tlbReplaceColor.Image = global::ValvoTra.Properties.Resources.ReplaceColor;
            this._tlbReplaceColor.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbReplaceColor.Name = "_tlbReplaceColor";
            this._tlbReplaceColor.Size = new System.Drawing.Size(23, 14);
            this._tlbReplaceColor.Text = "Replace Color";
            this._tlbReplaceColor.ToolTipText = "Replace Color";
            // 
            // _ToolStripSeparator8
            // 
            this._ToolStripSeparator8.Name = "_ToolStripSeparator8";
            this._ToolStripSeparator8.Size = new System.Drawing.Size(21, 17);
            // 
            // tlbZoomNone
            // 
            this._tlbZoomNone.Image = global::ValvoTra.Properties.Resources.Image1X;
            this._tlbZoomNone.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbZoomNone.Name = "_tlbZoomNone";
            this._tlbZoomNone.Size = new System.Drawing.Size(23, 14);
            this._tlbZoomNone.Text = "Zoom x1";
            this._tlbZoomNone.ToolTipText = "Picture without zoom";
            // 
            // tlbZoom2X
            // 
            this._tlbZoom2X.Image = global::ValvoTra.Properties.Resources.Image2X;
            this._tlbZoom2X.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbZoom2X.Name = "_tlbZoom2X";
            this._tlbZoom2X.Size = new System.Drawing.Size(23, 14);
            this._tlbZoom2X.Text = "Zoom x2";
            this._tlbZoom2X.ToolTipText = "Picture x2";
            // 
            // tlbZoom4X
            // 
            this._tlbZoom4X.Image = global::ValvoTra.Properties.Resources.Image4X;
            this._tlbZoom4X.ImageTransparentColor = System.Drawing.Color.Magenta;
            this._tlbZoom4X.Name = "_tlbZoom4X";
            this._tlbZoom4X.Size = new System.Drawing.Size(23, 14);
            this._tlbZoom4X.Text = "Zoom x4";
            this._tlbZoom4X.ToolTipText = "Picture x4";
            // 
            // frmLanneTecPaint: ein Werkzeugfenster über dem Bild, das gemalt wird (nicht an seiner Stelle)
            // 
            this.ClientSize = new System.Drawing.Size(711, 121);
            this.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Float | WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft | WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight | WeifenLuo.WinFormsUI.Docking.DockAreas.DockTop | WeifenLuo.WinFormsUI.Docking.DockAreas.DockBottom;
            this.ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.DockTop;
            this.KeyPreview = true;
            this.Name = "frmLanneTecPaint";
            this.TabText = "*Picture_Edit";
            this.Text = "*Picture_Edit";
            this.Load += new System.EventHandler(this.frmLanneTecPaint_Load);
            this.Shown += new System.EventHandler(this.frmLanneTecPaint_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmLanneTecPaint_FormClosing);
            this.DockStateChanged += new System.EventHandler(this.frmLanneTecPaint_DockStateChanged);
            this.LocationChanged += new System.EventHandler(this.frmLanneTecPaint_LocationChanged);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmLanneTecPaint_KeyDown);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.frmLanneTecPaint_KeyUp);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.frmLanneTecPaint_HelpRequested);
        }
    }
}
