/*
 * Declares the per-instance state of a partial Windows Forms class, its child control references
 * and a set of gdi32 P/Invoke entry points, and disposes its component container. The fields hold
 * images, points, flags, two non-generic stacks and the many toolbar, colour, font and layout
 * controls, while the native declarations give direct access to device contexts, DIB sections,
 * block transfers, flood fills, brushes and pixel reads. Native handles created through these
 * imports are not tracked by any field, so whoever creates a DC, brush or DIB section must also
 * release it with DeleteObject or DeleteDC.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using ValvoTra.LanneTecPaint;

namespace ValvoTra {

	/// <summary>
	/// frmSymbolEditor
	/// </summary>
	public partial class frmSymbolEditor : Form {

		#region Private Fields
		/// <summary>
		/// The component container that Dispose releases; it stays null until something assigns it,
		/// which is why Dispose tests it before use.
		/// </summary>
		private System.ComponentModel.IContainer components;

		private Image _symbol;
		private Image _backupSymbol;
		private string _path;
		private string _fileExt;

		private LanneTecPaint.PaintItem _selectedTool;
		private LanneTecPaint.PaintItem _lastSelectedTool;
		private Cursor _cursor;
		private int _zoomfactor;
		private int _undoCount;

		private string _imgImportPath;
		private bool _imgImportAdjustSelection;
		private bool _imgImportKeepAspectRatio;
		private bool _imgimportWidthHeight;
		private bool _FirstSelectionMove;

		private bool _changeFlag;
		private bool _savedFlag;

		//graphicPoints
		private Graphics _imgGraphics;
		private FileStream _imgStream;
		private bool _MouseDown;
		private Point _startPoint;
		private Point _endPoint;
		private Point _lastPoint;
		private Point _currentPoint;
		private Point _startPointRelativeToPic;
		private Point _endPointOldRelativeToPic;
		private Point _endPointNewRelativeToPic;
		private Point _LastLinePoint;
		private List<Point> _pointList;
		private double _dashoffset;
		private Color _selectionColor;
		private PictureBox _Selection;
		private LanneTecTextBox _vtb;
		/// <summary>
		/// Non-generic stacks hold their entries as object, so each popped item needs a cast back
		/// to its real type, and a wrong cast fails only at run time.
		/// </summary>
		private Stack _UndoStack;
		private Stack _RedoStack;
		private List<string> _ImageTextures;
		private int _gr;
		private int _nr;
		private string _groupName;
		/// <summary>
		/// Equals hex 0x00CC0020, the GDI raster-operation code that makes BitBlt copy source
		/// pixels to the destination unchanged; it is passed as the dwRop argument.
		/// </summary>
		private const int SRCCOPY = 13369376;
		private int _SelectionX;
		private int _SelectionY;
		private Point _offset;
		private bool _selectionMouseDown;

		/// <summary>
		/// ExactSpelling makes the runtime bind only to the literal export name with no A or W
		/// suffix, which suits these gdi32 functions because none takes a string, so CharSet.Ansi
		/// has no effect here. SetLastError lets Marshal.GetLastWin32Error report why a call
		/// failed.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "CreateCompatibleDC", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern System.IntPtr CreateCompatibleDC(System.IntPtr hdc);

		/// <summary>
		/// The pixel-bits pointer comes back through lplpVoid, and the returned bitmap handle must
		/// later be freed with DeleteObject; the two trailing ints fill the section-handle and
		/// offset slots of the native call.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "CreateDIBSection", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern System.IntPtr CreateDIBSection(System.IntPtr hdc, ref BITMAPINFOHEADER pBitmapInfo, int un, ref System.IntPtr lplpVoid, int handle, int dw);

		/// <summary>
		/// Returns nonzero on success and zero on failure; with SRCCOPY as dwRop it copies a
		/// width-by-height block from the source DC position to the destination DC position.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "BitBlt", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern int BitBlt(IntPtr hDestDC, int x, int y, int nWidth, int nHeight, IntPtr hSrcDC, int xSrc, int ySrc, int dwRop);

		/// <summary>
		/// crColor is a COLORREF laid out as 0x00BBGGRR, not the 0xAARRGGBB order of Color.ToArgb:
		/// pure red is 0x000000FF here but 0xFFFF0000 from ToArgb, so ColorTranslator.ToWin32 is
		/// the matching conversion. wFillType 0 fills until the crColor border is met, while 1
		/// fills the connected area that has the crColor colour.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "ExtFloodFill", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern int ExtFloodFill(System.IntPtr hdc, int X, int Y, int crColor, int wFillType);

		/// <summary>
		/// The returned brush handle is native and must be released with DeleteObject once it is no
		/// longer selected into a DC.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "CreateSolidBrush", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern System.IntPtr CreateSolidBrush(int crColor);

		/// <summary>
		/// Returns a COLORREF in 0x00BBGGRR order, or 0xFFFFFFFF (seen as -1 through this int
		/// signature) when the point lies outside the clipping region.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "GetPixel", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern int GetPixel(System.IntPtr hdc, int X, int Y);

		/// <summary>
		/// Returns the object previously selected into the DC; putting that object back before
		/// DeleteObject or DeleteDC keeps a selected object from being deleted while still in use.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "SelectObject", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern System.IntPtr SelectObject(System.IntPtr hdc, System.IntPtr hObject);

		/// <summary>
		/// Returns nonzero on success; it fails for an object that is still selected into a DC.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "DeleteObject", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern int DeleteObject(IntPtr hObject);

		/// <summary>
		/// Releases a DC obtained from CreateCompatibleDC; DCs from other sources are released
		/// differently.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "DeleteDC", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern int DeleteDC(IntPtr hdc);

		/// <summary>
		/// Completes GDI drawing that may still be batched, so reading DIB section pixels through
		/// the bits pointer after drawing sees the finished result.
		/// </summary>
		[DllImport("gdi32", EntryPoint = "GdiFlush", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern int GdiFlush();

		private LanneTecToolStrip _tlsPaintingTools;
		private System.Windows.Forms.ToolStripButton _tlbPen;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator2;
		private System.Windows.Forms.ToolStripButton _tlbRectangleSelect;
		private System.Windows.Forms.ToolStripButton _tlbFreeHandSelect;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator5;
		private System.Windows.Forms.ToolStripButton _tlbLine;
		private System.Windows.Forms.ToolStripButton _tlbRectangle;
		private System.Windows.Forms.ToolStripButton _tlbEllipse;
		private System.Windows.Forms.ToolStripButton _tlbPolygon;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator1;
		private System.Windows.Forms.ToolStripButton _tlbText;
		private System.Windows.Forms.ToolStripButton _tlbImageImport;
		private System.Windows.Forms.ToolStripButton _tlbBucket;
		private System.Windows.Forms.ToolStripButton _tlbReplaceColor;
		private System.Windows.Forms.ToolStripButton _tlbPipette;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator3;
		private System.Windows.Forms.ToolStripButton _tlbRubber;
		private System.Windows.Forms.ToolStripButton _tlbDiscard;
		private System.Windows.Forms.ToolStripButton _tlbRedo;
		private System.Windows.Forms.ToolStripButton _tlbUndo;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator4;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator8;
		private System.Windows.Forms.ToolStripButton _tlbZoomNone;
		private System.Windows.Forms.ToolStripButton _tlbZoom2X;
		private System.Windows.Forms.ToolStripButton _tlbZoom4X;
		private System.Windows.Forms.GroupBox _grpColorSelection;
		private System.Windows.Forms.NumericUpDown _nudG;
		private System.Windows.Forms.NumericUpDown _nudB;
		private System.Windows.Forms.NumericUpDown _nudA;
		private System.Windows.Forms.NumericUpDown _nudR;
		/// <summary>
		/// These 28 labels are declared in interleaved pairs, number n followed by number n minus
		/// 14, running from 28 and 14 down to 15 and 1.
		/// </summary>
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
		private System.Windows.Forms.GroupBox _grpFont;
		private System.Windows.Forms.CheckBox _chkDropShadow;
		private System.Windows.Forms.CheckBox _chkUnderlined;
		private System.Windows.Forms.CheckBox _chkItalic;
		private System.Windows.Forms.CheckBox _chkBold;
		private System.Windows.Forms.ComboBox _cmbFont;
		private System.Windows.Forms.GroupBox _grpBorderFilling;
		private System.Windows.Forms.RadioButton _rdbFilling;
		private System.Windows.Forms.RadioButton _rdbBorderFilling;
		private System.Windows.Forms.RadioButton _rdbBorder;
		private System.Windows.Forms.GroupBox _grpPenSize;
		private System.Windows.Forms.NumericUpDown _nudLineWidth;
		private System.Windows.Forms.GroupBox _grpColorGradient;
		private ImageComboBox _cmbImageTexture;
		private ImageComboBox _cmbTexture;
		private System.Windows.Forms.RadioButton _rdbGradientNone;
		private System.Windows.Forms.RadioButton _rdbGradientDiagonal2;
		private System.Windows.Forms.RadioButton _rdbGradientDiagonal1;
		private System.Windows.Forms.RadioButton _rdbGradientVertical;
		private System.Windows.Forms.RadioButton _rdbGradientHorizontal;
		private DoubleBufferedPanel _pnlSymbol;
		private System.Windows.Forms.ContextMenuStrip _ImageMenu;
		private System.Windows.Forms.ToolStripMenuItem _PasteToolStripMenuItem1;
		private System.Windows.Forms.ContextMenuStrip _SelectionMenu;
		private System.Windows.Forms.ToolStripMenuItem _CopyToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _CutToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _DeleteToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator6;
		private System.Windows.Forms.ToolStripMenuItem _HorizontalToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _VertikalToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator7;
		private System.Windows.Forms.ToolStripMenuItem _RotateToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem _Rotate90;
		private System.Windows.Forms.ToolStripMenuItem _Rotate180;
		private System.Windows.Forms.ToolStripMenuItem _Rotate270;
		/// <summary>
		/// A Windows Forms timer raises Tick on the UI thread, so its handler can touch controls
		/// directly without Invoke.
		/// </summary>
		private System.Windows.Forms.Timer _tmrSelection;
		private System.Windows.Forms.Panel _pnlLayout;
		private System.Windows.Forms.StatusStrip _statusBar;
		private System.Windows.Forms.ToolStripStatusLabel _lblCursor;
		private System.Windows.Forms.ToolStripStatusLabel _lblExtension;
		private System.Windows.Forms.ToolStripStatusLabel _lblSize;
		private System.Windows.Forms.ToolStripButton _tlbZoom8X;
		private System.Windows.Forms.ToolStripButton _tlbZoom16X;
		private System.Windows.Forms.ToolStripButton _tlbSave;
		private System.Windows.Forms.ToolStripButton _tlbChangeSize;
		private System.Windows.Forms.ToolStripSeparator _ToolStripSeparator9;

		#endregion


		#region UnmanagedCode


		#endregion


		#region Dispose

		///<summary>
		/// Releases the resources used by the class instance.
		///</summary>
		///<remarks>
		/// Free any managed and unmanaged resources used by class instance.
		/// Call Dispose only if the class could no longer be referenced.
		/// Do not execute codes in the class instance after Dispose has executed.
		///</remarks>
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing) {
			// The finally block makes base.Dispose run even if disposing the container throws, so
			// the form's own handle and controls are still released.
			try {
				// When disposing is false the call comes from the finalizer, where other managed
				// objects may already be finalized, so the container is only disposed on an
				// explicit Dispose call.
				if (disposing && components != null) {
					components.Dispose();
				}
			} finally {
				base.Dispose(disposing);
			}
		}

		#endregion

	}

}
