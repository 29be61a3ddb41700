using System;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace ValvoTra
{
	[Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class frmSymbolEditor : System.Windows.Forms.Form
	{
		internal virtual LanneTecToolStrip tlsPaintingTools { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ToolStripButton tlbPen {
			get { return _tlbPen; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbPen_Click;
				if (_tlbPen != null) {
					_tlbPen.Click -= handler;
				}
				_tlbPen = value;
				if (_tlbPen != null) {
					_tlbPen.Click += handler;
				}
			}
		}
		internal virtual ToolStripSeparator ToolStripSeparator2 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ToolStripButton tlbRectangleSelect {
			get { return _tlbRectangleSelect; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbRectangleSelect_Click;
				if (_tlbRectangleSelect != null) {
					_tlbRectangleSelect.Click -= handler;
				}
				_tlbRectangleSelect = value;
				if (_tlbRectangleSelect != null) {
					_tlbRectangleSelect.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbFreeHandSelect {
			get { return _tlbFreeHandSelect; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbFreeHandSelect_Click;
				if (_tlbFreeHandSelect != null) {
					_tlbFreeHandSelect.Click -= handler;
				}
				_tlbFreeHandSelect = value;
				if (_tlbFreeHandSelect != null) {
					_tlbFreeHandSelect.Click += handler;
				}
			}
		}
		internal virtual ToolStripSeparator ToolStripSeparator5 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ToolStripButton tlbLine {
			get { return _tlbLine; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbLine_Click;
				if (_tlbLine != null) {
					_tlbLine.Click -= handler;
				}
				_tlbLine = value;
				if (_tlbLine != null) {
					_tlbLine.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbRectangle {
			get { return _tlbRectangle; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbRectangle_Click;
				if (_tlbRectangle != null) {
					_tlbRectangle.Click -= handler;
				}
				_tlbRectangle = value;
				if (_tlbRectangle != null) {
					_tlbRectangle.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbEllipse {
			get { return _tlbEllipse; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbEllipse_Click;
				if (_tlbEllipse != null) {
					_tlbEllipse.Click -= handler;
				}
				_tlbEllipse = value;
				if (_tlbEllipse != null) {
					_tlbEllipse.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbPolygon {
			get { return _tlbPolygon; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbPolygon_Click;
				if (_tlbPolygon != null) {
					_tlbPolygon.Click -= handler;
				}
				_tlbPolygon = value;
				if (_tlbPolygon != null) {
					_tlbPolygon.Click += handler;
				}
			}
		}
		internal virtual ToolStripSeparator ToolStripSeparator1 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ToolStripButton tlbText {
			get { return _tlbText; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbText_Click;
				if (_tlbText != null) {
					_tlbText.Click -= handler;
				}
				_tlbText = value;
				if (_tlbText != null) {
					_tlbText.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbImageImport {
			get { return _tlbImageImport; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbImageImport_Click;
				if (_tlbImageImport != null) {
					_tlbImageImport.Click -= handler;
				}
				_tlbImageImport = value;
				if (_tlbImageImport != null) {
					_tlbImageImport.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbBucket {
			get { return _tlbBucket; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbBucket_Click;
				if (_tlbBucket != null) {
					_tlbBucket.Click -= handler;
				}
				_tlbBucket = value;
				if (_tlbBucket != null) {
					_tlbBucket.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbReplaceColor {
			get { return _tlbReplaceColor; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbReplaceColor_Click;
				if (_tlbReplaceColor != null) {
					_tlbReplaceColor.Click -= handler;
				}
				_tlbReplaceColor = value;
				if (_tlbReplaceColor != null) {
					_tlbReplaceColor.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbPipette {
			get { return _tlbPipette; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbPipette_Click;
				if (_tlbPipette != null) {
					_tlbPipette.Click -= handler;
				}
				_tlbPipette = value;
				if (_tlbPipette != null) {
					_tlbPipette.Click += handler;
				}
			}
		}
		internal virtual ToolStripSeparator ToolStripSeparator3 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ToolStripButton tlbRubber {
			get { return _tlbRubber; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbRubber_Click;
				if (_tlbRubber != null) {
					_tlbRubber.Click -= handler;
				}
				_tlbRubber = value;
				if (_tlbRubber != null) {
					_tlbRubber.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbDiscard {
			get { return _tlbDiscard; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbDiscard_Click;
				if (_tlbDiscard != null) {
					_tlbDiscard.Click -= handler;
				}
				_tlbDiscard = value;
				if (_tlbDiscard != null) {
					_tlbDiscard.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbRedo {
			get { return _tlbRedo; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbRedo_Click;
				if (_tlbRedo != null) {
					_tlbRedo.Click -= handler;
				}
				_tlbRedo = value;
				if (_tlbRedo != null) {
					_tlbRedo.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbUndo {
			get { return _tlbUndo; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbUndo_Click;
				if (_tlbUndo != null) {
					_tlbUndo.Click -= handler;
				}
				_tlbUndo = value;
				if (_tlbUndo != null) {
					_tlbUndo.Click += handler;
				}
			}
		}
		internal virtual ToolStripSeparator ToolStripSeparator4 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ToolStripSeparator ToolStripSeparator8 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ToolStripButton tlbZoomNone {
			get { return _tlbZoomNone; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbZoomNone_Click;
				if (_tlbZoomNone != null) {
					_tlbZoomNone.Click -= handler;
				}
				_tlbZoomNone = value;
				if (_tlbZoomNone != null) {
					_tlbZoomNone.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbZoom2X {
			get { return _tlbZoom2X; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbZoom2X_Click;
				if (_tlbZoom2X != null) {
					_tlbZoom2X.Click -= handler;
				}
				_tlbZoom2X = value;
				if (_tlbZoom2X != null) {
					_tlbZoom2X.Click += handler;
				}
			}
		}
		internal virtual ToolStripButton tlbZoom4X {
			get { return _tlbZoom4X; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = tlbZoom4X_Click;
				if (_tlbZoom4X != null) {
					_tlbZoom4X.Click -= handler;
				}
				_tlbZoom4X = value;
				if (_tlbZoom4X != null) {
					_tlbZoom4X.Click += handler;
				}
			}
		}
		internal virtual GroupBox grpColorSelection { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual NumericUpDown nudG { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual NumericUpDown nudB { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual NumericUpDown nudA { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual NumericUpDown nudR { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor28 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor14 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor27 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor13 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor26 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor12 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor25 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor11 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor24 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor10 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor23 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor9 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor22 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor8 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor21 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor7 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor20 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor6 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor19 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor5 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor18 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor4 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor17 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor3 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor16 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor2 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor15 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblColor1 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblPrimaryColor { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual Label lblSecondaryColor { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual GroupBox grpFont { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual CheckBox chkDropShadow { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual CheckBox chkUnderlined { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual CheckBox chkItalic { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual CheckBox chkBold { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ComboBox cmbFont { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual GroupBox grpBorderFilling { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual RadioButton rdbFilling { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual RadioButton rdbBorderFilling { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual RadioButton rdbBorder { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
        internal virtual GroupBox grpPenSize { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual NumericUpDown nudLineWidth {
			get { return _nudLineWidth; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = nudLineWidth_ValueChanged;
				if (_nudLineWidth != null) {
					_nudLineWidth.ValueChanged -= handler;
				}
				_nudLineWidth = value;
				if (_nudLineWidth != null) {
					_nudLineWidth.ValueChanged += handler;
				}
			}
		}
		internal virtual GroupBox grpColorGradient { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ImageComboBox cmbImageTexture { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ImageComboBox cmbTexture { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual RadioButton rdbGradientNone { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual RadioButton rdbGradientDiagonal2 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual RadioButton rdbGradientDiagonal1 { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual RadioButton rdbGradientVertical { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual RadioButton rdbGradientHorizontal { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual DoubleBufferedPanel pnlSymbol {
			get { return _pnlSymbol; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = pnlSymbol_MouseEnter;
				if (_pnlSymbol != null) {
					_pnlSymbol.MouseEnter -= handler;
					_pnlSymbol.MouseDown -= pnlSymbol_MouseDown;
					_pnlSymbol.MouseMove -= pnlSymbol_MouseMove;
					_pnlSymbol.MouseUp -= pnlSymbol_MouseUp;
				}
				_pnlSymbol = value;
				if (_pnlSymbol != null) {
					_pnlSymbol.MouseEnter += handler;
					_pnlSymbol.MouseDown += pnlSymbol_MouseDown;
					_pnlSymbol.MouseMove += pnlSymbol_MouseMove;
					_pnlSymbol.MouseUp += pnlSymbol_MouseUp;
				}
			}
        }
        internal virtual ContextMenuStrip ImageMenu { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
		internal virtual ToolStripMenuItem PasteToolStripMenuItem1 {
			get { return _PasteToolStripMenuItem1; }
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set {
				EventHandler handler = PasteToolStripMenuItem1_Click;
				if (_PasteToolStripMenuItem1 != null) {
					_PasteToolStripMenuItem1.Click -= handler;
				}
				_PasteToolStripMenuItem1 = value;
				if (_PasteToolStripMenuItem1 != null) {
					_PasteToolStripMenuItem1.Click += handler;
				}
			}
		}
		internal virtual ContextMenuStrip SelectionMenu { get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] set; }
	}
}
